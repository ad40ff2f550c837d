' Builds one Xero sales document from the rows of a DataSet's first table and sends it through a
' clsXeroAPI2 connection. The code sums all row values first: a total of zero or more produces an
' ACCREC invoice, and a negative total produces an ACCRECCREDIT credit note. Header fields come
' from the first row only, and each row becomes one line item. Items, tracking options and tax
' rates are looked up in Xero and kept in local lists, so a repeated code is fetched only once per
' call. Problems are raised as exceptions, and the string returned is empty on every path that
' returns.
Imports CefSharp
Imports CefSharp.Internals
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports Newtonsoft.Json
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Deployment.Internal
Imports System.Net.Http
Imports System.Net.Mail
Imports System.ServiceProcess
Imports System.Web
Imports Xero.Api.Core
Imports Xero.Api.Example.Applications
Imports Xero.NetStandard.OAuth2
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Model.Accounting
Imports Xero.NetStandard.OAuth2.Token

Partial Module mdlStartup

    ''' <summary>
    ''' Needs the columns Value, Quantity, LineType, InvoiceName, Customer, InvoiceDate and TaxCode,
    ''' and ItemName when ItemDescription is absent or blank. DueDate, CustomerReference,
    ''' DiscountValue and Contract are optional. A null DataSet returns at once, before any
    ''' connection is made.
    ''' </summary>
    Private Async Function SaveXeroSaleInvoice2(ds As DataSet) As Task(Of String)

        Dim strErrMsg As String = ""

        If ds Is Nothing Then Return strErrMsg

        Try

            Dim objXero As New clsXeroAPI2
            ' Connects before any lookup is made; every later Xero call in this function uses this
            ' same object.
            Await objXero.ConnectToXero(False)

            ' This flag picks the object type for the document. It also picks the line sign, the
            ' Type and Status values and which import call runs.
            Dim isInvoice As Boolean = False 'true=invoice false=credit note

            ' These lists are caches that last only for this call. They are searched before Xero
            ' is asked, so repeated codes across rows cost one lookup each.
            Dim lstItems As List(Of Item) = New List(Of Item)
            Dim lstTrackingOptions As List(Of TrackingOption) = New List(Of TrackingOption)
            Dim lstTaxCodes As List(Of TaxRate) = New List(Of TaxRate)

            Dim trackingCategory As TrackingCategory
            Const trackingCategoryName As String = "Contract"
            ' The category is fetched before any row is read, so a missing "Contract" category
            ' stops the import even when no row has a Contract value.
            trackingCategory = Await objXero.GetTrackingCategoryByName(trackingCategoryName, 3)
            If trackingCategory Is Nothing Then
                Throw New Exception("Tracking Category '" & trackingCategoryName & "' does not exist in Xero. Please create it.")
            End If

            Dim dt As DataTable = ds.Tables(0)

            ' An empty table sends nothing and returns the empty string.
            If dt.Rows.Count > 0 Then

                Dim decInvoiceTotalValue As Decimal = 0.0
                For Each Row As DataRow In dt.Rows
                    ' The sum decides invoice versus credit note. For example, rows of 100 and
                    ' -150 give -50, which makes a credit note, while a total of exactly 0 makes
                    ' an invoice.
                    decInvoiceTotalValue = decInvoiceTotalValue + Decimal.Parse(Row("Value"))
                Next Row

                Dim dRow As DataRow
                dRow = dt.Rows(0)
                ' Spaces are removed from the document number, so "INV 001" becomes "INV001".
                Dim strInvoiceName As String = dRow("InvoiceName").ToString().Replace(" ", "")
                Dim strCustomer As String = dRow("Customer").ToString
                Dim dtInvoiceDate As DateTime = DateTime.Parse(dRow("InvoiceDate"))

                ' This is declared as Object so the shared property assignments below bind late on
                ' either an Invoice or a CreditNote. Those members must exist on both types, and a
                ' wrong name fails only at run time.
                Dim objInvoice As Object
                If decInvoiceTotalValue >= 0 Then
                    objInvoice = New Invoice
                    isInvoice = True
                    objInvoice.InvoiceNumber = strInvoiceName

                    If dt.Columns.Contains("DueDate") Then
                        objInvoice.DueDate = DateTime.Parse(dRow("DueDate"))
                    Else
                        ' With no DueDate column, the due date equals the invoice date. Credit
                        ' notes get no due date.
                        objInvoice.DueDate = dtInvoiceDate
                    End If

                Else
                    objInvoice = New CreditNote
                    isInvoice = False
                    objInvoice.CreditNoteNumber = strInvoiceName
                End If

                objInvoice.Date = dtInvoiceDate
                ' The customer is matched by name, and a missing customer aborts the whole
                ' document.
                Dim objContact As Contact = Await objXero.GetContactByName(strCustomer, 3)
                If objContact Is Nothing Then Throw New Exception("Customer '" & strCustomer & "' does not exist in Xero")

                objInvoice.Contact = objContact

                If dt.Columns.Contains("CustomerReference") Then
                    objInvoice.Reference = dRow("CustomerReference").ToString
                End If

                Dim strBillingAddress As String = ""
                For Each columnName As String In {"CustomerBillingAddressLine1", "CustomerBillingAddressLine2", "CustomerBillingAddressLine3", "CustomerBillingAddressLine4"}
                    If dt.Columns.Contains(columnName) Then strBillingAddress = strBillingAddress & (dRow(columnName) & vbCrLf)
                Next

                Dim lstLineItems As New List(Of LineItem)

                For Each Row As DataRow In dt.Rows

                    Dim objLineItem As New LineItem
                    Dim quantity As Decimal = Decimal.Parse(Row("Quantity"))
                    objLineItem.Quantity = quantity

                    Dim itemCode As String = Row("LineType")
                    ' The cache is matched on the item Code, which equals the row's LineType
                    ' value.
                    Dim matchingItems = From c In lstItems Where c.Code = itemCode
                    Dim matchingItem = matchingItems.FirstOrDefault

                    If matchingItem Is Nothing Then
                        Dim objItem As Item = Await objXero.GetItemsByCode(itemCode, 3)
                        If objItem Is Nothing Then Throw New Exception("Item Code '" & itemCode & "' does not exist in Xero.")
                        lstItems.Add(objItem)
                        matchingItem = objItem


                    End If


                    objLineItem.ItemCode = itemCode

                    If dt.Columns.Contains("ItemDescription") Then
                        ' Appending an empty string turns the cell into a String before Trim. A
                        ' blank description falls back to ItemName.
                        objLineItem.Description = Row("ItemDescription") & ""
                        If objLineItem.Description.Trim.Length = 0 Then
                            objLineItem.Description = Row("ItemName") & ""
                        End If
                    Else
                        objLineItem.Description = Row("ItemName") & ""
                    End If


                    ' The account code comes from the Xero item's sales details, not from the row.
                    objLineItem.AccountCode = matchingItem.SalesDetails.AccountCode

                    Dim lineItemAmount As Decimal = Decimal.Parse(Row("Value"))

                    If Not isInvoice Then
                        ' On a credit note, every line amount has its sign reversed, so negative
                        ' lines become positive credits and positive lines reduce the credit.
                        lineItemAmount = -lineItemAmount

                    End If

                    Dim discount As Decimal = 0

                    If dt.Columns.Contains("DiscountValue") Then
                        discount = Decimal.Parse(Row("DiscountValue"))
                        ' The discount is a percentage, which is what the unit-price formula below
                        ' assumes. When the column is absent, discount stays 0 and the price is
                        ' just value divided by quantity.
                        objLineItem.DiscountRate = discount
                    End If

                    ' Rebuilds the gross unit price from the discounted line value. For example,
                    ' Value 110, discount 10 and quantity 2 gives 110 / 0.9 / 2 = 61.11. A
                    ' discount of 100 or a quantity of 0 leaves the unit amount unset.
                    If quantity <> 0 AndAlso discount <> 100 Then
                        Dim unitAmount As Decimal = lineItemAmount / ((100.0 - discount) / 100) / quantity
                        objLineItem.UnitAmount = unitAmount
                    End If

                    If dt.Columns.Contains("Contract") Then
                        Dim strTrackingOption As String = Row("Contract") & ""
                        ' A blank Contract value leaves the line without tracking.
                        If strTrackingOption.Trim.Length > 0 Then
                            Dim matchingTrackingOption As TrackingOption = Nothing

                            matchingTrackingOption = ( _
                                    From c In lstTrackingOptions Where c.Name = strTrackingOption).FirstOrDefault

                            If matchingTrackingOption Is Nothing Then
                                ' An option name not yet in the cache is looked up under the
                                ' category. If it is not found, it is created in Xero, and either
                                ' result is cached by name.
                                matchingTrackingOption = objXero.GetTrackingOptionByCategory(trackingCategory, strTrackingOption, 3)

                                If matchingTrackingOption Is Nothing Then
                                    matchingTrackingOption = Await objXero.ImportTrackingOption(trackingCategory, strTrackingOption, 3)
                                End If

                                lstTrackingOptions.Add(matchingTrackingOption)
                            End If

                            Dim objLineItemTracking As New LineItemTracking
                            ' Tracking links by category name and option name, not by IDs.
                            objLineItemTracking.Name = trackingCategory.Name
                            objLineItemTracking.Option = matchingTrackingOption.Name

                            Dim trackingCategories As New List(Of LineItemTracking)
                            trackingCategories.Add(objLineItemTracking)
                            objLineItem.Tracking = trackingCategories

                        End If


                    End If

                    If dt.Columns.Contains("TaxCode") Then
                        Dim taxCodeLink = New MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink()

                        ' A TaxCode that is blank or whose column is missing stops the whole
                        ' document, because every line must carry a tax type.
                        Dim strTaxCodeItem As String = Row("TaxCode") & ""
                        strTaxCodeItem = strTaxCodeItem.Trim

                        If strTaxCodeItem.Length > 0 Then

                            Dim matchingTaxRates = From c In lstTaxCodes Where c.Name = strTaxCodeItem
                            Dim matchingTaxRate = matchingTaxRates.FirstOrDefault

                            If matchingTaxRate Is Nothing Then
                                Dim objTaxRate As TaxRate = Await objXero.GetTaxRateByName(strTaxCodeItem, 3)
                                If objTaxRate Is Nothing Then Throw New Exception("Tax Code '" & strTaxCodeItem & "' does not exist in Xero.")
                                lstTaxCodes.Add(objTaxRate)
                                matchingTaxRate = objTaxRate


                            End If

                            ' The line gets Xero's TaxType for the rate whose Name matches the
                            ' row's TaxCode.
                            objLineItem.TaxType = matchingTaxRate.TaxType
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If
                    Else
                        Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                    End If


                    lstLineItems.Add(objLineItem)
                Next

                ' The currency is taken from the contact's default currency, not from the data.
                objInvoice.CurrencyCode = objContact.DefaultCurrency
                objInvoice.LineItems = lstLineItems

                ' The amounts are tax-inclusive, so the row Values and the unit amounts derived
                ' from them already include tax.
                objInvoice.LineAmountTypes = LineAmountTypes.Inclusive


                If isInvoice Then
                    objInvoice.Type = Invoice.TypeEnum.ACCREC
                    ' The invoice is sent as SUBMITTED, wrapped in a one-element Invoices
                    ' collection for the import call.
                    objInvoice.Status = Invoice.StatusEnum.SUBMITTED


                    Dim lstInvoices As New List(Of Invoice)
                    lstInvoices.Add(objInvoice)

                    Dim invoices As New Invoices
                    invoices._Invoices = lstInvoices
                    Await objXero.ImportInvoices(invoices, 3)
                Else
                    ' A credit note takes the same path through a CreditNotes collection. Its line
                    ' amounts were sign-flipped above, so they are positive here.
                    objInvoice.Type = CreditNote.TypeEnum.ACCRECCREDIT
                    objInvoice.Status = CreditNote.StatusEnum.SUBMITTED

                    Dim lstCreditNotes As New List(Of CreditNote)
                    lstCreditNotes.Add(objInvoice)

                    Dim creditNotes As New CreditNotes
                    creditNotes._CreditNotes = lstCreditNotes
                    Await objXero.ImportCreditNotes(creditNotes, 3)
                End If

                dRow = Nothing

            End If

        Catch ex As Xero.NetStandard.OAuth2.Client.ApiException
            ' Xero API errors are rethrown as plain exceptions that carry only the message text.
            Throw New Exception(ex.Message)
        Catch ex As Exception
            Throw ex

        End Try

        ' strErrMsg is never changed from its initial value, so callers learn of failure only
        ' through exceptions.
        Return strErrMsg

    End Function


End Module
