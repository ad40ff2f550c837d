Imports System.Web
Imports MYOB.AccountRight.SDK

''' <summary>
''' Runs the my.MYOB sign-in in a browser window and returns the authorization code that the
''' OAuth service exchanges for tokens.
''' </summary>
Public Class clsMyobOAuthLogin

    Private Const m_csOAuthServer As String = "https://secure.myob.com/oauth2/account/authorize"
    Private Const m_csOAuthScope As String = "CompanyFile"

    ''' <summary>
    ''' Shows a modal browser at the authorize endpoint and returns the code from the query of the
    ''' page the browser is on when the dialog closes.
    ''' </summary>
    Public Shared Function GetAuthorizationCode(config As ApiConfiguration) As String
        Dim oForm As New Form
        Dim oWebBrowser As New WebBrowser

        Dim strAuthorizeUrl As String = m_csOAuthServer & "?" &
                "client_id=" & config.ClientId & "&" &
                "redirect_uri=" & HttpUtility.UrlEncode(config.RedirectUrl) & "&" &
                "scope=" & m_csOAuthScope & "&" &
                "response_type=code"

        oForm.Controls.Add(oWebBrowser)
        oWebBrowser.Dock = DockStyle.Fill
        ' The form closes once the browser reaches the redirect address with the code.
        AddHandler oWebBrowser.Navigated, Sub(sender As Object, e As WebBrowserNavigatedEventArgs)
                                              If e.Url.Query.Contains("code=") Then oForm.Close()
                                          End Sub
        oWebBrowser.Navigate(strAuthorizeUrl)

        oForm.Size = New Size(800, 600)
        oForm.ShowDialog()

        Return HttpUtility.ParseQueryString(oWebBrowser.Url.Query)("code")
    End Function

End Class
