Imports System.IO
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports Newtonsoft.Json

''' <summary>
''' Keeps the MYOB cloud tokens in a JSON file beside the program, so that later runs reuse them.
''' OAuthResponse is Nothing while no tokens are stored.
''' </summary>
Public Class clsMyObOAuthKeyService
    Implements IOAuthKeyService

    Private Const mc_strTokensFile As String = "MyobOAuthTokens.json"

    Public Property OAuthResponse As OAuthTokens Implements IOAuthKeyService.OAuthResponse
        Get
            Dim strFile As String = Path.Combine(clsMethods.GetAppPath, mc_strTokensFile)
            If Not File.Exists(strFile) Then Return Nothing
            Return JsonConvert.DeserializeObject(Of OAuthTokens)(File.ReadAllText(strFile))
        End Get
        Set(value As OAuthTokens)
            File.WriteAllText(Path.Combine(clsMethods.GetAppPath, mc_strTokensFile), JsonConvert.SerializeObject(value))
        End Set
    End Property

End Class
