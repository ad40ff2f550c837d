Option Strict On
Imports Xero.Api.Core
Imports Xero.Api.Serialization
Imports Xero.Api.Example.Applications.Private
Imports Xero.Api.Infrastructure.OAuth

Public Class clsXeroApiCore : Inherits XeroCoreApi

    ''' <summary>
    ''' The serializer takes care of converting request/response entities
    ''' All reuqests/responses are in Xml format
    ''' </summary>
    Private Shared ReadOnly m_Mapper As New DefaultMapper

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="includeRateLimiter">Pass true to rate limit request
    ''' automatically. If false (default), it's up to the user
    ''' to manage request rate limiting.</param>
    Public Sub New(Optional includeRateLimiter As Boolean = False)
        ' The same shared DefaultMapper fills both mapper arguments. Settings are read once here,
        ' so a changed certificate path, password, key or base URL applies only to instances
        ' created afterward.
        MyBase.New(MyAppSettingsModule.g_AppSettings.XeroBaseURL,
                   New PrivateAuthenticator(MyAppSettingsModule.g_AppSettings.XeroSigningCertificate,
                                            MyAppSettingsModule.g_AppSettings.XeroSigningCertificatePass),
                   New Consumer(MyAppSettingsModule.g_AppSettings.XeroDeveloperKey, MyAppSettingsModule.g_AppSettings.XeroDeveloperSecret),
                   Nothing,
                   m_Mapper,
                   m_Mapper,
                   If(includeRateLimiter, New Xero.Api.Infrastructure.RateLimiter.RateLimiter(), Nothing))
    End Sub
End Class
