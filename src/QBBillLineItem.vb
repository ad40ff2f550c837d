''' <summary>
''' One bill line; Amount is stored on its own here, not computed from Quantity and Rate.
''' </summary>
Public Class QBBillLineItem
    Public Property ItemCode As String
    Public Property Description As String
    Public Property Quantity As Decimal
    Public Property Rate As Decimal
    Public Property TaxCode As String
    Public Property Amount As Decimal
    Public Property JobName As String
End Class
