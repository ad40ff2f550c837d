Public Class QBInvoice
    Public Property Number As String = ""
    Public Property [Date] As Date
    ''' <summary>
    ''' Sent only when set; otherwise Reckon Accounts works out the due date.
    ''' </summary>
    Public Property DueDate As Date?
    ''' <summary>
    ''' CustomerName starts as Nothing, unlike Number.
    ''' </summary>
    Public Property CustomerName As String
    Public Property PONumber As String = ""
    Public Property Memo As String = ""
    Public Property BillingAddress As New QBAddress
    Public Property LineItems As New List(Of QBInvoiceLineItem)
    ''' <summary>
    ''' Tax-inclusive unless set False.
    ''' </summary>
    Public Property TaxInclusive As Boolean = True
End Class
