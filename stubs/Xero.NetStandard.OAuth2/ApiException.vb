' Stand-in for Xero.NetStandard.OAuth2.Client.ApiException (an error answer of the Xero API): thrown by the stand-in API with the HTTP status in ErrorCode.

Namespace Xero.NetStandard.OAuth2.Client

    ''' <summary>An API call that failed; ErrorCode is the HTTP status (401, 404, 400, 429...).</summary>
    Public Class ApiException
        Inherits Exception

        Public Property ErrorCode As Integer
        ''' <summary>Rate limit hit on a 429 ("minute" or "daily"); "" otherwise.</summary>
        Public Property LimitType As String = ""
        ''' <summary>Seconds to wait on a 429; Nothing otherwise.</summary>
        Public Property RetryAfter As Integer?

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(intErrorCode As Integer, strMessage As String)
            MyBase.New(strMessage)
            ErrorCode = intErrorCode
        End Sub

    End Class

End Namespace
