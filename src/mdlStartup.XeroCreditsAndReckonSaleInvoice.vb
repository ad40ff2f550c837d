' Sends accounting documents built from a DataSet to an external accounting system: customer and
' supplier credit notes go to Xero through clsXero, and sale invoices go to Reckon Accounts
' through clsReckonAccount. Each function reads the first table. Header fields such as the number,
' contact, dates and reference come from its first row, and one line item is built from every row,
' including that first row. Each remote lookup of contact, item or tax rate is checked before the
' document is sent, and a missing one raises an exception, so a document is submitted only once
' every line has passed. All three functions return an empty string on success and report failure
' only by throwing.
Imports System.ServiceProcess
Imports System.IO.File
Imports System.Collections
Imports System.Reflection

Imports Existco.Logging
Imports Existco.Validation
Imports System.Net.Http
Imports System.IO.Compression
Imports MYOB.AccountRight.Interop
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports BrivoRix.Utility.General
Imports BrivoRix.Utility.Database
Imports System.Data.SqlClient
Imports Xero.Api.Example.Applications
Imports System.Web
Imports Newtonsoft.Json
Imports Xero.Api.Example.TokenStores
Imports System.Net.Mail

Imports Xero.Api.Core
Imports Xero.Api.Infrastructure.OAuth
Imports Xero.Api.Serialization
Imports Xero.Api.Core.Model
Imports Xero.Api.Infrastructure.Exceptions
Imports Xero.Api.Example.Applications.Partner
Imports CefSharp.DevTools.CSS
Imports Xero.Api.Example.Model
Imports System.Windows.Forms
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Extensions
Imports MYOB.AccountRight.SDK
Imports Existco.Logging.LevelTypes

Partial Module mdlStartup

    ''' <summary>
    ''' Posts the first table to Xero as a submitted accounts-receivable credit note for the
    ''' customer. A null DataSet or an empty first table sends nothing and returns an empty string.
    ''' With a non-null DataSet, however, the 'Contract' tracking category must still exist, because
    ''' it is checked before the row count.
    ''' </summary>
    Private Function SaveXeroSaleCredit(ds As DataSet) As String
        ' msg is never assigned after this, so a caller that gets a return value always receives
        ' an empty string.
        Dim msg As String = ""
        Dim saleCredit As New Xero.Api.Core.Model.CreditNote

        If Not ds Is Nothing Then
            Try
                Dim x As New clsXero

                ' The category is fetched once and reused for every line's tracking, and failing
                ' here stops the whole credit note before any row is read.
                Dim tCategory As Xero.Api.Core.Model.TrackingCategory = x.GetTrackingCategoryByName("Contract")
                If tCategory Is Nothing Then
                    Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")
                End If

                Dim dtHead As DataTable = ds.Tables(0)
                If dtHead.Rows.Count > 0 Then
                    Dim rowHead As DataRow = dtHead.Rows(0)

                    ' Spaces are stripped from the invoice name, so 'CN 1001' becomes the credit
                    ' note number 'CN1001'.
                    Dim invoiceName As String = rowHead("InvoiceName").ToString.Replace(" ", "")
                    Dim customerName As String = rowHead("Customer").ToString

                    saleCredit.Number = invoiceName

                    ' The contact found here is used twice: as the credit note's contact and,
                    ' after the line loop, as the source of its currency.
                    Dim contact As Xero.Api.Core.Model.Contact = x.GetContactByName(customerName)
                    If contact Is Nothing Then
                        Throw New Exception("Customer '" & customerName & "' does not exist in Xero")
                    End If
                    saleCredit.Contact = contact

                    ' DateTime.Parse reads the text using the machine's current culture. A null or
                    ' unparsable date throws and aborts the post.
                    saleCredit.Date = DateTime.Parse(CStr(rowHead("InvoiceDate")))
                    ' DueDate and CustomerReference are optional columns, and when a column is
                    ' absent that field is left unset on the credit note.
                    If dtHead.Columns.Contains("DueDate") Then
                        saleCredit.DueDate = DateTime.Parse(CStr(rowHead("DueDate")))
                    End If

                    If dtHead.Columns.Contains("CustomerReference") Then
                        saleCredit.Reference = rowHead("CustomerReference").ToString
                    End If

                    Dim addrs As String = ""
                    For Each field As String In {"CustomerBillingAddressLine1", "CustomerBillingAddressLine2", "CustomerBillingAddressLine3", "CustomerBillingAddressLine4"}
                        If dtHead.Columns.Contains(field) Then
                            addrs &= rowHead(field) & vbNewLine
                        End If
                    Next

                    Dim lineItems As New System.Collections.Generic.List(Of Xero.Api.Core.Model.LineItem)
                    ' Every row, including the header row used above, becomes one line item, so
                    ' the table carries header columns repeated beside the per-line columns.
                    For Each row As DataRow In dtHead.Rows
                        Dim lineItem As New Xero.Api.Core.Model.LineItem
                        lineItem.Quantity = Decimal.Parse(CStr(row("Quantity")))

                        Dim itemCode As String = CStr(row("LineType"))
                        ' LineType holds the item code. The item must already exist in Xero, and
                        ' its sales account code becomes the line's account.
                        Dim iItem As Xero.Api.Core.Model.Item = x.GetItemsByCode(itemCode)
                        If iItem Is Nothing Then
                            Throw New Exception("Item Code '" & itemCode & "' does not exist in Xero.")
                        End If

                        lineItem.ItemCode = itemCode
                        ' Description falls back to ItemName when the ItemDescription column is
                        ' missing or holds only whitespace. Appending an empty string turns a
                        ' DBNull into empty text rather than failing.
                        If dtHead.Columns.Contains("ItemDescription") Then
                            lineItem.Description = row("ItemDescription") & ""
                            If lineItem.Description.Trim.Length = 0 Then
                                lineItem.Description = row("ItemName") & ""
                            End If
                        Else
                            lineItem.Description = row("ItemName") & ""
                        End If
                        lineItem.AccountCode = iItem.SalesDetails.AccountCode

                        ' The line amount is forced positive with Math.Abs, so a row value of -250
                        ' posts as 250. The credit note type, not the sign, marks it as a credit.
                        lineItem.LineAmount = Math.Abs(Decimal.Parse(CStr(row("Value"))))
                        Dim DiscountPercent As Decimal = 0
                        If dtHead.Columns.Contains("DiscountValue") Then
                            ' The discount is sent as an absolute rate, but the unit amount below
                            ' uses the value as read. A row of -10 therefore gives a rate of 10
                            ' while the line total is divided by 1.10.
                            DiscountPercent = Decimal.Parse(CStr(row("DiscountValue")))
                            lineItem.DiscountRate = Math.Abs(DiscountPercent)
                        End If

                        'XERO  Excl of Tax if lineitem.discountrate is present.
                        If lineItem.Quantity <> 0 AndAlso DiscountPercent <> 100 Then
                            ' The unit amount is worked back from the discounted line total. With
                            ' LineAmount 90, discount 10 and quantity 3, 90 / 0.9 = 100 gross,
                            ' then 100 / 3 = 33.333... per unit. A quantity of 0 or a 100 percent
                            ' discount would divide by zero, so the unit amount is left unset in
                            ' those cases.
                            lineItem.UnitAmount = lineItem.LineAmount / ((100 - DiscountPercent) / 100) / lineItem.Quantity
                        End If

                        ' Contract is optional per row, and a blank value leaves the line
                        ' untracked.
                        If dtHead.Columns.Contains("Contract") Then
                            Dim Contract As String = row("Contract") & ""
                            If Contract.Trim.Length > 0 Then
                                ' A missing option under the category is created in Xero on the
                                ' spot. Options may therefore already have been added even if a
                                ' later line fails and the credit note is never sent.
                                Dim tOpt As Xero.Api.Core.Model.Option = x.GetTrackingOptionByCategory(tCategory, Contract)
                                If tOpt Is Nothing Then
                                    tOpt = x.ImportTrackingOption(tCategory, Contract)
                                End If

                                ' Each tracked line carries exactly one entry, pairing the
                                ' category name with the option's name as returned from Xero.
                                Dim tList As New Xero.Api.Core.Model.ItemTracking
                                Dim tItm As New Xero.Api.Core.Model.ItemTrackingCategory
                                tItm.Name = tCategory.Name
                                tItm.Option = tOpt.Name
                                tList.Add(tItm)

                                lineItem.Tracking = tList
                            End If
                        End If

                        'Tax
                        If dtHead.Columns.Contains("TaxCode") Then
                            Dim taxCode As New TaxCodeLink
                            Dim lineItemTaxCode As String = row("TaxCode") & ""
                            lineItemTaxCode = lineItemTaxCode.Trim
                            If lineItemTaxCode.Length > 0 Then
                                ' The tax code text is matched to a Xero tax rate by name, and the
                                ' line is sent with that rate's TaxType. A missing TaxCode column
                                ' or a blank value on any row throws, so every line must carry
                                ' tax.
                                Dim iTax As Xero.Api.Core.Model.TaxRate = x.GetTaxRateByName(lineItemTaxCode)
                                If iTax Is Nothing Then
                                    Throw New Exception("Tax Code '" & lineItemTaxCode & "' does not exist in Xero.")
                                End If
                                lineItem.TaxType = iTax.TaxType
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.") ' tax code = empty
                            End If
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")

                        End If

                        lineItems.Add(lineItem)
                    Next

                    ' Currency follows the contact's default currency, not any column in the
                    ' table.
                    saleCredit.CurrencyCode = contact.DefaultCurrency

                    saleCredit.LineItems = lineItems

                    ' The type marks this as a customer credit, it is sent with Submitted status
                    ' rather than as a draft, and Inclusive tells Xero the line amounts include
                    ' tax.
                    saleCredit.Type = Xero.Api.Core.Model.Types.CreditNoteType.AccountsReceivable
                    saleCredit.Status = Xero.Api.Core.Model.Status.InvoiceStatus.Submitted
                    saleCredit.LineAmountTypes = Xero.Api.Core.Model.Types.LineAmountType.Inclusive

                    ' This is the only call that creates the credit note. Everything before it
                    ' either reads from Xero or creates tracking options.
                    x.ImportCreditNote(saleCredit)
                    rowHead = Nothing
                End If

            Catch exc1 As Xero.Api.Infrastructure.Exceptions.ValidationException
                ' Validation errors are flattened into one message of the form '<message> - <error
                ' 1> - <error 2>', so callers catching a plain Exception still see each reason.
                Dim emessage As String = exc1.Message
                For Each ValidationError In exc1.ValidationErrors
                    emessage = emessage & " - " & ValidationError.Message
                Next
                Throw New Exception(emessage)
            Catch exc1 As Xero.Api.Infrastructure.Exceptions.XeroApiException
                ' The Xero API exception is replaced by its inner exception's message, when it has one.
                Throw New Exception(If(exc1.InnerException IsNot Nothing, exc1.InnerException.Message, exc1.Message))
            Catch ex As Exception
                ' Any other exception, including those raised above for missing data, is passed on
                ' as the same object.
                Throw ex
            End Try
        End If

        Return msg
    End Function

    ''' <summary>
    ''' Posts the first table to Xero as a submitted accounts-payable credit note addressed to the
    ''' supplier. The return value is always empty, and errors are thrown.
    ''' </summary>
    Private Function SaveXeroPurchaseCredit(ds As DataSet) As String
        Dim msg As String = ""
        Dim purchaseCredit As New Xero.Api.Core.Model.CreditNote

        If Not ds Is Nothing Then
            Try
                Dim x As New clsXero

                ' As with the sale credit, the category is required even when the table has no
                ' rows.
                Dim tCategory As Xero.Api.Core.Model.TrackingCategory = x.GetTrackingCategoryByName("Contract")
                If tCategory Is Nothing Then
                    Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")
                End If

                Dim dtHead As DataTable = ds.Tables(0)
                If dtHead.Rows.Count > 0 Then
                    Dim rowHead As DataRow = dtHead.Rows(0)

                    Dim invoiceName As String = rowHead("InvoiceName").ToString.Replace(" ", "")
                    ' The contact is looked up from the Supplier column rather than Customer, and
                    ' its default currency later sets the credit note's currency.
                    Dim supplierName As String = rowHead("Supplier").ToString

                    purchaseCredit.Number = invoiceName

                    Dim contact As Xero.Api.Core.Model.Contact = x.GetContactByName(supplierName)
                    If contact Is Nothing Then
                        Throw New Exception("Supplier '" & supplierName & "' does not exist in Xero")
                    End If
                    purchaseCredit.Contact = contact

                    purchaseCredit.Date = DateTime.Parse(CStr(rowHead("InvoiceDate")))
                    If dtHead.Columns.Contains("DueDate") Then
                        purchaseCredit.DueDate = DateTime.Parse(CStr(rowHead("DueDate")))
                    End If
                    ' SupplierReference fills the reference only when that column exists.
                    If dtHead.Columns.Contains("SupplierReference") Then
                        purchaseCredit.Reference = rowHead("SupplierReference").ToString
                    End If

                    Dim lineItems As New System.Collections.Generic.List(Of Xero.Api.Core.Model.LineItem)
                    For Each row As DataRow In dtHead.Rows
                        Dim lineItem As New Xero.Api.Core.Model.LineItem
                        lineItem.Quantity = Decimal.Parse(CStr(row("Quantity")))

                        Dim itemCode As String = CStr(row("LineType"))
                        Dim iItem As Xero.Api.Core.Model.Item = x.GetItemsByCode(itemCode)
                        If iItem Is Nothing Then
                            Throw New Exception("Item Code '" & itemCode & "' does not exist in Xero.")
                        End If

                        lineItem.ItemCode = itemCode
                        If dtHead.Columns.Contains("ItemDescription") Then
                            lineItem.Description = row("ItemDescription") & ""
                            If lineItem.Description.Trim.Length = 0 Then
                                lineItem.Description = row("ItemName") & ""
                            End If
                        Else
                            lineItem.Description = row("ItemName") & ""
                        End If
                        ' The account code comes from the item's purchase details, the
                        ' payable-side counterpart of the sales account used for customer credits.
                        lineItem.AccountCode = iItem.PurchaseDetails.AccountCode

                        ' Unlike the sale credit, the value keeps its sign here, so a negative row
                        ' value stays negative on the line.
                        lineItem.LineAmount = Decimal.Parse(CStr(row("Value")))
                        Dim DiscountPercent As Decimal = 0
                        If dtHead.Columns.Contains("DiscountValue") Then
                            DiscountPercent = Decimal.Parse(CStr(row("DiscountValue")))
                            lineItem.DiscountRate = Math.Abs(DiscountPercent)
                        End If
                        'XERO  Excl of Tax if lineitem.discountrate is present.
                        If lineItem.Quantity <> 0 AndAlso DiscountPercent <> 100 Then
                            ' This is the same back-calculation as for sales. LineAmount 200,
                            ' discount 20 and quantity 4 give 200 / 0.8 = 250, then 62.5 per unit.
                            ' A zero quantity or a 100 percent discount leaves the unit amount
                            ' unset.
                            lineItem.UnitAmount = lineItem.LineAmount / ((100 - DiscountPercent) / 100) / lineItem.Quantity
                        End If

                        If dtHead.Columns.Contains("Contract") Then
                            Dim Contract As String = row("Contract") & ""
                            If Contract.Trim.Length > 0 Then
                                ' A missing option is created immediately, before the remaining
                                ' lines are checked.
                                Dim tOpt As Xero.Api.Core.Model.Option = x.GetTrackingOptionByCategory(tCategory, Contract)
                                If tOpt Is Nothing Then
                                    tOpt = x.ImportTrackingOption(tCategory, Contract)
                                End If

                                Dim tList As New Xero.Api.Core.Model.ItemTracking
                                Dim tItm As New Xero.Api.Core.Model.ItemTrackingCategory
                                tItm.Name = tCategory.Name
                                tItm.Option = tOpt.Name
                                tList.Add(tItm)

                                lineItem.Tracking = tList
                            End If
                        End If

                        'Tax
                        If dtHead.Columns.Contains("TaxCode") Then
                            Dim taxCode As New TaxCodeLink
                            Dim lineItemTaxCode As String = row("TaxCode") & ""
                            lineItemTaxCode = lineItemTaxCode.Trim
                            If lineItemTaxCode.Length > 0 Then
                                ' The tax rate must exist by name in Xero, and its TaxType is what
                                ' the line carries.
                                Dim iTax As Xero.Api.Core.Model.TaxRate = x.GetTaxRateByName(lineItemTaxCode)
                                If iTax Is Nothing Then
                                    Throw New Exception("Tax Code '" & lineItemTaxCode & "' does not exist in Xero.")
                                End If
                                lineItem.TaxType = iTax.TaxType
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.") ' tax code = empty
                            End If
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")

                        End If

                        lineItems.Add(lineItem)
                    Next

                    purchaseCredit.CurrencyCode = contact.DefaultCurrency

                    purchaseCredit.LineItems = lineItems

                    ' Accounts payable makes Xero treat this as a supplier credit, with
                    ' tax-inclusive amounts and submitted status.
                    purchaseCredit.Type = Xero.Api.Core.Model.Types.CreditNoteType.AccountsPayable
                    purchaseCredit.LineAmountTypes = Xero.Api.Core.Model.Types.LineAmountType.Inclusive
                    purchaseCredit.Status = Xero.Api.Core.Model.Status.InvoiceStatus.Submitted

                    x.ImportCreditNote(purchaseCredit)
                    rowHead = Nothing
                End If

            Catch exc1 As Xero.Api.Infrastructure.Exceptions.ValidationException
                ' The validation messages are joined with ' - ' after the main message, so a
                ' single plain exception carries every reason.
                Dim emessage As String = exc1.Message
                For Each ValidationError In exc1.ValidationErrors
                    emessage = emessage & " - " & ValidationError.Message
                Next
                Throw New Exception(emessage)
            Catch exc1 As Xero.Api.Infrastructure.Exceptions.XeroApiException
                ' The inner exception's message is preferred when one is present; otherwise the
                ' API exception's own message is used.
                Throw New Exception(If(exc1.InnerException IsNot Nothing, exc1.InnerException.Message, exc1.Message))
            Catch ex As Exception
                Throw ex
            End Try
        End If

        Return msg
    End Function

    ''' <summary>
    ''' Posts the first table to Reckon Accounts as a sale invoice through clsReckonAccount, using
    ''' either the hosted service or a local company file as the settings choose. It returns an
    ''' empty string on success. A non-zero reply code from Reckon is thrown as an exception
    ''' carrying Reckon's reply message.
    ''' </summary>
    Private Function SaveReckonAccSaleInvoice(ds As DataSet) As String
        Dim msg As String = ""

        If Not ds Is Nothing Then
            Dim x As clsReckonAccount = Nothing

            Try
                ' Hosted mode passes the API and redirect URLs, client credentials, subscription
                ' key, company file and user login from g_AppSettings. Otherwise only the
                ' application name and a local company file are given.
                If g_AppSettings.ReckonAccUseHosted Then
                    x = New clsReckonAccount(g_AppSettings.ReckonAccHostedAPIURL, g_AppSettings.ReckonAccHostedRedirectURL, g_AppSettings.ReckonAccHostedClientID, g_AppSettings.ReckonAccHostedClientSecret, g_AppSettings.ReckonAccHostedSubscriptionKey, g_AppSettings.ReckonAccHostedCompanyFile, g_AppSettings.ReckonAccHostedUsername, g_AppSettings.ReckonAccHostedPassword, False)
                Else ' maybe used for servers running reckon accounts desktop
                    x = New clsReckonAccount(Application.ProductName, g_AppSettings.ReckonAccCompanyFile)
                End If
                ' The connection is opened with the localQBD type in both modes, and before the
                ' row count is checked, so an empty table still opens and then closes a
                ' connection.
                x.OpenConnection(QBXMLRP2Lib.QBXMLRPConnectionType.localQBD)
                Dim invoice As New QBInvoice

                Dim dt As DataTable = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    Dim rowHead As DataRow = dt.Rows(0)

                    Dim invoiceName As String = rowHead("InvoiceName").ToString.Replace(" ", "")
                    invoice.Number = invoiceName

                    Dim customerName As String = rowHead("Customer").ToString

                    Dim xCustomer As XmlDocument

                    ' When the header row names a contract, the lookup is for the job
                    ' 'Customer:Contract', such as 'CustomerA:Job1'. Without a contract, the plain
                    ' customer must exist.
                    If dt.Columns.Contains("Contract") AndAlso rowHead("Contract").ToString.Trim.Length > 0 Then
                        Dim customerProject As String = rowHead("Contract").ToString
                        Dim customerJob As String = customerName & ":" & customerProject
                        xCustomer = x.GetCustomerByName(customerJob)

                        If xCustomer Is Nothing Then
                            Throw New Exception("Job '" & customerName & "' does not exist in Reckon Accounts")
                        End If

                    Else
                        xCustomer = x.GetCustomerByName(customerName)
                        If xCustomer Is Nothing Then
                            Throw New Exception("Customer '" & customerName & "' does not exist in Reckon Accounts")
                        End If

                    End If

                    ' Only the customer name is set on the invoice even when a job was matched, so
                    ' the job lookup serves as an existence check.
                    invoice.CustomerName = customerName

                    invoice.Date = DateTime.Parse(CStr(rowHead("InvoiceDate")))
                    If dt.Columns.Contains("DueDate") Then
                        invoice.DueDate = DateTime.Parse(CStr(rowHead("DueDate")))
                    End If
                    ' CustomerReference is sent as the invoice's PO number.
                    If dt.Columns.Contains("CustomerReference") Then
                        invoice.PONumber = rowHead("CustomerReference").ToString
                    End If


                    Dim billingAddress As New QBAddress

                    ' The four address lines map by position to Addr1, City, State and Country. A
                    ' missing column leaves that part empty, while a DBNull value in a present
                    ' column makes CStr throw.
                    If dt.Columns.Contains("CustomerBillingAddressLine1") Then
                        billingAddress.Addr1 = CStr(rowHead("CustomerBillingAddressLine1")) ' AddressLine  
                    End If
                    If dt.Columns.Contains("CustomerBillingAddressLine2") Then
                        billingAddress.City = CStr(rowHead("CustomerBillingAddressLine2")) '  Town 
                    End If
                    If dt.Columns.Contains("CustomerBillingAddressLine3") Then
                        billingAddress.State = CStr(rowHead("CustomerBillingAddressLine3")) 'County
                    End If
                    If dt.Columns.Contains("CustomerBillingAddressLine4") Then
                        billingAddress.Country = CStr(rowHead("CustomerBillingAddressLine4")) ' Country 
                    End If

                    invoice.BillingAddress = billingAddress

                    Dim lineItems As New System.Collections.Generic.List(Of QBInvoiceLineItem)
                    ' As with the Xero credits, every row, including the header row, becomes one
                    ' line.
                    For Each row As DataRow In dt.Rows
                        Dim lineItem As New QBInvoiceLineItem

                        lineItem.Quantity = Decimal.Parse(CStr(row("Quantity")))

                        Dim itemCode As String = CStr(row("LineType"))

                        ' The item lookup only confirms that the code exists; the line sends the
                        ' code text itself.
                        Dim xItem As XmlDocument = x.GetItemByCode(itemCode)
                        If xItem Is Nothing Then
                            Throw New Exception("Item Code '" & itemCode & "' does not exist in Reckon Accounts.")
                        End If

                        lineItem.ItemCode = itemCode
                        If dt.Columns.Contains("ItemDescription") Then
                            lineItem.Description = row("ItemDescription") & ""
                            If lineItem.Description.Trim.Length = 0 Then
                                lineItem.Description = row("ItemName") & ""
                            End If
                        Else
                            lineItem.Description = row("ItemName") & ""
                        End If

                        ' Amount is the row value less its tax: Value 110 and TaxValue 10 give an
                        ' Amount of 100. Without a TaxValue column, the full value is used.
                        Dim LineAmount As Decimal = Decimal.Parse(CStr(row("Value")))
                        Dim taxAmount As Decimal = 0
                        If dt.Columns.Contains("TaxValue") Then
                            taxAmount = Decimal.Parse(CStr(row("TaxValue")))
                        End If
                        lineItem.Amount = LineAmount - taxAmount

                        ' tax
                        If dt.Columns.Contains("TaxCode") Then
                            Dim lineItemTaxCode As String = row("TaxCode") & ""
                            lineItemTaxCode = lineItemTaxCode.Trim

                            If lineItemTaxCode.Length > 0 Then
                                ' The tax code must exist in Reckon Accounts, but it is passed on
                                ' as its own text, not as anything read from the lookup result.
                                Dim xTaxCode As XmlDocument = x.GetTaxRateByName(lineItemTaxCode)
                                If xTaxCode Is Nothing Then
                                    Throw New Exception("Tax Code '" & lineItemTaxCode & "' does not exist in Reckon Accounts.")
                                End If
                                lineItem.TaxCode = lineItemTaxCode
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.") ' tax code = empty
                            End If
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")

                        End If

                        lineItems.Add(lineItem)
                    Next

                    invoice.LineItems = lineItems

                    ' ImportInvoice returns the raw response, which GetResponseStatus splits into
                    ' a status code and a message. Any code other than '0' is treated as failure.
                    Dim resp As String = x.ImportInvoice(invoice)

                    Dim replyCode As String = ""
                    Dim replyMsg As String = ""
                    x.GetResponseStatus(resp, replyCode, replyMsg)
                    If replyCode <> "0" Then
                        Throw New Exception(replyMsg)
                    End If
                    rowHead = Nothing
                End If
            Catch ex As Exception
                ' The exception is rethrown, and the Finally block still closes the connection on
                ' the way out.
                Throw ex
            Finally
                ' Closing is wrapped in its own Try, so an error during close is ignored and
                ' cannot replace an exception already thrown from the body.
                Try
                    If Not x Is Nothing Then
                        x.CloseConnection()
                    End If
                Catch ex As Exception
                End Try
            End Try
        End If

        Return msg
    End Function
End Module
