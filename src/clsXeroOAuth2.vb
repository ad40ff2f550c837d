' Drives the Xero OAuth2 sign-in from a desktop form and exchanges its result for tokens. The
' constructor stamps a random state and the scopes onto the caller's configuration and builds the
' XeroClient. GetTokens then shows a modal embedded browser at the login address. A LoadHandler
' watches for the redirect back to the callback URI, pulls the authorization code out of it and
' closes the form. The code is then traded for a token, which RefreshTokens and GetConnections
' take as input later.
Imports System.Text
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Config
Imports Xero.NetStandard.OAuth2.Model.Accounting

Public Class clsXeroOAuth2

    Dim m_eEncoding As New System.Text.UTF8Encoding(False)
    Private Const STATE_CODE_SIZE As Integer = 16
    Private Const STATE_CODE_CHARS As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ123456789-~`"
    Private m_acConfig As XeroConfiguration
    Private m_XeroClient As XeroClient
    ''' <summary>
    ''' The passed configuration object is changed in place and kept, so the caller sees the new
    ''' State and Scope, and ShowLoginForm later reads the callback URI and state from it.
    ''' </summary>
    Public Sub New(objXeroConfigure As XeroConfiguration, Optional blnEnablePayroll As Boolean = False)

        ' pre-generate a state parameter for CSRF mitigation
        ' see https://auth0.com/docs/protocols/oauth2/oauth-state 
        Dim strStateCode As String = GenerateStateCode()

        objXeroConfigure.State = strStateCode
        If blnEnablePayroll Then
            objXeroConfigure.Scope = "accounting.transactions accounting.contacts accounting.settings offline_access payroll.employees payroll.payruns payroll.timesheets payroll.settings"
        Else
            objXeroConfigure.Scope = "accounting.transactions accounting.contacts accounting.settings offline_access"
        End If
        m_acConfig = objXeroConfigure

        ' The client is built after State is set, so the login URI it builds carries the same
        ' state that the handler checks on return.
        m_XeroClient = New XeroClient(objXeroConfigure)

    End Sub

    Public Function GetAuthorizationCode(Optional ByVal wwParent As System.Windows.Forms.IWin32Window = Nothing) As String
        Dim strAuthCode As String = ""
        ' The call blocks in a modal dialog and returns Nothing if the window is closed before a
        ' code arrives.
        Dim strLoginUrl As String = m_XeroClient.BuildLoginUri()
        strAuthCode = ShowLoginForm(strLoginUrl, wwParent)
        Return strAuthCode
    End Function

    Private Function GenerateStateCode() As String
        ' Produces a string of STATE_CODE_SIZE characters from cryptographically random bytes.
        Dim abData(STATE_CODE_SIZE - 1) As Byte
        Dim strState As New StringBuilder
        Dim ii As Integer

        Using objRandGen As New System.Security.Cryptography.RNGCryptoServiceProvider()
            objRandGen.GetBytes(abData)
        End Using

        For ii = 0 To abData.Length - 1
            ' Masking with &H3F keeps the low six bits, an index from 0 to 63, which matches the
            ' 64-character alphabet; for example byte &HC5 (197) masks to 5 and appends "f".
            strState.Append(STATE_CODE_CHARS(abData(ii) And &H3F))
        Next

        Return strState.ToString
    End Function

    Private Function ShowLoginForm(strUrl As String, Optional ByVal wwParent As System.Windows.Forms.IWin32Window = Nothing) As String
        Dim strNewAuth As String = Nothing
        ' strNewAuth is captured by the handler's callback, so whatever the callback stores is
        ' what this method returns after the dialog closes.
        Using myf As New System.Windows.Forms.Form

            Dim browser As New CefSharp.WinForms.ChromiumWebBrowser(strUrl,
                                                                    Nothing)
            myf.Controls.Add(browser)
            browser.Dock = System.Windows.Forms.DockStyle.Fill
            ' The browser raises load events off the UI thread, so the callback marshals Close
            ' onto the form's thread with BeginInvoke when it is needed.
            browser.LoadHandler = New LoadHandler(
                Sub(strNewAuthCode)
                    strNewAuth = strNewAuthCode
                    If myf.InvokeRequired Then
                        myf.BeginInvoke(Sub() myf.Close())
                    Else
                        myf.Close()
                    End If
                End Sub,
                m_acConfig.CallbackUri.ToString()) With {.ExpectedState = m_acConfig.State}
            myf.Size = New System.Drawing.Size(800, 600)
            myf.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ' ShowDialog blocks until the callback closes the form or the user closes it.
            myf.ShowDialog(wwParent)
        End Using
        Return strNewAuth

    End Function

    Private Class LoadHandler
        Implements CefSharp.ILoadHandler

        Private m_aCompleteAction As Action(Of String)
        Private m_strRedirectUrl As String
        ''' <summary>
        ''' Set by ShowLoginForm from the configuration's state; OnLoadError compares the returned
        ''' state against it ordinally.
        ''' </summary>
        Friend ExpectedState As String

        Sub New(
            aCompleteAction As Action(Of String),
            strRedirectUrl As String)

            m_aCompleteAction = aCompleteAction
            m_strRedirectUrl = strRedirectUrl

        End Sub

        Public Sub OnLoadingStateChange(
            chromiumWebBrowser As CefSharp.IWebBrowser,
            loadingStateChangedArgs As CefSharp.LoadingStateChangedEventArgs) _
            Implements CefSharp.ILoadHandler.OnLoadingStateChange
        End Sub

        Public Sub OnFrameLoadStart(
            chromiumWebBrowser As CefSharp.IWebBrowser,
            frameLoadStartArgs As CefSharp.FrameLoadStartEventArgs) _
            Implements CefSharp.ILoadHandler.OnFrameLoadStart
        End Sub

        Public Sub OnFrameLoadEnd(
            chromiumWebBrowser As CefSharp.IWebBrowser,
            frameLoadEndArgs As CefSharp.FrameLoadEndEventArgs) _
            Implements CefSharp.ILoadHandler.OnFrameLoadEnd

            Dim aUri As Uri
            Dim strAuthCode As String


            ' Only loads under the callback URI are examined; the login pages themselves pass
            ' through untouched.
            If frameLoadEndArgs.Url.StartsWith(m_strRedirectUrl) Then
                If m_aCompleteAction IsNot Nothing Then
                    strAuthCode = Nothing
                    aUri = New Uri(frameLoadEndArgs.Url)
                    If aUri.Segments.Length > 3 Then
                        strAuthCode = Uri.UnescapeDataString(aUri.Segments(3))
                        If strAuthCode.EndsWith("/") Then
                            'remove trailing slash
                            strAuthCode = strAuthCode.Substring(0, strAuthCode.Length - 1)
                        End If

                        m_aCompleteAction.Invoke(strAuthCode)
                        ' Clearing the action after the first report makes sure the callback fires
                        ' only once, even if both this event and OnLoadError see the redirect.
                        m_aCompleteAction = Nothing

                    End If
                End If
            End If

        End Sub
        Public Sub OnLoadError(
            chromiumWebBrowser As CefSharp.IWebBrowser,
            loadErrorArgs As CefSharp.LoadErrorEventArgs) _
            Implements CefSharp.ILoadHandler.OnLoadError

            ' A redirect to the callback address can end as a failed load, so the code is also
            ' read from the failed URL's query string here.
            If loadErrorArgs.FailedUrl.StartsWith(m_strRedirectUrl) Then
                If m_aCompleteAction IsNot Nothing Then
                    Dim strAuthCode As String = Nothing
                    Dim strState As String = Nothing
                    Dim aUri As New Uri(loadErrorArgs.FailedUrl)
                    Dim astrParams() As String
                    Dim astrPair() As String

                    ' Without a query nothing is reported. With one, the action always fires and
                    ' passes Nothing if there is no code key or the state differs from the one
                    ' generated. Key matching ignores case, and the last code wins.
                    If aUri.Query.Length > 0 Then
                        ' Substring(1) drops the leading "?", and splitting each pair at the first
                        ' "=" only keeps any "=" inside a value; pairs with no "=" are skipped.
                        astrParams = aUri.Query.Substring(1).Split("&"c)
                        For Each strParam In astrParams
                            astrPair = strParam.Split(New Char() {"="c}, 2)
                            If astrPair.Length = 2 Then
                                Select Case astrPair(0).ToLower
                                    Case "code"
                                        strAuthCode = Uri.UnescapeDataString(astrPair(1))
                                    Case "state"
                                        strState = Uri.UnescapeDataString(astrPair(1))
                                    Case Else
                                End Select
                            End If
                        Next

                        If Not String.Equals(strState, ExpectedState, StringComparison.Ordinal) Then
                            strAuthCode = Nothing
                        End If

                        m_aCompleteAction.Invoke(strAuthCode)
                        m_aCompleteAction = Nothing
                    End If
                End If

            End If


        End Sub

    End Class

    Private Class HttpClientFactory
        Implements System.Net.Http.IHttpClientFactory

        Public Function CreateClient(name As String) As System.Net.Http.HttpClient Implements System.Net.Http.IHttpClientFactory.CreateClient
            Return New System.Net.Http.HttpClient()

        End Function
    End Class


    Public Async Function GetTokens(Optional ByVal wwParent As System.Windows.Forms.IWin32Window = Nothing) As System.Threading.Tasks.Task(Of Xero.NetStandard.OAuth2.Token.XeroOAuth2Token)

        Dim strAuthorizationCode As String
        Dim objToken As Xero.NetStandard.OAuth2.Token.XeroOAuth2Token

        Try
            ' The authorization code is obtained synchronously through the modal dialog before the
            ' first await, so this call must start on the UI thread that owns wwParent.
            strAuthorizationCode = Me.GetAuthorizationCode(wwParent)
            objToken = Await m_XeroClient.RequestAccessTokenAsync(strAuthorizationCode)
        Catch ex As Exception
            Throw ex
        End Try

        Return objToken

    End Function

    Public Async Function RefreshTokens(objOAuthTokens As Xero.NetStandard.OAuth2.Token.XeroOAuth2Token) As System.Threading.Tasks.Task(Of Xero.NetStandard.OAuth2.Token.XeroOAuth2Token)
        Dim objToken As Xero.NetStandard.OAuth2.Token.XeroOAuth2Token

        Try
            ' The token passed in is handed to the client unchanged, and the renewed token it
            ' returns is passed back to the caller.
            objToken = Await m_XeroClient.RefreshAccessTokenAsync(objOAuthTokens)
        Catch ex As Exception
            Throw ex
        End Try

        Return objToken

    End Function

    Public Async Function GetConnections(objOAuthTokens As Xero.NetStandard.OAuth2.Token.XeroOAuth2Token) As Task(Of List(Of Xero.NetStandard.OAuth2.Models.Tenant))
        Dim objTenantList As List(Of Xero.NetStandard.OAuth2.Models.Tenant)
        Try
            ' The token authorizes the lookup of the tenants it can reach, and the list is
            ' returned as the client gives it.
            objTenantList = Await m_XeroClient.GetConnectionsAsync(objOAuthTokens)
        Catch ex As Exception
            Throw ex
        End Try
        Return objTenantList
    End Function

End Class
