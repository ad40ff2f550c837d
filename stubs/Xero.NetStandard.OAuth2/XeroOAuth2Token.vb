' Stand-in for Xero.NetStandard.OAuth2.Token.XeroOAuth2Token (the tokens of a Xero sign-in): plain Newtonsoft-serialisable holder issued by XeroClient.

Namespace Xero.NetStandard.OAuth2.Token

    ''' <summary>Tokens issued by XeroClient; the access token expires at ExpiresAtUtc.</summary>
    Public Class XeroOAuth2Token
        Public Property AccessToken As String
        Public Property RefreshToken As String
        Public Property IdToken As String
        Public Property ExpiresAtUtc As DateTime
    End Class

End Namespace
