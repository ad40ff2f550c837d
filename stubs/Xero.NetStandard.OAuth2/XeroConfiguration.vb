' Stand-in for Xero.NetStandard.OAuth2.Config.XeroConfiguration (app settings of the Xero sign-in): a plain holder read by XeroClient.

Namespace Xero.NetStandard.OAuth2.Config

    ''' <summary>App registration settings used to build the login address.</summary>
    Public Class XeroConfiguration
        Public Property ClientId As String
        Public Property ClientSecret As String
        Public Property CallbackUri As Uri
        Public Property State As String
        Public Property Scope As String
    End Class

End Namespace
