' Sets up the shared MYOB connection objects from application settings and opens the configured
' company file. ConnectToMyob must run before OpenCompanyFile, since it fills the globals
' g_maMyob, g_oAuthKeyService and g_companyFileService that OpenCompanyFile and other code read.
' The cloud setting decides whether OAuth tokens are obtained or a local API address is used.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services

Public Class clsMyobHelper
    Public Shared Sub ConnectToMyob(blnReLoginToMYOB As Boolean)
        Try
            If g_AppSettings.MYOBUseCloud Then
                g_maMyob = New clsMyobAPI(g_AppSettings.MYOBDeveloperKey, g_AppSettings.MYOBDeveloperSecret, "http://desktop") 'This should be replaced by the developer's url eg. https://www.developer.com
                g_oAuthKeyService = New clsMyObOAuthKeyService()
                ' A full interactive login runs when no response is held or a re-login is forced;
                ' otherwise the held tokens are kept and renewed only once they have expired.
                If g_oAuthKeyService.OAuthResponse Is Nothing Or blnReLoginToMYOB Then
                    ' Requests tokens and sets OAuthKeyService.OAuthResponse
                    Dim oauthService As New OAuthService(g_maMyob.ApiConfiguration, Nothing)
                    g_oAuthKeyService.OAuthResponse = oauthService.GetTokens(clsMyobOAuthLogin.GetAuthorizationCode(g_maMyob.ApiConfiguration))
                Else
                    If g_oAuthKeyService.OAuthResponse.HasExpired Then
                        ' renew tokens and sets OAuthKeyService.OAuthResponse
                        Dim renewService As New OAuthService(g_maMyob.ApiConfiguration, Nothing)
                        g_oAuthKeyService.OAuthResponse = renewService.RenewTokens(g_oAuthKeyService.OAuthResponse)
                    End If
                End If
                ' The key service is attached only after its tokens are settled, so later cloud
                ' calls carry the current tokens.
                g_maMyob.OAuthKeyService = g_oAuthKeyService
                g_companyFileService = New CompanyFileService(g_maMyob.ApiConfiguration, Nothing, g_oAuthKeyService)
            Else
                ' The local path attaches no key service, so no login or token step happens.
                g_maMyob = New clsMyobAPI(g_AppSettings.MYOBLocalApiUrl)
                g_companyFileService = New CompanyFileService(g_maMyob.ApiConfiguration, Nothing, Nothing)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Shared Sub OpenCompanyFile()
        Try
            Dim CompanyFile As New CompanyFile
            ' The Uri constructor throws if the configured value is not an absolute URI, and that
            ' exception reaches the caller.
            CompanyFile.Uri = New Uri(g_AppSettings.MYOBCompanyFile)
            g_maMyob.ConnectCompanyFile(CompanyFile, g_AppSettings.MYOBUserID, g_AppSettings.MYOBPassword)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
