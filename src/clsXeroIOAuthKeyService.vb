' Declares a contract for holding a Xero OAuth2 token, which callers can read and replace,
' alongside a read-only flag reporting whether it has expired.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts
Imports System.Data.SqlClient
Imports MYOB.AccountRight.SDK.Services.Banking.Requests
Imports Newtonsoft.Json
Imports System.Web.UI
Imports System.Windows.Forms
Imports System.vb
Imports System.Deployment.Internal.CodeSigning
Imports Valtatia.Xero.ARAPI
Imports System.Net.Http
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports System.Drawing.Design
Imports System.Drawing.Text
Imports Xero.NetStandard.OAuth2.Token
Imports Xero.NetStandard.OAuth2.Model.Accounting


Public Interface clsXeroIOAuthKeyService
    Property OAuthResponse() As XeroOAuth2Token
    ''' <summary>
    ''' Implementers compute this themselves; the interface adds no setter.
    ''' </summary>
    ReadOnly Property IsExpired() As Boolean

End Interface
