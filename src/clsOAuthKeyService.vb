Imports System.IO
Imports Newtonsoft.Json
Imports Xero.NetStandard.OAuth2.Token

Namespace OAuth2

    ''' <summary>
    ''' Keeps the Xero OAuth 2.0 token in a JSON file beside the program, so that later runs reuse it
    ''' while it is valid. OAuthResponse is Nothing while no token is stored.
    ''' </summary>
    Public Class clsOAuthKeyService
        Implements clsXeroIOAuthKeyService

        Private m_strTokensFile As String

        Public Sub New(strTokensFile As String)
            m_strTokensFile = Path.Combine(clsMethods.GetAppPath, strTokensFile)
        End Sub

        Public Property OAuthResponse As XeroOAuth2Token Implements clsXeroIOAuthKeyService.OAuthResponse
            Get
                If Not File.Exists(m_strTokensFile) Then Return Nothing
                Return JsonConvert.DeserializeObject(Of XeroOAuth2Token)(File.ReadAllText(m_strTokensFile))
            End Get
            Set(value As XeroOAuth2Token)
                File.WriteAllText(m_strTokensFile, JsonConvert.SerializeObject(value))
            End Set
        End Property

        ''' <summary>
        ''' True when the stored token's expiry time has passed.
        ''' </summary>
        Public ReadOnly Property IsExpired As Boolean Implements clsXeroIOAuthKeyService.IsExpired
            Get
                Dim objToken As XeroOAuth2Token = OAuthResponse
                Return objToken Is Nothing OrElse objToken.ExpiresAtUtc <= DateTime.UtcNow
            End Get
        End Property

    End Class

End Namespace
