''' <summary>
''' Groups timesheet lines under one employee and customer; the line list starts empty.
''' </summary>
Public Class QBTimesheet
    Public Property EmployeeName As String
    Public Property CustomerName As String
    Public Property LineItems As New List(Of QBTimesheetLineItem)
End Class
