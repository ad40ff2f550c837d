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

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing)
            m_objConfiguration = configuration
        End Sub

        Public Function GetTokens(code As String) As OAuthTokens
            If String.IsNullOrEmpty(code) Then Throw CompanyFileStore.CommunicationError(400, "Bad Request", Nothing)
            Return CompanyFileStore.NewTokens()
        End Function

        Public Function RenewTokens(oauthTokens As OAuthTokens) As OAuthTokens
            If oauthTokens Is Nothing OrElse String.IsNullOrEmpty(oauthTokens.RefreshToken) Then Throw CompanyFileStore.CommunicationError(400, "Bad Request", Nothing)
            Return CompanyFileStore.NewTokens()
        End Function
    End Class

    ''' <summary>Lists the company files: each sub-folder of the ApiBaseUrl folder is one.</summary>
    Public Class CompanyFileService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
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
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Inventory.Item)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Inventory.Item)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "Item")
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Contact

    Public Class CustomerService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Customer)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Customer)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "Customer")
        End Function
    End Class

    Public Class SupplierService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Supplier)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Supplier)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "Supplier")
        End Function
    End Class

    Public Class EmployeeService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Employee)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.Employee)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "Employee")
        End Function
    End Class

    Public Class EmployeePayrollDetailsService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.EmployeePayrollDetails)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.Contact.EmployeePayrollDetails)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "EmployeePayrollDetails")
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.GeneralLedger

    Public Class JobService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Job)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Job)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "Job")
        End Function
    End Class

    Public Class TaxCodeService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCode)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCode)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "TaxCode")
        End Function

        ''' <summary>
        ''' Asynchronous form: runs on a pool thread and reports through onComplete (status OK and
        ''' the records) or onError (the company file URI and the exception).
        ''' </summary>
        Public Sub GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials,
                            onComplete As Action(Of HttpStatusCode, PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCode)),
                            onError As Action(Of Uri, Exception), Optional eTag As String = Nothing)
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
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Account)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Account)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "Account")
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.PayrollCategory

    Public Class PayrollCategoryService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function GetRange(cf As CompanyFile, queryString As String, credentials As ICompanyFileCredentials) As PagedCollection(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.PayrollCategory.PayrollCategory)
            Return CompanyFileStore.GetRange(Of Global.MYOB.AccountRight.SDK.Contracts.Version2.PayrollCategory.PayrollCategory)(m_objConfiguration, m_objKeyService, cf, queryString, credentials, "PayrollCategory")
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Sale

    Public Class ItemInvoiceService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        ''' <summary>Stores the invoice with a new UID; returns the new record's location.</summary>
        Public Function Insert(cf As CompanyFile, entity As Global.MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice, credentials As ICompanyFileCredentials) As String
            Return CompanyFileStore.Insert(m_objConfiguration, m_objKeyService, cf, entity, credentials, "ItemInvoice")
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Purchase

    Public Class ItemPurchaseOrderService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function Insert(cf As CompanyFile, entity As Global.MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ItemPurchaseOrder, credentials As ICompanyFileCredentials) As String
            Return CompanyFileStore.Insert(m_objConfiguration, m_objKeyService, cf, entity, credentials, "ItemPurchaseOrder")
        End Function
    End Class

    Public Class ItemBillService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function Insert(cf As CompanyFile, entity As Global.MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ItemBill, credentials As ICompanyFileCredentials) As String
            Return CompanyFileStore.Insert(m_objConfiguration, m_objKeyService, cf, entity, credentials, "ItemBill")
        End Function
    End Class

    Public Class ServicePurchaseOrderService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        Public Function Insert(cf As CompanyFile, entity As Global.MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ServicePurchaseOrder, credentials As ICompanyFileCredentials) As String
            Return CompanyFileStore.Insert(m_objConfiguration, m_objKeyService, cf, entity, credentials, "ServicePurchaseOrder")
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Payroll

    Public Class TimesheetService
        Private m_objConfiguration As IApiConfiguration
        Private m_objKeyService As IOAuthKeyService

        Public Sub New(configuration As IApiConfiguration, Optional webRequestFactory As IWebRequestFactory = Nothing, Optional keyService As IOAuthKeyService = Nothing)
            m_objConfiguration = configuration
            m_objKeyService = keyService
        End Sub

        ''' <summary>Stores the employee's timesheet for its period, replacing one already held for that period.</summary>
        Public Function Update(cf As CompanyFile, entity As Global.MYOB.AccountRight.SDK.Contracts.Version2.Payroll.Timesheet, credentials As ICompanyFileCredentials) As String
            Return CompanyFileStore.UpdateTimesheet(m_objConfiguration, m_objKeyService, cf, entity, credentials)
        End Function
    End Class

End Namespace
