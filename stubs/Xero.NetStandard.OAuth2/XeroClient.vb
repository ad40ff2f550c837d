' Stand-in for Xero.NetStandard.OAuth2.Client.XeroClient (Xero identity sign-in): approves at once, issues random tokens recorded in <XERO_STANDIN_DIR>/.tokens.json, lists the store's organisations as connections.

Imports System.Threading.Tasks
Imports Xero.NetStandard.OAuth2.Config
Imports Xero.NetStandard.OAuth2.Models
Imports Xero.NetStandard.OAuth2.Token
Imports StandIn.XeroOAuth2

Namespace Xero.NetStandard.OAuth2.Client

    ''' <summary>Sign-in client: login address, code exchange, refresh and the list of connections.</summary>
    Public Class XeroClient

        Private m_objConfig As XeroConfiguration

        Public Sub New(objConfig As XeroConfiguration)
            m_objConfig = objConfig
        End Sub

        ''' <summary>The stand-in approves at once: the login address is the callback address with a fresh code and the state.</summary>
        Public Function BuildLoginUri() As String
            If m_objConfig Is Nothing OrElse m_objConfig.CallbackUri Is Nothing Then
                Throw New InvalidOperationException("XeroConfiguration.CallbackUri is not set.")
            End If
            Dim strCallback As String = m_objConfig.CallbackUri.ToString()
            Dim strSep As String = If(strCallback.Contains("?"), "&", "?")
            Return strCallback & strSep & "code=" & Uri.EscapeDataString(clsTokenStore.NewRandom(32)) &
                "&state=" & Uri.EscapeDataString(If(m_objConfig.State, ""))
        End Function

        ''' <summary>Exchanges an authorisation code for fresh tokens (access token valid 30 minutes).</summary>
        Public Function RequestAccessTokenAsync(code As String) As Task(Of XeroOAuth2Token)
            Return clsTasks.Run(Function()
                                    If String.IsNullOrEmpty(code) Then
                                        Throw New ApiException(400, "invalid_grant: no authorisation code was given.")
                                    End If
                                    Return clsTokenStore.Issue()
                                End Function)
        End Function

        ''' <summary>Gives new tokens for the refresh token of the one given.</summary>
        Public Function RefreshAccessTokenAsync(xeroToken As XeroOAuth2Token) As Task(Of XeroOAuth2Token)
            Return clsTasks.Run(Function()
                                    If xeroToken Is Nothing OrElse String.IsNullOrEmpty(xeroToken.RefreshToken) Then
                                        Throw New ApiException(400, "invalid_grant: no refresh token was given.")
                                    End If
                                    Return clsTokenStore.Issue()
                                End Function)
        End Function

        ''' <summary>Lists every organisation folder of the store as a tenant.</summary>
        Public Function GetConnectionsAsync(xeroToken As XeroOAuth2Token) As Task(Of List(Of Tenant))
            Return clsTasks.Run(Function()
                                    clsTokenStore.CheckAccessToken(If(xeroToken Is Nothing, Nothing, xeroToken.AccessToken))
                                    Dim lstTenants As New List(Of Tenant)
                                    For Each objOrg In clsTenants.ListOrganisations()
                                        lstTenants.Add(New Tenant With {
                                            .TenantId = objOrg.OrganisationID.Value,
                                            .TenantName = objOrg.Name,
                                            .TenantType = "ORGANISATION"})
                                    Next
                                    Return lstTenants
                                End Function)
        End Function

    End Class

End Namespace
