' Builds one Xero purchase order from the first table of a DataSet and submits it. Header fields
' come from the first row, and each row becomes one line item. Items, Contract tracking options
' and tax rates are fetched through clsXeroAPI2 and kept in per-call lists, which are checked
' before Xero is asked again. Missing suppliers, items or tax codes raise exceptions, while
' missing Contract tracking options are created in Xero. The returned string is empty on success,
' and failures reach the caller as exceptions.
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Management
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Communication
Imports System.Threading.Tasks

Imports Xero.NetStandard.OAuth2
Imports Xero.NetStandard.OAuth2.Api
Imports Xero.NetStandard.OAuth2.Config
Imports Xero.NetStandard.OAuth2.Model.Accounting
Imports Xero.NetStandard.OAuth2.Token
Imports Xero.NetStandard.OAuth2.Client
Imports Xero

Imports xero.Api
Imports xero.Api.Serialization
Imports xero.Api.Core
Imports System.Web
Imports Existco.Logging


Partial Module mdlStartup

    ''' <summary>
    ''' strError is never assigned after its declaration, so the result is always an empty string. A
    ''' Nothing DataSet returns at once without connecting to Xero.
    ''' </summary>
    Private Async Function SaveXeroPurchaseOrder2(ByVal ds As DataSet) As Task(Of String)
        Dim strError As String = ""
        Dim myXeroPurchaseOrder As New PurchaseOrder
        Dim myXeroPurchaseOrders As PurchaseOrders

        Dim listXeroItems As List(Of Item)
        Dim listXeroTrackingOptions As List(Of TrackingOption)
        Dim listXeroTaxRates As List(Of TaxRate)

        Dim dt As DataTable
        Dim dr As DataRow
        Dim strInvoiceName As String
        Dim strSupplierName As String
        Dim objXeroContact As Contact

        If ds Is Nothing Then Return strError
        Try
            Dim objXeroAPI As New clsXeroAPI2

            ' The connection must be opened before any lookup, because every later call uses this
            ' same objXeroAPI instance.
            Await objXeroAPI.ConnectToXero(False)

            listXeroItems = New List(Of Item)
            listXeroTrackingOptions = New List(Of TrackingOption)
            listXeroTaxRates = New List(Of TaxRate)

            ' The Contract category is fetched before any row is read. A missing category
            ' therefore stops the order even if no row has a Contract value.
            Dim categoryContract = Await objXeroAPI.GetTrackingCategoryByName("Contract", 3)
            If categoryContract Is Nothing Then Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")

            ' Only the first table is read. With no rows, nothing is sent and an empty string is
            ' returned.
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                dr = dt.Rows(0)
                ' Spaces are removed from the number, so "PO 12 A" becomes "PO12A".
                strInvoiceName = dr("InvoiceName").ToString.Replace(" ", "")
                strSupplierName = dr("Supplier").ToString

                myXeroPurchaseOrder.PurchaseOrderNumber = strInvoiceName

                objXeroContact = Await objXeroAPI.GetContactByName(strSupplierName, 3)
                If objXeroContact Is Nothing Then Throw New Exception("Supplier '" & strSupplierName & "' does not exist in Xero")
                myXeroPurchaseOrder.Contact = objXeroContact

                ' DateTime.Parse uses the current culture. A value it cannot parse throws, and the
                ' order is abandoned.
                myXeroPurchaseOrder.Date = DateTime.Parse(CStr(dr("InvoiceDate")))

                ' Without a DueDate column, the delivery date falls back to the order date.
                If dt.Columns.Contains("DueDate") Then
                    myXeroPurchaseOrder.DeliveryDate = DateTime.Parse(CStr(dr("DueDate")))
                Else
                    myXeroPurchaseOrder.DeliveryDate = myXeroPurchaseOrder.Date
                End If


                If dt.Columns.Contains("SupplierReference") Then
                    myXeroPurchaseOrder.Reference = dr("SupplierReference").ToString()
                End If


                Dim deliveryAddress As String = ""
                ' Each address column that exists is added with a trailing CRLF, so the address
                ' ends with a line break. Absent columns are skipped, and if none exist the
                ' address is empty.
                For Each c In New String() {"SupplierBillingAddressLine1", "SupplierBillingAddressLine2", "SupplierBillingAddressLine3", "SupplierBillingAddressLine4"}
                    If dt.Columns.Contains(c) Then deliveryAddress &= dr(c) & vbCrLf
                Next

                myXeroPurchaseOrder.DeliveryAddress = deliveryAddress

                'Set up Line Items
                Dim listXeroLineItems As New List(Of LineItem)
                Dim drLineItem As DataRow
                For Each drLineItem In dt.Rows

                    Dim line As New LineItem()
                    ' Quantity and Value are parsed from the row as text. A non-numeric value
                    ' throws for the whole order.
                    line.Quantity = Decimal.Parse(drLineItem("Quantity"))

                    Dim lineTypeCode As String = drLineItem("LineType")

                    ' The list is matched on the returned item's Code, so a row repeating a code
                    ' already fetched makes no further call.
                    Dim xeroItem = listXeroItems.Where(Function(c) c.Code = lineTypeCode).FirstOrDefault()
                    If xeroItem Is Nothing Then
                        xeroItem = Await objXeroAPI.GetItemsByCode(lineTypeCode, 3)
                        If xeroItem Is Nothing Then
                            Throw New Exception("Item Code '" & lineTypeCode & "' does not exist in Xero.")

                        End If
                        listXeroItems.Add(xeroItem)
                    End If

                    ' The item code is taken from the row, while the account code comes from the
                    ' purchase details of the fetched Xero item.
                    line.ItemCode = lineTypeCode

                    ' An empty or whitespace ItemDescription falls back to ItemName. Appending ""
                    ' turns a DBNull into text before Trim is called.
                    If dt.Columns.Contains("ItemDescription") Then
                        line.Description = drLineItem("ItemDescription") & ""
                        If line.Description.Trim.Length = 0 Then line.Description = drLineItem("ItemName") & ""
                    Else
                        line.Description = drLineItem("ItemName") & ""
                    End If

                    line.AccountCode = xeroItem.PurchaseDetails.AccountCode

                    line.LineAmount = Decimal.Parse(drLineItem("Value"))

                    ' Assigning Nothing to a Decimal gives 0. Without a DiscountValue column,
                    ' UnitAmount is Value / Quantity, for example 90 / 3 = 30.
                    Dim _dparmDiscountRate As Decimal = Nothing
                    If dt.Columns.Contains("DiscountValue") Then
                        _dparmDiscountRate = Decimal.Parse(drLineItem("DiscountValue"))
                        line.DiscountRate = _dparmDiscountRate
                    End If

                    ' Value is treated as the line total after discount, so it is grossed back up
                    ' before dividing by quantity. For example, Value 90, discount 10 and quantity
                    ' 3 give 90 / 0.9 = 100, then 100 / 3 = 33.33 per unit. A discount of 100 or a
                    ' quantity of 0 leaves the unit amount unset.
                    If line.Quantity <> 0 AndAlso _dparmDiscountRate <> 100 Then
                        Dim lineGrossAmount As Decimal? = line.LineAmount / Decimal.Divide(Decimal.Subtract(100D, _dparmDiscountRate), 100D)
                        line.UnitAmount = lineGrossAmount / line.Quantity
                    End If

                    If dt.Columns.Contains("Contract") Then
                        Dim trackingContractName As String = drLineItem("Contract") & ""

                        ' A blank Contract value leaves the line with no tracking. Otherwise
                        ' exactly one tracking entry is attached, using the category name and
                        ' option name.
                        If trackingContractName.Trim.Length > 0 Then
                            Dim trackingOption = listXeroTrackingOptions.Where(Function(c) c.Name = trackingContractName).FirstOrDefault()
                            If trackingOption Is Nothing Then
                                ' When the category has no option with this name, one is created
                                ' in Xero and cached. An option created here stays in Xero even if
                                ' a later row fails and the order is never sent.
                                trackingOption = objXeroAPI.GetTrackingOptionByCategory(categoryContract, trackingContractName, 3)
                                If trackingOption Is Nothing Then
                                    trackingOption = Await objXeroAPI.ImportTrackingOption(categoryContract, trackingContractName, 3)
                                End If

                                listXeroTrackingOptions.Add(trackingOption)
                            End If

                            Dim trackingData As New LineItemTracking
                            trackingData.Name = categoryContract.Name
                            trackingData.Option = trackingOption.Name

                            Dim listTrackings As New List(Of LineItemTracking)
                            listTrackings.Add(trackingData)
                            line.Tracking = listTrackings


                        End If


                    End If

                    'Set Tax Rate ***********************************
                    If dt.Columns.Contains("TaxCode") Then
                        Dim dataTaxCodeLink = New TaxCodeLink
                        Dim selectedTaxCode As String = drLineItem("TaxCode") & ""
                        selectedTaxCode = selectedTaxCode.Trim

                        If selectedTaxCode.Length > 0 Then
                            Dim xeroTaxRate = listXeroTaxRates.Where(Function(xTaxRates) xTaxRates.Name = selectedTaxCode).FirstOrDefault()
                            If xeroTaxRate Is Nothing Then
                                xeroTaxRate = Await objXeroAPI.GetTaxRateByName(selectedTaxCode, 3)
                                If xeroTaxRate Is Nothing Then
                                    Throw New Exception("Tax Code '" & selectedTaxCode & "' does not exist in Xero.")
                                End If

                                listXeroTaxRates.Add(xeroTaxRate)
                            End If
                            ' The line stores the rate's TaxType, not its name. The name is used
                            ' only to find the rate.
                            line.TaxType = xeroTaxRate.TaxType
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If
                    Else
                        Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                    End If

                    listXeroLineItems.Add(line)
                Next

                ' The currency is the supplier contact's default currency, not a value from the
                ' DataSet.
                myXeroPurchaseOrder.CurrencyCode = objXeroContact.DefaultCurrency
                myXeroPurchaseOrder.LineItems = listXeroLineItems
                ' With Inclusive amounts, Xero treats each LineAmount as including tax.
                myXeroPurchaseOrder.LineAmountTypes = LineAmountTypes.Inclusive
                myXeroPurchaseOrder.Status = PurchaseOrder.StatusEnum.SUBMITTED

                Dim listNewXeroPurchaseOrder As New List(Of PurchaseOrder)
                listNewXeroPurchaseOrder.Add(myXeroPurchaseOrder)
                ' The import call takes a collection, so the single order is wrapped in a
                ' one-element PurchaseOrders.
                myXeroPurchaseOrders = New PurchaseOrders
                myXeroPurchaseOrders._PurchaseOrders = listNewXeroPurchaseOrder
                Await objXeroAPI.ImportPurchaseOrders(myXeroPurchaseOrders, 3)
                dr = Nothing

            End If

        Catch ex As ApiException
            ' The Xero ApiException is replaced by a plain Exception that carries only its
            ' message.
            Throw New System.Exception(ex.Message)

        Catch ex As Exception
            Throw ex

        End Try

        Return strError
    End Function

End Module
