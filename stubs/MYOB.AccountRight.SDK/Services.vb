' Stand-in for MYOB.AccountRight.SDK services (sign-in, company files, record lookups and posting): each call works on the company file folder through StandIn.MyobSdk.CompanyFileStore.
Imports System.Net
Imports System.Threading
Imports MYOB.AccountRight.SDK.Communication
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports StandIn.MyobSdk

Namespace MYOB.AccountRight.SDK.Services

    ''' <summary>
    ''' Plain sign-in stand-in: any non-empty authorisation code gives fresh tokens that expire
    ''' after ExpiresIn seconds; renewing gives new ones.
    ''' </summary>
    Public Class OAuthService
        Private m_objConfiguration As IApiConfiguration

        ''' <summary>
        ''' Both arguments go unused for sign-in: the configuration's client id, secret and redirect
        ''' URL are never sent, and the web request factory is ignored, unlike the real service,
        ''' which exchanges the code with the sign-in service over the web.
        ''' </summary>
        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing)
            m_objConfiguration = configuration
        End Sub

        Public Function GetTokens(code As String) As OAuthTokens
            ' Any non-empty code yields tokens here, with no check against the sign-in service.
            If String.IsNullOrEmpty(code) Then Throw CompanyFileStore.CommunicationError(400, "Bad Request", Nothing)
            Return CompanyFileStore.NewTokens()
        End Function

        Public Function RenewTokens(oauthTokens As OAuthTokens) As OAuthTokens
            ' Renewal only checks that a refresh token is present; its value is never checked.
            If oauthTokens Is Nothing OrElse String.IsNullOrEmpty(oauthTokens.RefreshToken) Then Throw CompanyFileStore.CommunicationError(400, "Bad Request", Nothing)
            Return CompanyFileStore.NewTokens()
        End Function
    End Class

    ''' <summary>What every service holds: the configuration and the key service each call is checked against.</summary>
    Public MustInherit Class ServiceBase
        Protected ReadOnly m_objConfiguration As IApiConfiguration
        Protected ReadOnly m_objKeyService As IOAuthKeyService

        Protected Sub New(configuration As IApiConfiguration, keyService As IOAuthKeyService)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub
    End Class

    ''' <summary>Reads the records of type T, held in the company file's T.json (named after the contract class).</summary>
    Public MustInherit Class RangeService(Of T)
        Inherits ServiceBase

        Protected Sub New(configuration As IApiConfiguration, keyService As IOAuthKeyService)
            MyBase.New(configuration, keyService)
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of T)
            Return CompanyFileStore.GetRange(Of T)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, GetType(T).Name)
        End Function
    End Class

    ''' <summary>Posts documents of type T to the company file's T.json.</summary>
    Public MustInherit Class InsertService(Of T)
        Inherits ServiceBase

        Protected Sub New(configuration As IApiConfiguration, keyService As IOAuthKeyService)
            MyBase.New(configuration, keyService)
        End Sub

        ''' <summary>Stores the document with a new UID; returns the new record's location.</summary>
        Public Function Insert(cf As CompanyFile, entity As T, credentials As ICompanyFileCredentials) As String
            Return CompanyFileStore.Insert(m_objConfiguration, m_objKeyService, cf, entity, credentials, GetType(T).Name)
        End Function
    End Class

    ''' <summary>Lists the company files: each sub-folder of the ApiBaseUrl folder is one.</summary>
    Public Class CompanyFileService
        Inherits ServiceBase

        ''' <summary>
        ''' The webRequestFactory argument of this and every other service constructor is dropped,
        ''' so no web requests are made; each call goes to the company file folder instead.
        ''' </summary>
        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub

        Public Function GetRange() As CompanyFile()
            Return CompanyFileStore.ListCompanyFiles(m_objConfiguration, m_objKeyService)
        End Function

        ''' <summary>Opens one company file with its sign-in: 401 for a wrong sign-in, 404 for a missing folder.</summary>
        Public Function [Get](companyFile As CompanyFile, credentials As ICompanyFileCredentials) As CompanyFileWithResources
            CompanyFileStore.OpenFolder(m_objConfiguration, m_objKeyService, companyFile, credentials)
            Return New CompanyFileWithResources
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Inventory

    Public Class ItemService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Inventory.Item)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Contact

    Public Class CustomerService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Customer)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

    Public Class SupplierService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Supplier)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

    Public Class EmployeeService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Employee)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

    Public Class EmployeePayrollDetailsService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.EmployeePayrollDetails)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.GeneralLedger

    Public Class JobService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Job)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

    Public Class TaxCodeService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCode)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub

        ''' <summary>
        ''' Asynchronous form: runs on a pool thread and reports through onComplete (status OK and
        ''' the records) or onError (the company file URI and the exception).
        ''' </summary>
        Public Overloads Sub GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials,
                            onComplete As Action(Of HttpStatusCode, PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCode)),
                            onError As Action(Of Uri, Exception), Optional eTag As String = Nothing)
            ' The eTag argument is ignored, so no conditional request is made, and success always
            ' reports HttpStatusCode.OK to onComplete.
            ThreadPool.QueueUserWorkItem(
                Sub(objState As Object)
                    Dim objResult As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCode)
                    Try
                        objResult = GetRange(cf, queryString, credentials)
                    Catch ex As Exception
                        If onError IsNot Nothing Then onError(If(cf Is Nothing, Nothing, cf.Uri), ex)
                        Return
                    End Try
                    If onComplete IsNot Nothing Then onComplete(HttpStatusCode.OK, objResult)
                End Sub)
        End Sub
    End Class

    Public Class AccountService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Account)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.PayrollCategory

    Public Class PayrollCategoryService
        Inherits RangeService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.PayrollCategory.PayrollCategory)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Sale

    Public Class ItemInvoiceService
        Inherits InsertService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Purchase

    Public Class ItemPurchaseOrderService
        Inherits InsertService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ItemPurchaseOrder)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

    Public Class ItemBillService
        Inherits InsertService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ItemBill)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

    Public Class ServicePurchaseOrderService
        Inherits InsertService(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ServicePurchaseOrder)

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Payroll

    Public Class TimesheetService
        Inherits ServiceBase

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            MyBase.New(configuration, keyService)
        End Sub

        ''' <summary>Stores the employee's timesheet for its period, replacing one already held for that period.</summary>
        Public Function Update(cf As CompanyFile, entity As Global.MYOB.AccountRight.SDK.Contracts.Version2.Payroll.Timesheet, credentials As ICompanyFileCredentials) As String
            Return CompanyFileStore.UpdateTimesheet(m_objConfiguration, m_objKeyService, cf, entity, credentials)
        End Function
    End Class

End Namespace
