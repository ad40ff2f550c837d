''' <summary>
''' Keeps the hosted Reckon Accounts tokens between runs in the settings
''' (ReckonAccHostedAccessToken, ReckonAccHostedRefreshToken); Nothing until a sign-in stored them.
''' </summary>
Public Class clsReckonAccountOAuthService

    Public Property OAuthResponse As QBTokens
        Get
            If g_AppSettings.ReckonAccHostedAccessToken = "" Then Return Nothing
            Return New QBTokens With {.AccessToken = g_AppSettings.ReckonAccHostedAccessToken,
                                      .RefreshToken = g_AppSettings.ReckonAccHostedRefreshToken}
        End Get
        Set(value As QBTokens)
            g_AppSettings.ReckonAccHostedAccessToken = If(value Is Nothing, "", value.AccessToken & "")
            g_AppSettings.ReckonAccHostedRefreshToken = If(value Is Nothing, "", value.RefreshToken & "")
            g_AppSettings.SaveSettings()
        End Set
    End Property

End Class
