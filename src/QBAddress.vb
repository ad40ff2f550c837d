''' <summary>
''' Holds address text fields, each defaulting to an empty string rather than Nothing.
''' </summary>
Public Class QBAddress
    Public Property Addr1 As String = ""
    Public Property City As String = ""
    Public Property State As String = ""
    Public Property PostalCode As String = ""
    Public Property Country As String = ""
End Class
