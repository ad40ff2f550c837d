' Stand-in for Xero.Api (older Xero OAuth 1.0 library): exceptions, credentials, mapper and rate-limiter types; PrivateAuthenticator loads the signing .pfx, Consumer's key names the organisation folder.
Imports System.Security.Cryptography.X509Certificates

Namespace Xero.Api.Infrastructure.Interfaces

    ''' <summary>Signs requests (parameter type of the API constructors).</summary>
    Public Interface IAuthenticator
    End Interface

    ''' <summary>The application's consumer key and secret.</summary>
    Public Interface IConsumer
        ReadOnly Property ConsumerKey As String
        ReadOnly Property ConsumerSecret As String
    End Interface

    ''' <summary>The user (always Nothing for a private application).</summary>
    Public Interface IUser
    End Interface

    Public Interface IJsonObjectMapper
    End Interface

    Public Interface IXmlObjectMapper
    End Interface

End Namespace

Namespace Xero.Api.Infrastructure.RateLimiter

    Public Interface IRateLimiter
    End Interface

    ''' <summary>Accepted by the API constructors; the stand-in makes no calls to limit.</summary>
    Public Class RateLimiter
        Implements IRateLimiter
    End Class

End Namespace

Namespace Xero.Api.Infrastructure.OAuth

    ''' <summary>Consumer key and secret. The key is the name of the organisation folder under XERO_STANDIN_DIR.</summary>
    Public Class Consumer
        Implements Global.Xero.Api.Infrastructure.Interfaces.IConsumer

        Private ReadOnly m_strKey As String
        Private ReadOnly m_strSecret As String

        Public Sub New(consumerKey As String, consumerSecret As String)
            m_strKey = consumerKey
            m_strSecret = consumerSecret
        End Sub

        Public ReadOnly Property ConsumerKey As String Implements Global.Xero.Api.Infrastructure.Interfaces.IConsumer.ConsumerKey
            Get
                Return m_strKey
            End Get
        End Property

        Public ReadOnly Property ConsumerSecret As String Implements Global.Xero.Api.Infrastructure.Interfaces.IConsumer.ConsumerSecret
            Get
                Return m_strSecret
            End Get
        End Property
    End Class

End Namespace

Namespace Xero.Api.Serialization

    ''' <summary>Passed as both mappers; the stand-in maps models to the store itself.</summary>
    Public Class DefaultMapper
        Implements Global.Xero.Api.Infrastructure.Interfaces.IJsonObjectMapper, Global.Xero.Api.Infrastructure.Interfaces.IXmlObjectMapper
    End Class

End Namespace

Namespace Xero.Api.Example.Applications.[Private]

    ''' <summary>Private-application authenticator: loads the signing certificate (.pfx) in its constructor, so a missing file or a wrong password fails here.</summary>
    Public Class PrivateAuthenticator
        Implements Global.Xero.Api.Infrastructure.Interfaces.IAuthenticator

        Private ReadOnly m_objCertificate As X509Certificate2

        Public Sub New(certificatePath As String, certificatePassword As String)
            m_objCertificate = New X509Certificate2(certificatePath, certificatePassword)
        End Sub
    End Class

End Namespace

Namespace Xero.Api.Infrastructure.Model

    ''' <summary>One problem reported by a ValidationException.</summary>
    Public Class ValidationError
        Public Property Message As String
    End Class

End Namespace

Namespace Xero.Api.Infrastructure.Exceptions

    ''' <summary>An API call failed; InnerException carries the API's message.</summary>
    Public Class XeroApiException
        Inherits Exception

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>The API refused a create: one ValidationError per problem.</summary>
    Public Class ValidationException
        Inherits XeroApiException

        Private ReadOnly m_colErrors As List(Of Global.Xero.Api.Infrastructure.Model.ValidationError)

        Public Sub New(validationErrors As IEnumerable(Of Global.Xero.Api.Infrastructure.Model.ValidationError))
            MyBase.New("A validation exception occurred", Nothing)
            m_colErrors = New List(Of Global.Xero.Api.Infrastructure.Model.ValidationError)(validationErrors)
        End Sub

        Public ReadOnly Property ValidationErrors As List(Of Global.Xero.Api.Infrastructure.Model.ValidationError)
            Get
                Return m_colErrors
            End Get
        End Property
    End Class

    ''' <summary>A rate limit was exceeded ("Minute" or "Daily"); the stand-in has no limits, so it never raises it.</summary>
    Public Class RateExceededException
        Inherits XeroApiException

        Private ReadOnly m_strProblem As String

        Public Sub New(rateLimitProblem As String)
            MyBase.New("Rate limit exceeded: " & rateLimitProblem, Nothing)
            m_strProblem = rateLimitProblem
        End Sub

        Public ReadOnly Property RateLimitProblem As String
            Get
                Return m_strProblem
            End Get
        End Property
    End Class

End Namespace
