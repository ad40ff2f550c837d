' Turns the rows of a DataSet's first table into a single Xero purchase bill, or into a supplier
' credit note when the row values add up to less than zero, and submits it. Header fields come
' from the first row, and each row becomes one line item. Items, contract tracking options and tax
' rates are cached in lists for the length of one call, so a code that repeats across rows is
' fetched from Xero only once. The Xero connection is opened before any lookup. The result is
' always an empty string, and every failure is raised as an exception.
Imports System.ServiceProcess
Imports System.Linq
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports Newtonsoft.Json.Serialization
Imports System.Drawing.Imaging
Imports System.Web
Imports System.Net.Mail
Imports System.ComponentModel
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Api
Imports Xero.NetStandard.OAuth2.Model.Accounting
Imports Invoice = Xero.NetStandard.OAuth2.Model.Accounting.Invoice

Partial Module mdlStartup
#Region "Xero"

    Private Async Function SaveXeroPurchaseInvoice2(ds As DataSet) As Task(Of String)
        Dim sMessage As String
        sMessage = ""
        ' A missing DataSet returns at once, before any connection to Xero is made.
        If ds Is Nothing Then
            Return sMessage
        End If
        Try
            Dim xeroAPI As New clsXeroAPI2
            Await xeroAPI.ConnectToXero(False)
            Dim isInvoice As Boolean = False

            Dim xContractTrackingCategory As Xero.NetStandard.OAuth2.Model.Accounting.TrackingCategory = Nothing
            Dim xItemCodes As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.Item)
            Dim xTrackingOptions As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.TrackingOption)
            Dim xTaxRates As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.TaxRate)

            'Get Contract Tracking Category
            xContractTrackingCategory = Await xeroAPI.GetTrackingCategoryByName("Contract", 3)
            ' The Contract category is required even when no row has a contract value, so a
            ' missing category stops every import.
            If xContractTrackingCategory Is Nothing Then
                Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")
            End If

            'Variables
            Dim tblInvoiceHeader As DataTable = ds.Tables(0)
            ' An empty table sends nothing, but the connection and the category check above have
            ' already run.
            If tblInvoiceHeader.Rows.Count > 0 Then

                ' add up the value column in grid
                Dim amountTotal As Decimal = 0
                For Each r As DataRow In tblInvoiceHeader.Rows
                    ' The sign of the total picks the document type: rows of 100 and -150 sum to
                    ' -50, which gives a credit note, while a total of exactly 0 still gives a
                    ' bill.
                    amountTotal += Decimal.Parse(r("Value"))
                Next

                Dim rMain As DataRow = tblInvoiceHeader.Rows(0)
                ' Every space is removed from the invoice name, so "INV 001" becomes "INV001".
                Dim invoiceNumber As String = rMain.Item("InvoiceName").ToString.Replace(" ", "")   'can be 10 chars max
                Dim supplierFullName As String = rMain.Item("Supplier").ToString
                Dim invoiceDate As Date = Date.Parse(rMain("InvoiceDate"))
                ' This variable has no declared type, so it can hold either an Invoice or a
                ' CreditNote, and member names such as InvoiceNumber or CreditNoteNumber are
                ' resolved at run time against whichever object it holds.
                Dim oInvoice
                If amountTotal >= 0 Then
                    ' positive amount then create invoice
                    oInvoice = New Xero.NetStandard.OAuth2.Model.Accounting.Invoice
                    isInvoice = True
                    oInvoice.InvoiceNumber = invoiceNumber
                    ' Without a DueDate column the bill falls due on its invoice date; credit
                    ' notes are never given a due date.
                    If tblInvoiceHeader.Columns.Contains("DueDate") Then
                        oInvoice.DueDate = Date.Parse(rMain.Item("DueDate"))
                    Else
                        oInvoice.DueDate = invoiceDate
                    End If
                Else
                    ' negative amount user credit note to offset credit to the selected invoice/s afterwards in xero
                    oInvoice = New Xero.NetStandard.OAuth2.Model.Accounting.CreditNote
                    isInvoice = False
                    oInvoice.CreditNoteNumber = invoiceNumber
                End If

                Dim oContact As Xero.NetStandard.OAuth2.Model.Accounting.Contact = Await xeroAPI.GetContactByName(supplierFullName, 3)
                If oContact Is Nothing Then
                    Throw New Exception("Supplier '" & supplierFullName & "' does not exist in Xero")
                End If
                oInvoice.Contact = oContact
                oInvoice.Date = invoiceDate
                If tblInvoiceHeader.Columns.Contains("SupplierReference") Then
                    oInvoice.Reference = rMain.Item("SupplierReference").ToString
                End If

                Dim lineItemList As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.LineItem)

                For Each rChild As DataRow In tblInvoiceHeader.Rows
                    Dim createdLineItem As New Xero.NetStandard.OAuth2.Model.Accounting.LineItem
                    createdLineItem.Quantity = Decimal.Parse(rChild("Quantity"))    'set to positive to enable correct multiplication
                    Dim itemCode As String = rChild("LineType")
                    ' The item is looked up in the local cache first; on a miss it is fetched from
                    ' Xero and added, and an unknown code aborts the whole document.
                    Dim oItem As Xero.NetStandard.OAuth2.Model.Accounting.Item = xItemCodes.Where(Function(c) c.Code = itemCode).FirstOrDefault()
                    If oItem Is Nothing Then
                        oItem = Await xeroAPI.GetItemsByCode(itemCode, 3)
                        If oItem Is Nothing Then
                            Throw New Exception("Item Code '" & itemCode & "' does not exist in Xero.")
                        End If
                        xItemCodes.Add(oItem)
                    End If
                    createdLineItem.ItemCode = itemCode

                    If tblInvoiceHeader.Columns.Contains("ItemDescription") Then
                        ' Joining with an empty string turns a DBNull cell into an empty string,
                        ' so a blank ItemDescription falls back to ItemName.
                        createdLineItem.Description = rChild("ItemDescription") & ""
                        If createdLineItem.Description.Trim.Length = 0 Then
                            createdLineItem.Description = rChild("ItemName") & ""
                        End If
                    Else
                        createdLineItem.Description = rChild("ItemName") & ""
                    End If

                    ' The expense account for each line is taken from the Xero item's purchase
                    ' details, not from the row.
                    createdLineItem.AccountCode = oItem.PurchaseDetails.AccountCode
                    createdLineItem.LineAmount = Decimal.Parse(rChild("Value"))
                    ' Credit note lines are negated so that the negative source values become
                    ' positive credits: a Value of -50 gives a LineAmount of 50. A positive row
                    ' inside a negative batch becomes negative.
                    If Not isInvoice Then createdLineItem.LineAmount = -createdLineItem.LineAmount
                    Dim DiscountValue As Decimal = 0
                    If tblInvoiceHeader.Columns.Contains("DiscountValue") Then
                        DiscountValue = Decimal.Parse(rChild("DiscountValue"))
                        ' DiscountValue is passed on as a percentage rate and also feeds the unit
                        ' price calculation below.
                        createdLineItem.DiscountRate = DiscountValue
                    End If
                    ' Unit price is rebuilt from the discounted line amount: LineAmount 90,
                    ' DiscountValue 10 (percent), Quantity 2 gives 90 / 0.9 / 2 = 50. A Quantity
                    ' of 0 or a DiscountValue of 100 leaves the unit price unset.
                    If createdLineItem.Quantity <> 0 AndAlso DiscountValue <> 100 Then
                        createdLineItem.UnitAmount = ((createdLineItem.LineAmount / ((100 - DiscountValue) / 100)) / createdLineItem.Quantity)
                    End If

                    If tblInvoiceHeader.Columns.Contains("Contract") Then

                        Dim contract As String = rChild("Contract") & ""

                        If contract.Trim.Length > 0 Then

                            ' A contract name not yet cached is looked up under the Contract
                            ' category, and if Xero has no such option it is created instead of
                            ' failing, so new contracts appear in Xero automatically.
                            Dim oTrackingOption As Xero.NetStandard.OAuth2.Model.Accounting.TrackingOption = xTrackingOptions.Where(Function(c) c.Name = contract).FirstOrDefault()
                            If oTrackingOption Is Nothing Then
                                oTrackingOption = xeroAPI.GetTrackingOptionByCategory(xContractTrackingCategory, contract, 3)
                                If oTrackingOption Is Nothing Then oTrackingOption = Await xeroAPI.ImportTrackingOption(xContractTrackingCategory, contract, 3)
                                xTrackingOptions.Add(oTrackingOption)
                            End If
                            Dim createdLineItemTracking As New Xero.NetStandard.OAuth2.Model.Accounting.LineItemTracking
                            ' Each line carries a single tracking entry that pairs the Contract
                            ' category name with the option name returned from Xero.
                            createdLineItemTracking.Name = xContractTrackingCategory.Name
                            createdLineItemTracking.Option = oTrackingOption.Name
                            Dim tracking As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.LineItemTracking)
                            tracking.Add(createdLineItemTracking)
                            createdLineItem.Tracking = tracking
                        End If
                    End If

                    ' A tax code is required on every row. A missing TaxCode column, or a blank
                    ' value in any row, throws, and because the document is only sent after the
                    ' loop ends, nothing reaches Xero in that case.
                    If tblInvoiceHeader.Columns.Contains("TaxCode") Then
                        Dim taxCodeLink As New MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink
                        Dim taxCodeName As String = rChild("TaxCode") & ""
                        taxCodeName = taxCodeName.Trim

                        If taxCodeName.Length > 0 Then
                            Dim oTaxCode As Xero.NetStandard.OAuth2.Model.Accounting.TaxRate = xTaxRates.Where(Function(c) c.Name = taxCodeName).FirstOrDefault()
                            If oTaxCode Is Nothing Then
                                ' Tax rates are matched by their display name, but the line stores
                                ' the rate's TaxType, which is what Xero uses to identify the tax
                                ' on a line.
                                oTaxCode = Await xeroAPI.GetTaxRateByName(taxCodeName, 3)
                                If oTaxCode Is Nothing Then
                                    Throw New Exception("Tax Code '" & taxCodeName & "' does not exist in Xero.")
                                End If
                                xTaxRates.Add(oTaxCode)
                            End If

                            createdLineItem.TaxType = oTaxCode.TaxType

                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If

                    Else
                        Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                    End If

                    lineItemList.Add(createdLineItem)

                Next
                ' The currency is always the supplier contact's default currency; the table has no
                ' currency column.
                oInvoice.CurrencyCode = oContact.DefaultCurrency
                oInvoice.LineItems = lineItemList
                ' Line amounts are sent as tax inclusive, so Xero takes the tax out of each
                ' LineAmount rather than adding it on top.
                oInvoice.LineAmountTypes = LineAmountTypes.Inclusive
                If isInvoice = True Then
                    oInvoice.Type = Invoice.TypeEnum.ACCPAY
                    ' Bills are created as accounts-payable type in submitted status, wrapped in a
                    ' one-element Invoices collection for the import call.
                    oInvoice.Status = Invoice.StatusEnum.SUBMITTED
                    Dim invoices As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.Invoice)
                    invoices.Add(oInvoice)
                    Dim invoiceObj As New Xero.NetStandard.OAuth2.Model.Accounting.Invoices
                    invoiceObj._Invoices = invoices
                    Await xeroAPI.ImportInvoices(invoiceObj, 3)
                Else
                    ' A credit note goes through the same steps with the accounts-payable credit
                    ' type and its own collection wrapper.
                    oInvoice.Type = Xero.NetStandard.OAuth2.Model.Accounting.CreditNote.TypeEnum.ACCPAYCREDIT
                    oInvoice.Status = Xero.NetStandard.OAuth2.Model.Accounting.CreditNote.StatusEnum.SUBMITTED
                    Dim creditNotes As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.CreditNote)
                    creditNotes.Add(oInvoice)
                    Dim invoiceObj As New Xero.NetStandard.OAuth2.Model.Accounting.CreditNotes
                    invoiceObj._CreditNotes = creditNotes
                    Await xeroAPI.ImportCreditNotes(invoiceObj, 3)   'send credit note to xero
                End If


                rMain = Nothing
            End If
        Catch apiEx As Xero.NetStandard.OAuth2.Client.ApiException
            ' A Xero API error is raised again as a plain Exception that carries only its message.
            Throw New Exception(apiEx.Message)
        Catch e As Exception
            Throw e
        End Try

        ' Success is reported by returning without an exception; the message is never filled in.
        Return sMessage
    End Function

#End Region

End Module
