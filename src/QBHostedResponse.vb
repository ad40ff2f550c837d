''' <summary>
''' JSON reply of the hosted service: Message is its status text, Data the qbXML response or Nothing.
''' </summary>
Public Class QBHostedResponse
    Public Property Message As String
    Public Property Data As String
End Class
