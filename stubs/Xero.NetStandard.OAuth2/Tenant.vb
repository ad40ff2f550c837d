' Stand-in for Xero.NetStandard.OAuth2.Models.Tenant (a connection of the signed-in user): one per organisation folder of the store.

Namespace Xero.NetStandard.OAuth2.Models

    ''' <summary>An organisation the token may reach; TenantId is the OrganisationID.</summary>
    Public Class Tenant
        Public Property TenantId As Guid
        Public Property TenantName As String
        Public Property TenantType As String
    End Class

End Namespace
