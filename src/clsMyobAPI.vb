Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services

''' <summary>
''' Wraps the MYOB AccountRight API services for one configuration (cloud or local API) and the
''' company file opened with ConnectCompanyFile.
''' </summary>
Public Class clsMyobAPI
    ''' <summary>
    ''' The configuration is set once by whichever constructor runs and is never replaced. Every
    ''' service built in this class is created from this same instance.
    ''' </summary>
    Private m_apiConfiguration As ApiConfiguration
    ''' <summary>
    ''' Stays Nothing until ConnectCompanyFile succeeds. It is assigned only together with
    ''' m_cfCredentials, so the two always describe the same company file and sign-in.
    ''' </summary>
    Private m_cfCompanyFile As CompanyFile
    Private m_cfCredentials As CompanyFileCredentials

    ''' <summary>
    ''' Cloud configuration from the developer key, secret and redirect URL.
    ''' </summary>
    Public Sub New(strDeveloperKey As String, strDeveloperSecret As String, strRedirectUrl As String)
        ' Cloud mode: the services built later also receive OAuthKeyService, which the caller must
        ' set before using them.
        m_apiConfiguration = New ApiConfiguration(strDeveloperKey, strDeveloperSecret, strRedirectUrl)
    End Sub

    ''' <summary>
    ''' Local configuration for the AccountRight API at the given base URL.
    ''' </summary>
    Public Sub New(strLocalApiUrl As String)
        ' Local mode needs only the base URL; OAuthKeyService can stay Nothing.
        m_apiConfiguration = New ApiConfiguration(strLocalApiUrl)
    End Sub

    ''' <summary>
    ''' Returns the held instance itself, so callers can read the client ID and redirect URL the
    ''' sign-in needs.
    ''' </summary>
    Public ReadOnly Property ApiConfiguration As ApiConfiguration
        Get
            Return m_apiConfiguration
        End Get
    End Property

    ''' <summary>
    ''' Key service handed to every service in cloud mode; Nothing for the local API.
    ''' </summary>
    Public Property OAuthKeyService As IOAuthKeyService

    Public ReadOnly Property CompanyFile As CompanyFile
        Get
            Return m_cfCompanyFile
        End Get
    End Property

    Public ReadOnly Property CompanyFileCredentials As CompanyFileCredentials
        Get
            Return m_cfCredentials
        End Get
    End Property

    ''' <summary>
    ''' Opens the company file with its sign-in through the API, so that a wrong sign-in, a missing
    ''' company file or an unreachable API throws here, then keeps both for the calls that follow.
    ''' </summary>
    Public Function ConnectCompanyFile(cfCompanyFile As CompanyFile, strUserID As String, strPassword As String) As Boolean
        ' The credentials are built from the user ID and password exactly as given, with no
        ' trimming or checks.
        Dim cfCredentials As New CompanyFileCredentials(strUserID, strPassword)
        ' The fetched company file is discarded; the call exists only for the round trip. Any
        ' exception propagates before the fields below change, so a failed attempt keeps the
        ' earlier company file and credentials.
        Call New CompanyFileService(m_apiConfiguration, Nothing, OAuthKeyService).Get(cfCompanyFile, cfCredentials)
        m_cfCompanyFile = cfCompanyFile
        m_cfCredentials = cfCredentials
        ' Never returns False; a failure reaches the caller only as an exception from the call
        ' above.
        Return True
    End Function

    Public Function GetInventoryItems(strFilter As String) As PagedCollection(Of Version2.Inventory.Item)
        ' Each call builds a fresh service from the current configuration and the OAuthKeyService
        ' value at that moment, so changing that property affects later calls. strFilter goes to
        ' GetRange unchanged, and one PagedCollection is returned. Called before
        ' ConnectCompanyFile, this passes Nothing for the company file and credentials.
        Return New Services.Inventory.ItemService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function GetContactSuppliers(strFilter As String) As PagedCollection(Of Version2.Contact.Supplier)
        Return New Services.Contact.SupplierService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function GetContactCustomers(strFilter As String) As PagedCollection(Of Version2.Contact.Customer)
        ' Same pattern as GetInventoryItems; only the service type and item type change.
        Return New Services.Contact.CustomerService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function GetContactEmployees(strFilter As String) As PagedCollection(Of Version2.Contact.Employee)
        Return New Services.Contact.EmployeeService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function GetContactEmployeePayrollDetails(strFilter As String) As PagedCollection(Of Version2.Contact.EmployeePayrollDetails)
        ' Payroll details come from their own service, separate from GetContactEmployees.
        Return New Services.Contact.EmployeePayrollDetailsService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function GetGeneralLedgerJobs(strFilter As String) As PagedCollection(Of Version2.GeneralLedger.Job)
        Return New Services.GeneralLedger.JobService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function GetGeneralLedgerTaxCodes(strFilter As String) As PagedCollection(Of Version2.GeneralLedger.TaxCode)
        Return New Services.GeneralLedger.TaxCodeService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function GetGeneralLedgerAccounts(strFilter As String) As PagedCollection(Of Version2.GeneralLedger.Account)
        ' Same pattern: a fresh service per call, with the stored company file and credentials.
        Return New Services.GeneralLedger.AccountService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function GetPayrollCategories(strFilter As String) As PagedCollection(Of Version2.PayrollCategory.PayrollCategory)
        ' This is the last of the GetRange readers. The writers below use the same stored file and
        ' credentials.
        Return New Services.PayrollCategory.PayrollCategoryService(m_apiConfiguration, Nothing, OAuthKeyService).GetRange(m_cfCompanyFile, strFilter, m_cfCredentials)
    End Function

    Public Function InsertSaleItemInvoice(objInvoice As Version2.Sale.ItemInvoice) As String
        ' The invoice is passed to Insert as given, and the string the service returns is handed
        ' back unchanged.
        Return New Services.Sale.ItemInvoiceService(m_apiConfiguration, Nothing, OAuthKeyService).Insert(m_cfCompanyFile, objInvoice, m_cfCredentials)
    End Function

    Public Function InsertPurchaseItemOrder(objOrder As Version2.Purchase.ItemPurchaseOrder) As String
        Return New Services.Purchase.ItemPurchaseOrderService(m_apiConfiguration, Nothing, OAuthKeyService).Insert(m_cfCompanyFile, objOrder, m_cfCredentials)
    End Function

    Public Function InsertPurchaseItemInvoive(objBill As Version2.Purchase.ItemBill) As String
        ' Despite its name, this inserts an ItemBill through ItemBillService.
        Return New Services.Purchase.ItemBillService(m_apiConfiguration, Nothing, OAuthKeyService).Insert(m_cfCompanyFile, objBill, m_cfCredentials)
    End Function

    Public Function InsertPurchaseServiceOrder(objOrder As Version2.Purchase.ServicePurchaseOrder) As String
        ' Service purchase orders use their own service type, distinct from item orders above.
        Return New Services.Purchase.ServicePurchaseOrderService(m_apiConfiguration, Nothing, OAuthKeyService).Insert(m_cfCompanyFile, objOrder, m_cfCredentials)
    End Function

    Public Function InsertTimesheet(objTimesheet As Version2.Payroll.Timesheet) As String
        ' The timesheet is sent through the service's Update rather than Insert, and Update's
        ' string result is returned as is.
        Return New Services.Payroll.TimesheetService(m_apiConfiguration, Nothing, OAuthKeyService).Update(m_cfCompanyFile, objTimesheet, m_cfCredentials)
    End Function

End Class
