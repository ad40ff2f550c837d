' Posts one sales invoice or one purchase order into a Sage 50 Accounts company file from a
' DataSet whose first table holds one row per line item. Each function opens a clsSage50Accounts
' connection from g_AppSettings and creates a posting object through its WorkSpace. It fills the
' header from the first row, then adds one item per row, checking that the customer or supplier
' and every stock code exist. Update posts the record, and any validation, parsing or lookup
' failure throws before that call. The connection is closed in a Finally block whether or not
' posting succeeds.
Imports System.IO
Imports System.Web.Script.Serialization
Imports MYOB.AccountRight.SDK.Contracts
Imports Newtonsoft.Json
Imports Sage.Accounting.SData
Imports BrivoRix.Utilities

Partial Module mdlStartup
#Region "Sage 50 Accounts"


    ''' <summary>
    ''' SaveSage50AccountSaleInvoice
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveSage50AccountSaleInvoice(ByVal ds As DataSet) As String
        ' msAccountSystem is used only to name the target system in exception messages.
        Dim msAccountSystem As String = "Sage 50 Accounts"
        ' sLogMsg keeps its initial value throughout. Callers therefore get that value back on
        ' success and learn of failures only through exceptions.
        Dim sLogMsg As String = ""

        ' A Nothing DataSet is skipped without opening a connection, and the same initial value is
        ' returned.
        If Not ds Is Nothing Then
            ' Declared outside the Try so the Finally block can tell whether construction
            ' succeeded and a close is needed.
            Dim oSage50Accounts As clsSage50Accounts = Nothing
            Try
                oSage50Accounts = New clsSage50Accounts(g_AppSettings.Sage50AccCompanyFilePath,
                                                        g_AppSettings.Sage50AccUsername,
                                                        g_AppSettings.Sage50AccPassword,
                                                        "Valtatia")
                ' The connection must be open before WorkSpace is read and before the customer and
                ' item lookups below.
                oSage50Accounts.OpenConnection()

                'Create Sage50Accounts Invoice
                Dim sdoSage50 As SageDataObject240.WorkSpace = oSage50Accounts.WorkSpace
                Dim Sage50Invc As SageDataObject240.InvoicePost
                ' CreateObject returns the posting object whose Type, header and items are filled
                ' below before Update is called.
                Sage50Invc = sdoSage50.CreateObject("InvoicePost")

                Dim dtInvc As DataTable = ds.Tables(0)
                ' An empty table posts nothing and returns normally, but the connection is still
                ' opened and closed.
                If dtInvc.Rows.Count > 0 Then
                    ' Header values come only from the first row, and header columns in later rows
                    ' are ignored.
                    Dim drInvoice As DataRow = dtInvc.Rows(0)
                    Sage50Invc.Type = SageDataObject240.InvoiceType.Sales_Invoice
                    ' Trims the value, then removes every space, e.g. " 12 345 " becomes "12345".
                    Dim InvcNo As String = drInvoice("InvoiceName").ToString.Trim().Replace(" ", "")
                    ' Allows at most 7 characters that IsNumeric accepts: "1234567" passes,
                    ' "12345678" fails on length and "12A45" fails as non-numeric. IsNumeric also
                    ' accepts signs and decimal points, so a value such as "-1.5" passes this
                    ' check.
                    If InvcNo.Length > 7 Or Not IsNumeric(InvcNo) Then
                        Throw New Exception("Invalid Sale Invoice Number. It must be numeric number and less than or equal 7 digits.")
                    End If
                    Sage50Invc.Header("INVOICE_NUMBER").Value = InvcNo

                    ' check if there is a customer present in the Sage 50 Accounts company file that matches the name specified
                    Dim sCustomerName As String = drInvoice("Customer").ToString
                    ' The lookup uses the untrimmed name from the row. Nothing means no match and
                    ' aborts before anything is posted.
                    Dim oCustomerWrapper As SageDataObject240.CustomerAddress = oSage50Accounts.GetCustomerByName(sCustomerName)
                    If oCustomerWrapper Is Nothing Then
                        Throw New Exception("Customer '" & sCustomerName & "' does not exist in " & msAccountSystem)
                    Else
                        ' The account is linked by the customer's Reference, while NAME takes the
                        ' name text as given in the row.
                        Sage50Invc.Header("ACCOUNT_REF").Value = oCustomerWrapper.Customer.Reference
                        Sage50Invc.Header("NAME").Value = sCustomerName
                    End If
                    ' set date
                    Sage50Invc.Header("INVOICE_DATE").Value = Date.Parse(drInvoice("InvoiceDate"))
                    ' InvoiceDate is required and parsed with the current culture. DueDate is
                    ' optional and left unset when its column is absent.
                    If dtInvc.Columns.Contains("DueDate") Then
                        Sage50Invc.Header("PAYMENT_DUE_DATE").Value = Date.Parse(drInvoice("DueDate"))
                    End If
                    ' set CustomerReference
                    If dtInvc.Columns.Contains("CustomerReference") Then
                        ' Optional header columns are tested with Columns.Contains, so a missing
                        ' column is skipped but a present one is copied even when blank.
                        Sage50Invc.Header("CUST_ORDER_NUMBER").Value = drInvoice("CustomerReference").ToString
                    End If

                    'set Billing Address if any
                    Dim billingAddress As New QBAddress()
                    If dtInvc.Columns.Contains("CustomerBillingAddressLine1") Then
                        Sage50Invc.Header("ADDRESS_1").Value = drInvoice("CustomerBillingAddressLine1")
                    End If
                    If dtInvc.Columns.Contains("CustomerBillingAddressLine2") Then
                        Sage50Invc.Header("ADDRESS_2").Value = drInvoice("CustomerBillingAddressLine2")
                    End If
                    If dtInvc.Columns.Contains("CustomerBillingAddressLine3") Then
                        Sage50Invc.Header("ADDRESS_3").Value = drInvoice("CustomerBillingAddressLine3")
                    End If
                    If dtInvc.Columns.Contains("CustomerBillingAddressLine4") Then
                        Sage50Invc.Header("ADDRESS_4").Value = drInvoice("CustomerBillingAddressLine4")
                    End If

                    ' Every row, including the first one that supplied the header, becomes one
                    ' invoice line. A table of three rows gives one invoice with three items.
                    For Each dtRow As DataRow In dtInvc.Rows

                        ' The item is added before its stock code is validated. A failed lookup
                        ' throws before Update, so the invoice is not posted.
                        Dim sage50Item As SageDataObject240.InvoiceItem = Sage50Invc.Items.Add
                        Dim sItemCode As String = dtRow("LineType")
                        ' LineType holds the stock code used both for the lookup and for
                        ' STOCK_CODE.
                        Dim oItemWrapper As SageDataObject240.StockRecord = oSage50Accounts.GetItemByCode(sItemCode)
                        If oItemWrapper Is Nothing Then
                            Throw New Exception("Item Code '" & sItemCode & "' does not exist in " & msAccountSystem)
                        Else
                            sage50Item.Fields.Item("STOCK_CODE").Value = sItemCode

                            ' Description prefers ItemDescription and falls back to ItemName when
                            ' that column is missing or its value is blank or whitespace.
                            ' Appending "" turns a null cell into an empty string so the check
                            ' does not fail.
                            If dtInvc.Columns.Contains("ItemDescription") Then
                                Dim sItemDescription As String = dtRow("ItemDescription") & ""
                                If sItemDescription.Trim().Length = 0 Then
                                    sage50Item.Fields.Item("DESCRIPTION").Value = dtRow("ItemName") & ""
                                Else
                                    sage50Item.Fields.Item("DESCRIPTION").Value = sItemDescription
                                End If
                            Else
                                sage50Item.Fields.Item("DESCRIPTION").Value = dtRow("ItemName") & ""
                            End If
                            ' Quantity, Value, TaxValue and UnitPrice are parsed as Decimal, so a
                            ' null or non-numeric cell throws and aborts the whole invoice.
                            sage50Item.Fields.Item("QTY_ORDER").Value = Decimal.Parse(dtRow("Quantity"))
                            Dim dUnitAmt As Decimal = 0
                            Dim dLineNetAmt As Decimal = 0
                            ' Value is treated as the tax-inclusive line total from which the net
                            ' amount is derived.
                            Dim dLineInc As Decimal = Decimal.Parse(dtRow("Value"))
                            Dim dTaxAmt As Decimal = 0
                            If dtInvc.Columns.Contains("TaxValue") Then
                                dTaxAmt = Decimal.Parse(dtRow("TaxValue"))
                                sage50Item.Fields.Item("TAX_AMOUNT").Value = dTaxAmt
                            End If
                            ' TAX_FLAG is set to 1 on every line, whether or not a tax amount was
                            ' supplied.
                            sage50Item.Fields.Item("TAX_FLAG").Value = 1
                            If dtInvc.Columns.Contains("UnitPrice") Then
                                dUnitAmt = Decimal.Parse(dtRow("UnitPrice"))
                                sage50Item.Fields.Item("UNIT_PRICE").Value = dUnitAmt
                            End If
                            If dtInvc.Columns.Contains("DiscountValue") Then
                                ' DiscountValue is passed through unparsed into an amount field.
                                ' The purchase order function writes the same column to a rate
                                ' field instead.
                                sage50Item.Fields.Item("DISCOUNT_AMOUNT").Value = dtRow("DiscountValue")
                            End If
                            ' Net is the inclusive value minus tax: Value 120 with TaxValue 20
                            ' gives NET_AMOUNT 100, and without a TaxValue column net equals
                            ' Value. UnitPrice and Quantity play no part in this figure.
                            dLineNetAmt = dLineInc - dTaxAmt
                            sage50Item.Fields.Item("NET_AMOUNT").Value = dLineNetAmt
                        End If
                    Next

                    ' Update posts the whole invoice in one call. A False result becomes an
                    ' exception naming the invoice number.
                    If Not Sage50Invc.Update() Then
                        Throw New Exception("Failed to create Invoice " & InvcNo)
                    End If
                    drInvoice = Nothing
                End If
            Catch ex As Exception
                ' Every exception, whether from validation, parsing, lookups or Update, reaches
                ' the caller after Finally has run.
                Throw ex
            Finally
                ' Errors from CloseConnection are swallowed so they cannot replace an exception
                ' that is already propagating.
                Try
                    ' oSage50Accounts stays Nothing if the constructor threw, so a close is
                    ' attempted only after construction succeeded.
                    If oSage50Accounts IsNot Nothing Then
                        oSage50Accounts.CloseConnection()
                    End If
                Catch ex As Exception
                End Try
            End Try

        End If

        Return sLogMsg
    End Function

    ''' <summary>
    ''' SaveSage50AccountPurchaseOrder
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveSage50AccountPurchaseOrder(ByVal ds As DataSet) As String
        ' Follows the same flow as the sales invoice function, but builds a POPPost purchase order
        ' against a supplier.
        Dim msAccountSystem As String = "Sage 50 Accounts"
        Dim sLogMsg As String = ""

        If Not ds Is Nothing Then
            Dim oSage50Accounts As clsSage50Accounts = Nothing
            Try
                oSage50Accounts = New clsSage50Accounts(g_AppSettings.Sage50AccCompanyFilePath,
                                                        g_AppSettings.Sage50AccUsername,
                                                        g_AppSettings.Sage50AccPassword,
                                                        "Valtatia")
                oSage50Accounts.OpenConnection()

                'Create Sage50Accounts Purchase Order
                Dim sdoSage50 As SageDataObject240.WorkSpace = oSage50Accounts.WorkSpace
                ' Unlike the sales path, no Type is set on this object before its header is
                ' filled.
                Dim sage50Invc As SageDataObject240.PopPost = sdoSage50.CreateObject("POPPost")

                Dim dtInvc As DataTable = ds.Tables(0)
                If dtInvc.Rows.Count > 0 Then
                    Dim drInvoice As DataRow = dtInvc.Rows(0)
                    ' No Trim is applied here, but every space is removed, so " 123 " becomes
                    ' "123" and then faces the same 7-character numeric rule.
                    Dim InvcNo As String = drInvoice("InvoiceName").ToString.Replace(" ", "")
                    If InvcNo.Length > 7 Or Not IsNumeric(InvcNo) Then
                        Throw New Exception("Invalid Sale Invoice Number. It must be numeric number and less than or equal 7 digits.")
                    End If
                    sage50Invc.Header("INVOICE_NUMBER").Value = InvcNo
                    ' The one validated number fills both INVOICE_NUMBER and ORDER_NUMBER.
                    sage50Invc.Header("ORDER_NUMBER").Value = InvcNo

                    ' check if there is a supplier present in the Sage 50 Accounts company file that matches the name specified
                    Dim sSupplierName As String = drInvoice("Supplier").ToString.Trim()
                    ' The supplier name is trimmed before the lookup and is written to NAME in its
                    ' trimmed form.
                    Dim supplierWrapper As SageDataObject240.SupplierAddress = oSage50Accounts.GetSupplierByName(sSupplierName)
                    If supplierWrapper Is Nothing Then
                        Throw New Exception("Supplier '" & sSupplierName & "' does not exist in " & msAccountSystem)
                    Else
                        sage50Invc.Header("ACCOUNT_REF").Value = supplierWrapper.Supplier.Reference
                        sage50Invc.Header("NAME").Value = sSupplierName
                    End If
                    ' set date
                    sage50Invc.Header("ORDER_DATE").Value = Date.Parse(drInvoice("InvoiceDate"))
                    ' DUE_DATE is always set. It comes from DueDate when that column exists and
                    ' otherwise repeats the order date.
                    If dtInvc.Columns.Contains("DueDate") Then
                        sage50Invc.Header("DUE_DATE").Value = Date.Parse(drInvoice("DueDate"))
                    Else
                        sage50Invc.Header("DUE_DATE").Value = Date.Parse(drInvoice("InvoiceDate"))
                    End If
                    ' set SupplierReference
                    If dtInvc.Columns.Contains("SupplierReference") Then
                        sage50Invc.Header("SUPP_ORDER_NUMBER").Value = drInvoice("SupplierReference").ToString
                    End If

                    'set Billing Address if any
                    Dim billingAddress As New QBAddress()
                    ' Supplier address lines follow the same per-column rule as the customer ones,
                    ' each written only if its column exists.
                    If dtInvc.Columns.Contains("SupplierBillingAddressLine1") Then
                        sage50Invc.Header("ADDRESS_1").Value = drInvoice("SupplierBillingAddressLine1")
                    End If
                    If dtInvc.Columns.Contains("SupplierBillingAddressLine2") Then
                        sage50Invc.Header("ADDRESS_2").Value = drInvoice("SupplierBillingAddressLine2")
                    End If
                    If dtInvc.Columns.Contains("SupplierBillingAddressLine3") Then
                        sage50Invc.Header("ADDRESS_3").Value = drInvoice("SupplierBillingAddressLine3")
                    End If
                    If dtInvc.Columns.Contains("SupplierBillingAddressLine4") Then
                        sage50Invc.Header("ADDRESS_4").Value = drInvoice("SupplierBillingAddressLine4")
                    End If

                    ' As with invoices, every row becomes one order line, while the header comes
                    ' from row 0 only.
                    For Each dtRow As DataRow In dtInvc.Rows
                        Dim sage50Item As SageDataObject240.PopItem = sage50Invc.Items.Add
                        Dim sItemCode As String = dtRow("LineType")
                        ' An unknown stock code on any row aborts the order before Update is
                        ' reached.
                        Dim oItemWrapper As SageDataObject240.StockRecord = oSage50Accounts.GetItemByCode(sItemCode)
                        If oItemWrapper Is Nothing Then
                            Throw New Exception("Item Code '" & sItemCode & "' does not exist in " & msAccountSystem)
                        Else
                            sage50Item.Fields.Item("STOCK_CODE").Value = sItemCode
                            If dtInvc.Columns.Contains("ItemDescription") Then
                                Dim sDescription As String = dtRow("ItemDescription") & ""
                                If sDescription.Trim().Length = 0 Then
                                    sage50Item.Fields.Item("DESCRIPTION").Value = dtRow("ItemName") & ""
                                Else
                                    sage50Item.Fields.Item("DESCRIPTION").Value = sDescription
                                End If
                            Else
                                sage50Item.Fields.Item("DESCRIPTION").Value = dtRow("ItemName") & ""
                            End If

                            ' Parsing rules and the net calculation match the invoice lines: Value
                            ' 50 with TaxValue 10 gives NET_AMOUNT 40.
                            sage50Item.Fields.Item("QTY_ORDER").Value = Decimal.Parse(dtRow("Quantity"))

                            Dim dUnitAmt As Decimal = 0
                            Dim dLineNetAmt As Decimal = 0
                            Dim dLineInc As Decimal = Decimal.Parse(dtRow("Value"))
                            Dim dTaxAmt As Decimal = 0
                            If dtInvc.Columns.Contains("TaxValue") Then
                                dTaxAmt = Decimal.Parse(dtRow("TaxValue"))
                                sage50Item.Fields.Item("TAX_AMOUNT").Value = dTaxAmt
                            End If
                            sage50Item.Fields.Item("TAX_FLAG").Value = 1
                            If dtInvc.Columns.Contains("UnitPrice") Then
                                dUnitAmt = Decimal.Parse(dtRow("UnitPrice"))
                                sage50Item.Fields.Item("UNIT_PRICE").Value = dUnitAmt
                            End If
                            If dtInvc.Columns.Contains("DiscountValue") Then
                                ' Here DiscountValue goes unparsed into DISCOUNT_RATE rather than
                                ' an amount field.
                                sage50Item.Fields.Item("DISCOUNT_RATE").Value = dtRow("DiscountValue")
                            End If
                            dLineNetAmt = dLineInc - dTaxAmt
                            sage50Item.Fields.Item("NET_AMOUNT").Value = dLineNetAmt

                            'set Contract
                            If dtInvc.Columns.Contains("Contract") Then
                                ' Contract is optional both as a column and per row. A blank value
                                ' leaves JOB_REFERENCE unset for that line.
                                Dim sContract As String = dtRow("Contract") & ""
                                If sContract.Trim().Length > 0 Then
                                    sage50Item.Fields.Item("JOB_REFERENCE").Value = sContract
                                End If
                            End If
                        End If
                    Next

                    ' A False result from Update becomes an exception naming the purchase order
                    ' number.
                    If Not sage50Invc.Update() Then
                        Throw New Exception("Failed to create Purchase Order " & InvcNo)
                    End If
                    drInvoice = Nothing
                End If
            Catch ex As Exception
                Throw ex
            Finally
                ' Close-time errors are swallowed so the original exception, if any, is the one
                ' the caller sees.
                Try
                    If oSage50Accounts IsNot Nothing Then
                        oSage50Accounts.CloseConnection()
                    End If
                Catch ex As Exception
                End Try
            End Try

        End If

        ' As with invoices, the returned value is the initial sLogMsg, and every failure arrives
        ' as an exception instead.
        Return sLogMsg
    End Function

#End Region


End Module
