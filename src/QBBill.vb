''' <summary>
''' Bill header data with an owned line-item list; address and list start pre-created, TaxInclusive
''' starts True, SupplierName starts Nothing.
''' </summary>
Public Class QBBill
    Public Property Number As String = ""
    Public Property [Date] As Date
    Public Property DueDate As Date
    Public Property SupplierName As String
    Public Property BillingAddress As New QBAddress
    Public Property LineItems As New List(Of QBBillLineItem)
    Public Property TaxInclusive As Boolean = True
End Class
