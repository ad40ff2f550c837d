' Pushes one document, held in the first table of a DataSet, to Xero as a sales invoice, credit
' note or purchase order, with clsXero doing every lookup and the final import. Each table row
' becomes one line item, while the header fields (number, contact, dates, reference) come from the
' first row only. Both methods need the 'Contract' tracking category, the named contact, each item
' code and each tax rate to exist already in Xero, and they throw an Exception with a readable
' message otherwise. Only missing contract tracking options are created as needed. Xero validation
' and API errors are rewrapped as plain exceptions so callers see a single message.
Imports System.ServiceProcess
Imports ExistCo.Logging
Imports System.Data.SqlClient
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory

Imports Xero.Api.Example.Applications
Imports Xero.Api.Infrastructure.Model
Imports Xero.Api.Core.Model.Status
Imports Xero.Api.Core.Model.Types
Imports Xero.Api.Core
Imports Xero.Api.Infrastructure.Exceptions
Imports Newtonsoft.Json
Imports System.Configuration.Install
Imports Xero.Api.Core.Model
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

Partial Module mdlStartup


    ''' <summary>
    ''' Builds either an Invoice or a CreditNote depending on the sign of the summed Value column,
    ''' so inv is typed Object and its members are resolved late-bound at run time. A null DataSet
    ''' makes no Xero call at all. An empty table stops after the tracking category lookup.
    ''' </summary>
    Private Function SaveXeroSaleInvoice(ds As DataSet) As String
        Dim msg As String = ""
        If ds IsNot Nothing Then
            Try
                Dim S As clsXero = New clsXero
                Dim inv As Object
                Dim isInvoice As Boolean = False
                Dim TrackingCategory As TrackingCategory
                ' The category is fetched before any row is read, so a missing category fails the
                ' whole document before any line is built or any tracking option is created.
                TrackingCategory = S.GetTrackingCategoryByName("Contract")
                If TrackingCategory Is Nothing Then
                    Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")
                End If
                Dim dt As DataTable = ds.Tables(0)
                If (dt.Rows.Count > 0) Then
                    Dim val As Decimal = 0
                    For Each drv As DataRow In dt.Rows
                        ' Each row's Value is parsed as a decimal, and a value that cannot be
                        ' parsed throws out of the method.
                        val = val + Decimal.Parse(drv("Value"))
                    Next
                    ' A zero or positive total gives an invoice and a negative total gives a
                    ' credit note. For example, rows of -100 and 20 total -80, so a credit note is
                    ' built, and its lines are later sign-flipped to 100 and -20.
                    If (val >= 0) Then
                        inv = New Invoice()
                        isInvoice = True
                    Else
                        inv = New CreditNote()
                        isInvoice = False
                    End If

                    Dim dr As DataRow = dt.Rows(0)
                    ' Spaces are removed from the document number, so 'INV 001' is sent as
                    ' 'INV001'.
                    Dim InvoiceName As String = dr("InvoiceName").ToString.Replace(" ", "")
                    Dim CustomerName As String = dr("Customer").ToString
                    inv.Number = InvoiceName
                    Dim CUST = S.GetContactByName(CustomerName)
                    If CUST Is Nothing Then
                        Throw New Exception("Customer '" & CustomerName & "' does not exist in Xero")
                    End If
                    inv.Contact = CUST
                    ' DateTime.Parse uses the current culture, so the date text must match the
                    ' date format of the machine running this.
                    inv.Date = DateTime.Parse(dr("InvoiceDate"))
                    ' Optional columns such as DueDate and CustomerReference are read only when
                    ' the query returned them, and an absent column leaves the property unset.
                    If (dt.Columns.Contains("DueDate")) Then
                        inv.DueDate = DateTime.Parse(dr("DueDate"))
                    End If
                    If (dt.Columns.Contains("CustomerReference")) Then
                        inv.Reference = dr("CustomerReference").ToString
                    End If

                    Dim tmpAddress As String = ""
                    For Each c As String In {"CustomerBillingAddressLine1", "CustomerBillingAddressLine2", "CustomerBillingAddressLine3", "CustomerBillingAddressLine4"}
                        If dt.Columns.Contains(c) Then
                            tmpAddress &= dr(c) & vbNewLine
                        End If
                    Next

                    Dim lines = New List(Of LineItem)
                    For Each drd As DataRow In dt.Rows
                        Dim line As LineItem = New LineItem
                        line.Quantity = Decimal.Parse(drd("Quantity"))
                        ' The LineType column carries the Xero item code. The item must exist
                        ' because its sales account code is copied onto the line.
                        Dim ItemCode As String = drd("LineType")
                        Dim i = S.GetItemsByCode(ItemCode)
                        If i Is Nothing Then
                            Throw New Exception("Item Code '" & ItemCode & "' does not exist in Xero.")
                        End If
                        line.ItemCode = ItemCode
                        ' The description falls back to ItemName when ItemDescription is absent or
                        ' blank after trimming. Appending an empty string turns a DBNull field
                        ' into empty text instead of failing.
                        If dt.Columns.Contains("ItemDescription") Then
                            line.Description = drd("ItemDescription") & ""
                            If (line.Description.Trim.Length = 0) Then
                                line.Description = drd("ItemName") & ""
                            End If
                        Else
                            line.Description = drd("ItemName") & ""
                        End If
                        line.AccountCode = i.SalesDetails.AccountCode
                        line.LineAmount = Decimal.Parse(drd("Value"))
                        ' Credit note lines are sent with the opposite sign to the row, so the
                        ' negative rows that made the total negative become positive amounts.
                        If (Not isInvoice) Then
                            line.LineAmount = -line.LineAmount
                        End If
                        Dim discount As Decimal = 0
                        ' DiscountValue is treated as a percentage and is also sent as the line's
                        ' DiscountRate.
                        If dt.Columns.Contains("DiscountValue") Then
                            discount = Decimal.Parse(drd("DiscountValue"))
                            line.DiscountRate = discount
                        End If

                        ' UnitAmount is worked back from the discounted line total as LineAmount /
                        ' ((100 - discount) / 100) / Quantity. For example, LineAmount 90 with
                        ' discount 10 and Quantity 2 gives 90 / 0.9 / 2 = 50. A zero quantity or a
                        ' 100 percent discount would divide by zero, so UnitAmount is left unset
                        ' in those cases.
                        If line.Quantity <> 0 AndAlso discount <> 100 Then
                            line.UnitAmount = line.LineAmount / Decimal.Divide(100 - discount, 100) / line.Quantity
                        End If

                        ' A non-blank Contract value tags the line with an option under the
                        ' 'Contract' category. When that option is not yet in Xero it is created
                        ' through ImportTrackingOption, and the returned option's name is used.
                        If (dt.Columns.Contains("Contract")) Then
                            Dim contract As String = drd("Contract") & ""
                            If (contract.Trim.Length > 0) Then
                                Dim trackingoption As [Option] = S.GetTrackingOptionByCategory(TrackingCategory, contract)
                                If trackingoption Is Nothing Then
                                    trackingoption = S.ImportTrackingOption(TrackingCategory, contract)
                                End If
                                Dim tracking = New ItemTracking
                                Dim tracking_cat = New ItemTrackingCategory
                                tracking_cat.Name = TrackingCategory.Name
                                tracking_cat.Option = trackingoption.Name
                                tracking.Add(tracking_cat)
                                line.Tracking = tracking
                            End If
                        End If


                        ' Every line must carry a TaxCode naming an existing Xero tax rate. A
                        ' missing column, a blank value or an unknown name aborts the whole
                        ' document, and the rate's TaxType is what goes on the line.
                        If (dt.Columns.Contains("TaxCode")) Then
                            Dim tc = New TaxCodeLink
                            Dim taxCode As String = drd("TaxCode") & ""
                            taxCode = taxCode.Trim
                            If (taxCode.Length > 0) Then

                                Dim xtc = S.GetTaxRateByName(taxCode)
                                If xtc Is Nothing Then
                                    Throw New Exception("Tax Code '" & taxCode & "' does not exist in Xero.")
                                Else
                                    line.TaxType = xtc.TaxType
                                End If
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                            End If
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If

                        lines.Add(line)
                    Next

                    ' The document currency follows the contact's default currency. Line amounts
                    ' are declared tax-exclusive, so tax from each line's TaxType is added on top.
                    inv.CurrencyCode = CUST.DefaultCurrency
                    inv.LineItems = lines
                    inv.Type = InvoiceType.AccountsReceivable
                    ' Submitted status sends the document for approval rather than leaving it as a
                    ' draft.
                    inv.Status = InvoiceStatus.Submitted
                    inv.LineAmountTypes = LineAmountType.Exclusive
                    ' The import happens in one call after every row passed its lookups, so a
                    ' failing row leaves nothing in Xero except any tracking options already
                    ' created for earlier rows.
                    If (isInvoice) Then
                        S.ImportInvoice(inv)
                    Else
                        S.ImportCreditNote(inv)
                    End If

                    dr = Nothing

                End If

            Catch ve As ValidationException
                Dim msgV = ve.Message
                For Each verr As ValidationError In ve.ValidationErrors
                    msgV &= " - " & verr.Message
                Next
                Throw New Exception(msgV)
            Catch xae As XeroApiException
                ' For other Xero API failures, the inner exception's message replaces the outer
                ' one when an inner exception is present.
                Throw New Exception(If(xae.InnerException IsNot Nothing, xae.InnerException.Message, xae.Message))
            Catch ex As Exception
                Throw ex
            End Try
        End If
        Return msg
    End Function
    ''' <summary>
    ''' Follows the same flow as SaveXeroSaleInvoice but always builds a PurchaseOrder. There is no
    ''' sign check or negation, the contact comes from the Supplier column, DueDate becomes the
    ''' delivery date, and each line posts to the item's purchase account.
    ''' </summary>
    Private Function SaveXeroPurchaseOrder(ds As DataSet) As String
        Dim msg As String = ""

        Dim inv = New PurchaseOrder()
        Dim TrackingCategory As TrackingCategory
        If ds IsNot Nothing Then
            Try
                Dim S As clsXero = New clsXero
                TrackingCategory = S.GetTrackingCategoryByName("Contract")
                If TrackingCategory Is Nothing Then
                    Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")
                End If
                Dim dt As DataTable = ds.Tables(0)
                If (dt.Rows.Count > 0) Then
                    Dim dr As DataRow = dt.Rows(0)
                    Dim InvoiceName As String = dr("InvoiceName").ToString.Replace(" ", "")
                    Dim SupplierName As String = dr("Supplier").ToString
                    inv.Number = InvoiceName
                    Dim supp = S.GetContactByName(SupplierName)
                    If supp Is Nothing Then
                        Throw New Exception("Supplier '" & SupplierName & "' does not exist in Xero")
                    End If
                    inv.Contact = supp
                    inv.Date = DateTime.Parse(dr("InvoiceDate"))
                    If (dt.Columns.Contains("DueDate")) Then
                        inv.DeliveryDate = DateTime.Parse(dr("DueDate"))
                    End If
                    If (dt.Columns.Contains("SupplierReference")) Then
                        inv.Reference = dr("SupplierReference").ToString
                    End If

                    Dim tmpAddress As String = ""
                    ' Each address column that is present is appended followed by a newline, so
                    ' lines 'A' and 'B' give 'A', a line break, 'B' and a trailing line break.
                    ' Missing columns are simply skipped.
                    For Each c As String In {"SupplierBillingAddressLine1", "SupplierBillingAddressLine2", "SupplierBillingAddressLine3", "SupplierBillingAddressLine4"}
                        If dt.Columns.Contains(c) Then
                            tmpAddress &= dr(c) & vbNewLine
                        End If
                    Next
                    inv.DeliveryAddress = tmpAddress

                    Dim lines = New List(Of LineItem)
                    For Each drd As DataRow In dt.Rows
                        Dim line As LineItem = New LineItem
                        line.Quantity = Decimal.Parse(drd("Quantity"))
                        Dim ItemCode As String = drd("LineType")
                        Dim i = S.GetItemsByCode(ItemCode)
                        If i Is Nothing Then
                            Throw New Exception("Item Code '" & ItemCode & "' does not exist in Xero.")
                        End If
                        line.ItemCode = ItemCode
                        If dt.Columns.Contains("ItemDescription") Then
                            line.Description = drd("ItemDescription") & ""
                            If (line.Description.Trim.Length = 0) Then
                                line.Description = drd("ItemName") & ""
                            End If
                        Else
                            line.Description = drd("ItemName") & ""
                        End If
                        line.AccountCode = i.PurchaseDetails.AccountCode
                        ' Line amounts are taken as they come, so a negative Value stays negative
                        ' on the order.
                        line.LineAmount = Decimal.Parse(drd("Value"))
                        Dim discount As Decimal = 0
                        If dt.Columns.Contains("DiscountValue") Then
                            discount = Decimal.Parse(drd("DiscountValue"))
                            line.DiscountRate = discount
                        End If
                        ' Uses the same unit price calculation as the invoice path: for example,
                        ' Value 45 with a 25 percent discount and Quantity 3 gives 45 / 0.75 / 3 =
                        ' 20.
                        If line.Quantity <> 0 AndAlso discount <> 100 Then
                            line.UnitAmount = line.LineAmount / Decimal.Divide(100 - discount, 100) / line.Quantity
                        End If

                        If (dt.Columns.Contains("Contract")) Then
                            Dim contract As String = drd("Contract") & ""
                            If (contract.Trim.Length > 0) Then
                                Dim trackingoption As [Option] = S.GetTrackingOptionByCategory(TrackingCategory, contract)
                                If trackingoption Is Nothing Then
                                    trackingoption = S.ImportTrackingOption(TrackingCategory, contract)
                                End If
                                Dim tracking = New ItemTracking
                                Dim tracking_cat = New ItemTrackingCategory
                                tracking_cat.Name = TrackingCategory.Name
                                tracking_cat.Option = trackingoption.Name
                                tracking.Add(tracking_cat)
                                line.Tracking = tracking
                            End If
                        End If


                        ' Applies the same tax rule as invoices: a missing, blank or unknown tax
                        ' code stops the order before it is imported.
                        If (dt.Columns.Contains("TaxCode")) Then
                            Dim tc = New TaxCodeLink
                            Dim taxCode As String = drd("TaxCode") & ""
                            taxCode = taxCode.Trim
                            If (taxCode.Length > 0) Then

                                Dim xtc = S.GetTaxRateByName(taxCode)
                                If xtc Is Nothing Then
                                    Throw New Exception("Tax Code '" & taxCode & "' does not exist in Xero.")
                                Else
                                    line.TaxType = xtc.TaxType
                                End If
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                            End If
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If

                        lines.Add(line)
                    Next
                    inv.CurrencyCode = supp.DefaultCurrency
                    inv.LineItems = lines
                    inv.LineAmountTypes = LineAmountType.Exclusive
                    inv.Status = PurchaseOrderStatus.Submitted
                    ' The order is imported only after all lines were built, so any lookup failure
                    ' leaves no order in Xero.
                    S.ImportPurchaseOrder(inv)
                    dr = Nothing
                End If
            Catch ve As ValidationException
                Dim msgV = ve.Message
                For Each verr As ValidationError In ve.ValidationErrors
                    msgV &= " - " & verr.Message
                Next
                Throw New Exception(msgV)
            Catch xae As XeroApiException
                Throw New Exception(If(xae.InnerException IsNot Nothing, xae.InnerException.Message, xae.Message))
            Catch ex As Exception
                Throw ex
            End Try
        End If
        Return msg
    End Function


End Module
