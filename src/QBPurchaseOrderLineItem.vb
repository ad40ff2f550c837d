''' <summary>
''' One purchase order line with the same fields as a bill line; Amount is stored, not derived from
''' Quantity and Rate.
''' </summary>
Public Class QBPurchaseOrderLineItem
    Public Property ItemCode As String
    Public Property Description As String
    Public Property Quantity As Decimal
    Public Property Rate As Decimal
    Public Property TaxCode As String
    Public Property Amount As Decimal
    Public Property JobName As String
End Class
