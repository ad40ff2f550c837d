' Stand-in for MYOB.AccountRight.SDK (configuration, credentials, key service and API errors): plain holders; the errors carry what the real API reports.
Imports System.Net

Namespace MYOB.AccountRight.SDK

    ''' <summary>Where the API lives and which application signs in.</summary>
    Public Interface IApiConfiguration
        ReadOnly Property ApiBaseUrl As String
        ReadOnly Property ClientId As String
        ReadOnly Property ClientSecret As String
        ReadOnly Property RedirectUrl As String
    End Interface

    ''' <summary>
    ''' Cloud configuration (client id, secret, redirect) or local API configuration (base URL).
    ''' A base URL that is a file: URI names the folder holding the company file folders.
    ''' </summary>
    Public Class ApiConfiguration
        Implements IApiConfiguration

        ''' <summary>Cloud base URL; the stand-in reads MYOB_STANDIN_CLOUD_URL (a file: URI of a folder) when set.</summary>
        Private Const mc_strCloudUrl As String = "https://api.myob.com/accountright/"

        Private m_strApiBaseUrl As String
        Private m_strClientId As String
        Private m_strClientSecret As String
        Private m_strRedirectUrl As String

        Public Sub New(clientId As String, clientSecret As String, redirectUrl As String)
            m_strClientId = clientId
            m_strClientSecret = clientSecret
            m_strRedirectUrl = redirectUrl
            Dim strCloud As String = Environment.GetEnvironmentVariable("MYOB_STANDIN_CLOUD_URL")
            m_strApiBaseUrl = If(String.IsNullOrEmpty(strCloud), mc_strCloudUrl, strCloud)
        End Sub

        Public Sub New(apiBaseUrl As String)
            m_strApiBaseUrl = apiBaseUrl
        End Sub

        Public ReadOnly Property ApiBaseUrl As String Implements IApiConfiguration.ApiBaseUrl
            Get
                Return m_strApiBaseUrl
            End Get
        End Property

        Public ReadOnly Property ClientId As String Implements IApiConfiguration.ClientId
            Get
                Return m_strClientId
            End Get
        End Property

        Public ReadOnly Property ClientSecret As String Implements IApiConfiguration.ClientSecret
            Get
                Return m_strClientSecret
            End Get
        End Property

        Public ReadOnly Property RedirectUrl As String Implements IApiConfiguration.RedirectUrl
            Get
                Return m_strRedirectUrl
            End Get
        End Property
    End Class

    ''' <summary>Company file user name and password.</summary>
    Public Interface ICompanyFileCredentials
        ReadOnly Property Username As String
        ReadOnly Property Password As String
    End Interface

    Public Class CompanyFileCredentials
        Implements ICompanyFileCredentials

        Private m_strUsername As String
        Private m_strPassword As String

        Public Sub New(username As String, password As String)
            m_strUsername = username
            m_strPassword = password
        End Sub

        Public ReadOnly Property Username As String Implements ICompanyFileCredentials.Username
            Get
                Return m_strUsername
            End Get
        End Property

        Public ReadOnly Property Password As String Implements ICompanyFileCredentials.Password
            Get
                Return m_strPassword
            End Get
        End Property
    End Class

    ''' <summary>Holds the OAuth tokens the services sign their calls with (cloud only).</summary>
    Public Interface IOAuthKeyService
        Property OAuthResponse As Contracts.OAuthTokens
    End Interface

    ''' <summary>The API could not be reached or refused the call; InnerException is the WebException.</summary>
    Public Class ApiCommunicationException
        Inherits Exception

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>The API rejected the data sent (HTTP 400) with a list of errors.</summary>
    Public Class ApiValidationException
        Inherits ApiCommunicationException

        ''' <summary>One error reported by the API.</summary>
        Public Class ValidationError
            Public Property Name As String
            Public Property Message As String
        End Class

        Private m_lstErrors As IList(Of ValidationError)

        Public Sub New(errors As IList(Of ValidationError), innerException As Exception)
            MyBase.New("Encountered a validation error", innerException)
            m_lstErrors = errors
        End Sub

        Public ReadOnly Property Errors As IList(Of ValidationError)
            Get
                Return m_lstErrors
            End Get
        End Property
    End Class

    ''' <summary>An operation could not be carried out.</summary>
    Public Class ApiOperationException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Communication
    ''' <summary>Makes the web requests of the services; the program always passes Nothing.</summary>
    Public Interface IWebRequestFactory
    End Interface
End Namespace

' The program imports these namespaces without using anything from them; a Friend marker makes
' them exist without adding public names.
Namespace MYOB.AccountRight.SDK.Extensions
    Friend Class NamespaceMarker
    End Class
End Namespace

Namespace MYOB.AccountRight.SDK.Validation
    Friend Class NamespaceMarker
    End Class
End Namespace

Namespace MYOB.AccountRight.SDK.Services.Banking.Requests
    Friend Class NamespaceMarker
    End Class
End Namespace

Namespace MYOB.AccountRight.Interop
    Friend Class NamespaceMarker
    End Class
End Namespace
