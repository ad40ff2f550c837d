''' <summary>
''' One timed entry whose Duration is a plain Integer; the nested BillableStatus enum sets each new
''' entry to NotBillable.
''' </summary>
Public Class QBTimesheetLineItem
    Public Property [Date] As Date
    Public Property Duration As Integer
    Public Property PayrollItemName As String
    Public Property Billable As BillableStatus = BillableStatus.NotBillable

    Public Enum BillableStatus
        Billable
        NotBillable
        HasBeenBilled
    End Enum
End Class
