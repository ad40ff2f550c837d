' Runs an OAuth 2.0 authorization-code sign-in against the identity server in m_csOAuthServer,
' then trades the result for tokens. GetAuthorizationCode shows a modal form with an embedded
' browser on the authorize page and reads the code from the query of the URL the browser ends on.
' GetAccessToken exchanges that code for a QBTokens object, and GetAccessTokenRefresh gets a new
' one from a refresh token. Both token calls POST a form-encoded body to the token endpoint, with
' the client ID and secret as HTTP Basic credentials. All three read client ID, secret and
' redirect URL from the configuration given to the constructor, and they send the same
' RedirectURL.
Imports MYOB.AccountRight.SDK.Extensions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Xero.Api.Core
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web

Public Class clsReckonAccountOAuthLogin

    ''' <summary>
    ''' Base of the identity endpoints; "/authorize" and "/token" are appended to it.
    ''' </summary>
    Private Const m_csOAuthServer As String = "https://identity.reckon.com/connect"
    ''' <summary>
    ''' Scopes are joined with '+', which decodes to a space in a query string, so the value is
    ''' appended without encoding; offline_access is the scope that asks for a refresh token.
    ''' </summary>
    Private Const m_csOAuthScope As String = "read+write+offline_access"

    ''' <summary>
    ''' Set once by the constructor and read by every request for ClientID, ClientSecret and
    ''' RedirectURL.
    ''' </summary>
    Private m_apiConfig As QBAPIConfiguration


    Public Sub New(config As QBAPIConfiguration)
        m_apiConfig = config
    End Sub


    ''' <summary>
    ''' Blocks until the dialog closes, either by the user or by the title handler once a code
    ''' appears, and returns the code or "" when the final URL's query does not begin with "?code=".
    ''' </summary>
    Public Function GetAuthorizationCode() As String

        Dim strAuthorizeUrl As String
        Dim oForm As Form = Nothing
        Dim oWebBrowser As WebBrowser = Nothing

        ' Only redirect_uri is URL-encoded; the client ID is inserted as is.
        strAuthorizeUrl = m_csOAuthServer & "/authorize" & "?" & _
                "client_id=" & m_apiConfig.ClientID & "&" & _
                "scope=" & m_csOAuthScope & "&" & _
                "response_type=code" & "&" & _
                "redirect_uri=" & HttpUtility.UrlEncode(m_apiConfig.RedirectURL)

        oForm = New Form
        oWebBrowser = New WebBrowser
        oForm.Controls.Add(oWebBrowser)
        oWebBrowser.Dock = DockStyle.Fill
        ' The handler closes the form when a code shows up, and that ends the ShowDialog call
        ' below.
        AddHandler oWebBrowser.DocumentTitleChanged, AddressOf webB_DocumentTitleChanged

        ' Navigation starts before the form is shown, so the page loads while the dialog is open.
        oWebBrowser.Navigate(strAuthorizeUrl)

        oForm.Size = New Size(800, 600)
        oForm.ShowDialog()
        ' A query of "?code=abc123" yields "abc123"; any other query, or no URL, yields "".
        If oWebBrowser.Url IsNot Nothing AndAlso oWebBrowser.Url.Query.StartsWith("?code=") Then
            GetAuthorizationCode = ExtractSubstring(oWebBrowser.Url.Query, "?code=")
        Else
            GetAuthorizationCode = ""
        End If
        ' The browser's URL has to be read before this, because disposing the form also disposes
        ' the browser it contains.
        oForm.Dispose()

    End Function


    ''' <summary>
    ''' Failures come back as exceptions: a WebException that carries a server response becomes an
    ''' Exception whose message is the raw response body, and one without a response is rethrown
    ''' unchanged.
    ''' </summary>
    Public Function GetAccessToken(strAuthCode As String) As QBTokens

        Dim strAccessTokenRequest As String
        Dim strResponse As String = ""
        Dim oQBTokens As QBTokens

        strAccessTokenRequest = m_csOAuthServer & "/token"

        Try
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(strAccessTokenRequest), HttpWebRequest)
            ' Basic credentials are "clientid:secret", encoded as UTF-8 bytes and then Base64.
            Dim authInfo As String = m_apiConfig.ClientID & ":" & m_apiConfig.ClientSecret
            Dim bAuthInfo As Byte() = Encoding.[UTF8].GetBytes(authInfo)
            request.Headers.Add("Authorization", "Basic " & Convert.ToBase64String(bAuthInfo))
            request.ContentType = "application/x-www-form-urlencoded"
            request.Method = "POST"

            ' redirect_uri is built the same way as in the authorize request, so both requests
            ' send the same encoded value.
            Dim postData As String = "grant_type=authorization_code" & "&" & _
                    "code=" & strAuthCode & "&" & _
                    "redirect_uri=" & HttpUtility.UrlEncode(m_apiConfig.RedirectURL)

            Dim bPostData As Byte() = Encoding.UTF8.GetBytes(postData)

            ' The body has to be written before GetResponse, which sends the request.
            Using oStream As Stream = request.GetRequestStream()
                oStream.Write(bPostData, 0, bPostData.Length)
                oStream.Dispose()
                oStream.Close()
            End Using

            ' GetResponse throws a WebException on an error status, and the Catch below reads the
            ' body of that response.
            Using oStream As Stream = request.GetResponse().GetResponseStream()
                Using oStreamReader As New StreamReader(oStream)
                    strResponse = oStreamReader.ReadToEnd()
                    oStreamReader.Dispose()
                    oStreamReader.Close()
                End Using
                oStream.Dispose()
                oStream.Close()
            End Using

            oQBTokens = JsonConvert.DeserializeObject(Of QBTokens)(strResponse)

        Catch ex As WebException
            ' With no response to read (for example, a connection failure), the original exception
            ' is rethrown.
            If ex.Response Is Nothing Then Throw
            Using oStream As Stream = ex.Response.GetResponseStream
                Using oStreamReader As New StreamReader(oStream)
                    strResponse = oStreamReader.ReadToEnd
                    oStreamReader.Dispose()
                    oStreamReader.Close()
                End Using
                oStream.Dispose()
                oStream.Close()
                Throw New Exception(strResponse)
            End Using

        Catch ex As Exception
            Throw ex
        End Try

        Return oQBTokens

    End Function


    ''' <summary>
    ''' Works like GetAccessToken, but the form body carries the refresh_token grant and the stored
    ''' refresh token in place of an authorization code.
    ''' </summary>
    Public Function GetAccessTokenRefresh(strRefreshToken As String) As QBTokens

        Dim strAccessTokenRequest As String
        Dim strResponse As String = ""
        Dim oQBTokens As QBTokens

        strAccessTokenRequest = m_csOAuthServer & "/token"

        Try
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(strAccessTokenRequest), HttpWebRequest)
            Dim authInfo As String = m_apiConfig.ClientID & ":" & m_apiConfig.ClientSecret
            Dim bAuthInfo As Byte() = Encoding.[UTF8].GetBytes(authInfo)
            request.Headers.Add("Authorization", "Basic " & Convert.ToBase64String(bAuthInfo))
            request.ContentType = "application/x-www-form-urlencoded"
            request.Method = "POST"

            Dim postData As String = "grant_type=refresh_token" & "&" & _
                    "refresh_token=" & strRefreshToken & "&" & _
                    "redirect_uri=" & HttpUtility.UrlEncode(m_apiConfig.RedirectURL)

            Dim bPostData As Byte() = Encoding.UTF8.GetBytes(postData)

            Using oStream As Stream = request.GetRequestStream()
                oStream.Write(bPostData, 0, bPostData.Length)
                oStream.Dispose()
                oStream.Close()
            End Using

            Using oStream As Stream = request.GetResponse().GetResponseStream()
                Using oStreamReader As New StreamReader(oStream)
                    strResponse = oStreamReader.ReadToEnd()
                    oStreamReader.Dispose()
                    oStreamReader.Close()
                End Using
                oStream.Dispose()
                oStream.Close()
            End Using

            oQBTokens = JsonConvert.DeserializeObject(Of QBTokens)(strResponse)

        Catch ex As WebException
            If ex.Response Is Nothing Then Throw
            Using oStream As Stream = ex.Response.GetResponseStream
                Using oStreamReader As New StreamReader(oStream)
                    strResponse = oStreamReader.ReadToEnd
                    oStreamReader.Dispose()
                    oStreamReader.Close()
                End Using
                oStream.Dispose()
                oStream.Close()
                Throw New Exception(strResponse)
            End Using

        Catch ex As Exception
            Throw ex
        End Try

        Return oQBTokens

    End Function


    ''' <summary>
    ''' Fires on every title change. It checks the page text and the URL query for "code=".
    ''' </summary>
    Private Sub webB_DocumentTitleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Closing the form only ends ShowDialog; GetAuthorizationCode then checks the URL itself,
        ' so a match in the page text alone still yields "" unless the query starts with "?code=".
        Dim webbrowser As WebBrowser = TryCast(sender, WebBrowser)
        ' The parent is the form that GetAuthorizationCode added the browser to.
        Dim myForm As Form = TryCast(webbrowser.Parent, Form)
        If webbrowser.DocumentText.Contains("code=") OrElse _
                (webbrowser.Url IsNot Nothing AndAlso webbrowser.Url.Query.StartsWith("?code=")) Then
            myForm.Close()
        End If
    End Sub


    ''' <summary>
    ''' Replace removes every occurrence of strStartsWith, not only a leading one; for example,
    ''' "?code=abc" with "?code=" gives "abc".
    ''' </summary>
    Private Function ExtractSubstring(strInput As String, strStartsWith As String) As String

        Dim strSubString As String

        strSubString = strInput.Replace(strStartsWith, "")

        Return strSubString

    End Function


End Class
