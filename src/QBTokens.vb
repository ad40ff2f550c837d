Imports Newtonsoft.Json

''' <summary>
''' Tokens the identity server's token endpoint returns, read from its JSON reply.
''' </summary>
Public Class QBTokens
    <JsonProperty("access_token")>
    Public Property AccessToken As String
    <JsonProperty("refresh_token")>
    Public Property RefreshToken As String
End Class
