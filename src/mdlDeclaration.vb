' Holds shared program-wide state for the MYOB company file, its API and service objects, and a
' connection string.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts
Imports System
Imports System.Web.HttpUtility
Module mdlDeclaration
    Public g_MyObCompanyFile As CompanyFile
    Public g_maMyob As clsMyobAPI
    Public g_oAuthKeyService As IOAuthKeyService
    Public g_companyFileService As CompanyFileService
    Public g_strConnectionStringBrivoRix As String

End Module
