Option Strict On
Imports Xero.Api.Core
Imports Xero.Api.Serialization
Imports Xero.Api.Example.Applications.Private
Imports Xero.Api.Infrastructure.OAuth
Imports Xero.Api.Payroll

Public Class clsXeroAPIPayroll : Inherits AustralianPayroll

    ''' <summary>
    ''' The serializer takes care of converting request/response entities
    ''' All reuqests/responses are in Xml format
    ''' </summary>
    Private Shared ReadOnly m_Mapper As New DefaultMapper

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="includeRateLimiter">Pass truee to rate limit request
    ''' automatically. If false (default), it's up to the user
    ''' to manage request rate limiting.
    ''' </param>
    Public Sub New(Optional includeRateLimiter As Boolean = False)
        ' All connection values are read from g_AppSettings when the instance is built, so later
        ' settings changes take effect only in a new instance. Each instance that asks for rate
        ' limiting gets its own RateLimiter, so limits are not shared between instances.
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
