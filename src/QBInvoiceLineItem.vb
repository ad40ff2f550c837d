''' <summary>
''' Invoice line with the bill line's fields minus JobName; Amount is stored, not derived.
''' </summary>
Public Class QBInvoiceLineItem
    Public Property ItemCode As String
    Public Property Description As String
    Public Property Quantity As Decimal
    Public Property Rate As Decimal
    Public Property TaxCode As String
    Public Property Amount As Decimal
End Class
