''' <summary>
''' Settings of the hosted Reckon Accounts API and its sign-in, as the hosted connection uses them.
''' </summary>
Public Class QBAPIConfiguration
    Public Property APIURL As String = ""
    Public Property RedirectURL As String = ""
    Public Property ClientID As String = ""
    Public Property ClientSecret As String = ""
    Public Property SubscriptionKey As String = ""
    Public Property Username As String = ""
    Public Property Password As String = ""
End Class
