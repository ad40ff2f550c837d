''' <summary>
''' Purchase order header with an owned line-item list; text fields other than SupplierName default
''' to empty strings, address and list are pre-created, and TaxInclusive defaults to True.
''' </summary>
Public Class QBPurchaseOrder
    Public Property Number As String = ""
    Public Property [Date] As Date
    Public Property DeliveryDate As Date
    Public Property Reference As String = ""
    Public Property SupplierName As String
    Public Property BillingAddress As New QBAddress
    Public Property LineItems As New List(Of QBPurchaseOrderLineItem)
    Public Property Memo As String = ""
    Public Property TaxInclusive As Boolean = True
End Class
