' Wraps the Xero accounting and Australian payroll APIs for the rest of the program. A constructor
' fixes the tenant ID, the payroll flag and the OAuth configuration. ConnectToXero or GetTenants
' then obtains, refreshes or keeps the OAuth tokens held in the key service. Every data method
' afterwards reads the access token from that key service and sends it with the stored tenant ID,
' so a connect call (or setting OAuthKeyService) must come first. Each data method runs the same
' bounded retry loop, which passes ApiException failures to CheckAppRateLimit so it can wait out
' per-minute limits and rethrows everything else. Lookups by name or code return the first match
' or Nothing, and the Import and Update methods return True once the call completes.
Imports System.Threading
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports BrivoRix.Valtatia.Logging
Imports Xero.NetStandard.OAuth2
Imports Xero.NetStandard.OAuth2.Api
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Config
Imports Xero.NetStandard.OAuth2.Model
Imports Xero.NetStandard.OAuth2.Model.Accounting


''' <summary>
''' The instance state is the configuration, the tenant ID, the payroll flag, the two API clients
''' and the key service. The key service is replaced on each ConnectToXero or GetTenants call and is
''' read by every request that follows.
''' </summary>
Public Class clsXeroAPI2

    '***************************************************************************************************************************************
    'Xero API 2.0
    '***************************************************************************************************************************************


    Private Const m_strTokensFile As String = "XeroOAuth20Tokens.json"
    ''' <summary>
    ''' Stays Nothing until ConnectToXero, GetTenants or the OAuthKeyService setter assigns it.
    ''' Every API method dereferences it for the access token, so calling one of those first is
    ''' required; otherwise the NullReferenceException is not an ApiException and goes straight to
    ''' the caller.
    ''' </summary>
    Public m_oAuthKeyService As clsXeroIOAuthKeyService

    ''' <summary>
    ''' Passed to each clsXeroOAuth2 created while connecting, so any change to it takes effect at
    ''' the next connect call.
    ''' </summary>
    Private m_acConfig As XeroConfiguration
    ''' <summary>
    ''' Created once per instance and reused for every accounting call; the token and the tenant are
    ''' passed with each call rather than stored on the client.
    ''' </summary>
    Private m_accountingApi As New AccountingApi
    ''' <summary>
    ''' Created once per instance and reused for every payroll call, which gets its token and tenant
    ''' per call in the same way as the accounting client.
    ''' </summary>
    Private m_payrollApi As New PayrollAuApi
    ''' <summary>
    ''' Every call targets this tenant, except GetOrganisations, which uses the IDs of the tenants
    ''' it is given.
    ''' </summary>
    Private m_strTenantID As String

    ''' <summary>
    ''' Only handed to clsXeroOAuth2 when connecting; the payroll methods in this class do not check
    ''' it before calling the payroll API.
    ''' </summary>
    Private m_blnEnablePayroll As Boolean


    ''' <summary>
    ''' Lets a caller supply or read the key service directly, which skips the token steps in
    ''' ConnectToXero for requests made afterward.
    ''' </summary>
    Public Property OAuthKeyService As clsXeroIOAuthKeyService
        Get
            Return m_oAuthKeyService
        End Get
        Set(value As clsXeroIOAuthKeyService)
            m_oAuthKeyService = value
        End Set
    End Property

    '***************************************************************************************************************************************
    'General Functions
    '***************************************************************************************************************************************
    Private Function CheckAppRateLimit(ByVal ex As ApiException) As Boolean
        ' Only the per-minute branch sets this, so any normal return is True; every other path
        ' throws.
        Dim blnRetryAfter = False
        ' Only 429 (too many requests) counts as retryable; an API error with any other code is
        ' rethrown to the calling method, which then stops retrying.
        If ex.ErrorCode = 429 Then
            ' LimitType is compared in lower case, so "Daily" and "DAILY" both take the first
            ' branch.
            Select Case ex.LimitType.ToLower
                ' The daily limit is rethrown at once without any sleep, so the caller's retry
                ' loop ends on this attempt.
                Case "daily"
                    'The Xero Cloud API restricts the number of calls you can make to 5,000 calls per organisation per day. If you exceed this rate, you receive a HTTP status code 429  "Too many requests" and an error message "This app is exceeding its X rate limit".
                    'Numeric value of requests until the current rate limit window resets
                    Throw ex
                ' Any other limit type, the per-minute one for example, is waited out here.
                Case Else
                    'There is a limit of 60 API calls per minute, per organisation.
                    '"retry-after" If the organisation was exceeded the Minute limit, this value is equivalent to the number of seconds until there are enough credits available to run the failed request. At least one second will be added to this value. You can use that value for your sleeps in seconds.
                    Dim intRetryAfter As Integer = ex.RetryAfter.Value
                    blnRetryAfter = True
                    ' Sleeps one second past the reported wait: a RetryAfter of 5 gives (5 + 1) *
                    ' 1000 = 6000 ms. Thread.Sleep blocks the calling thread for that time, even
                    ' inside the Async methods below. The sleep also happens on a final attempt
                    ' that the caller then rethrows.
                    Thread.Sleep((intRetryAfter + 1) * 1000)
            End Select
        Else
            ' API errors other than 429 propagate unchanged.
            Throw ex
        End If
        Return blnRetryAfter
    End Function


    '***************************************************************************************************************************************
    'Connection and Refresh Connection Functions
    '***************************************************************************************************************************************

    ''' <summary>
    ''' Constructor, Initialize the API
    ''' Get the access tokens to communicate with the API
    ''' </summary>
    Public Sub New()

        ' Both values are read once from global application settings; later changes to those
        ' settings do not reach this instance.
        m_strTenantID = MyAppSettingsModule.g_AppSettings.XeroOAuth20TenantID
        m_blnEnablePayroll = MyAppSettingsModule.g_AppSettings.XeroOAuth20EnablePayrollAU

        'initiate config
        m_acConfig = New XeroConfiguration
        ' The client ID, secret and redirect URL make up the OAuth configuration later given to
        ' clsXeroOAuth2. New Uri throws if the redirect URL setting is not an absolute URI, so
        ' construction fails with it.
        m_acConfig.ClientId = MyAppSettingsModule.g_AppSettings.XeroOAuth20ClientID
        m_acConfig.ClientSecret = MyAppSettingsModule.g_AppSettings.XeroOAuth20ClientSecret
        m_acConfig.CallbackUri = New Uri(MyAppSettingsModule.g_AppSettings.XeroOAuth20RedirectURL)

    End Sub

    ''' <summary>
    ''' Uses the caller's configuration as given instead of building one from settings; the tenant
    ''' ID and payroll flag still come from settings.
    ''' </summary>
    Public Sub New(ByVal objAPIConfig As XeroConfiguration)
        m_strTenantID = MyAppSettingsModule.g_AppSettings.XeroOAuth20TenantID
        m_blnEnablePayroll = MyAppSettingsModule.g_AppSettings.XeroOAuth20EnablePayrollAU
        m_acConfig = objAPIConfig
    End Sub


    ''' <summary>
    ''' Searches the options already held on objTrackingCategory, making no API call. Names are
    ''' compared in upper case, so a search for "north" finds an option named "North", and List.Find
    ''' gives Nothing when none match. A category from GetTrackingCategoryByName fits here, and
    ''' ImportTrackingOption can add an option this search does not find.
    ''' </summary>
    Public Function GetTrackingOptionByCategory(ByVal objTrackingCategory As Accounting.TrackingCategory, ByVal strOptionName As String, Optional ByVal intRetry As Integer = 3) As Accounting.TrackingOption
        Dim intAttempt As Integer = 1

        ' Allows intRetry + 1 attempts in all: with the default of 3, attempts 1 to 4 can run. A
        ' negative intRetry skips the loop body, and the function ends by returning Nothing.
        Do While intAttempt <= (intRetry + 1)
            Try
                ' A Nothing Options list or an option with no Name raises NullReferenceException,
                ' which is not an ApiException and goes straight to the caller.
                Return objTrackingCategory.Options.Find(Function(c) c.Name.ToUpper = strOptionName.ToUpper)
            Catch ex As Exception
                ' Compares exact types, so only ApiException itself reaches the rate-limit check;
                ' an exception of a derived type is rethrown like any other error.
                If ex.GetType = GetType(ApiException) Then
                    ' CheckAppRateLimit either sleeps and returns True or throws, so reaching the
                    ' inner test means a per-minute wait has already passed.
                    If CheckAppRateLimit(ex) Then
                        ' With intRetry 3, failures on attempts 1 to 3 go round again; a failure
                        ' on attempt 4 still sleeps in CheckAppRateLimit, then is rethrown here.
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            ' Jumps to the label just before Loop, so the While test runs again
                            ' with the raised attempt count.
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
' Retry target; while intRetry is zero or more, the loop only ends through Return or Throw.
TryAgain:
        Loop

    End Function

    ''' <summary>
    ''' Does the same in-memory, upper-case name search as GetTrackingOptionByCategory, over the
    ''' earnings rates inside a PayItems result such as the one GetPayItemsAll returns. Returns
    ''' Nothing when no rate matches.
    ''' </summary>
    Public Function GetEarningsRatesByName(ByVal objPayItems As PayrollAu.PayItems, ByVal strName As String, Optional ByVal intRetry As Integer = 3) As PayrollAu.EarningsRate
        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' A PayItems with no inner _PayItems or EarningsRates list raises
                ' NullReferenceException, which is rethrown without a retry.
                Return objPayItems._PayItems.EarningsRates.Find(Function(c) c.Name.ToUpper = strName.ToUpper)
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function


    '***************************************************************************************************************************************
    'GET Connection
    '***************************************************************************************************************************************

    ''' <summary>
    ''' Connect to Xero Account
    ''' </summary>
    ''' <returns></returns>
    Public Async Function ConnectToXero(blnReLogin As Boolean) As Task(Of Boolean)
        ' Returns True whenever no exception occurs. Any failure comes back as a plain Exception
        ' whose message starts with Error1 for an ApiException and Error2 otherwise. The original
        ' exception is not attached, so callers see only its message.
        Try
            ' A fresh OAuth helper is built for each connect, from the shared configuration and
            ' the payroll flag.
            Dim xeroOAuth2 As clsXeroOAuth2 = New clsXeroOAuth2(m_acConfig, m_blnEnablePayroll)

            ' Replaces any earlier key service with a new one built from the tokens file name;
            ' every API method afterward takes its access token from this object.
            m_oAuthKeyService = New OAuth2.clsOAuthKeyService(m_strTokensFile)
            ' There are three cases. With no stored response, or when a relogin is forced, the
            ' full GetTokens flow runs. An expired response is refreshed from itself. Otherwise
            ' the stored tokens are kept as they are.
            If m_oAuthKeyService.OAuthResponse Is Nothing Or blnReLogin = True Then
                m_oAuthKeyService.OAuthResponse = Await xeroOAuth2.GetTokens(Nothing)
            ElseIf m_oAuthKeyService.IsExpired Then
                ' The refresh is given the current response, and its result replaces that response
                ' on the key service.
                m_oAuthKeyService.OAuthResponse = Await xeroOAuth2.RefreshTokens(m_oAuthKeyService.OAuthResponse)
            End If

            Return True

        Catch ex As ApiException
            Throw New Exception("ConnectToXero Error1: " & ex.Message)
        Catch ex As Exception
            Throw New Exception("ConnectToXero Error2: " & ex.Message)
        End Try

    End Function

    '***************************************************************************************************************************************
    ''' <summary>
    ''' GET Organisations
    ''' </summary>
    ''' <returns></returns>
    Public Async Function GetTenants(blnReLogin As Boolean) As Task(Of List(Of Models.Tenant))
        ' Repeats the token steps of ConnectToXero, so it can stand in for it. Once the tokens are
        ' ready it lists the tenants the token can reach, and errors are wrapped with GetTenants
        ' prefixes in the same way.
        Try
            Dim xeroOAuth2 As New clsXeroOAuth2(m_acConfig, m_blnEnablePayroll)

            Dim connections As List(Of Models.Tenant)

            ' As in ConnectToXero, this discards any key service set earlier and starts from a new
            ' one on the same tokens file name.
            m_oAuthKeyService = New OAuth2.clsOAuthKeyService(m_strTokensFile)
            If m_oAuthKeyService.OAuthResponse Is Nothing Or blnReLogin = True Then
                m_oAuthKeyService.OAuthResponse = Await xeroOAuth2.GetTokens(Nothing)
            ElseIf m_oAuthKeyService.IsExpired Then
                m_oAuthKeyService.OAuthResponse = Await xeroOAuth2.RefreshTokens(m_oAuthKeyService.OAuthResponse)
            End If

            ' The returned tenants can be passed to GetOrganisations, which fetches each tenant's
            ' organisation.
            connections = Await xeroOAuth2.GetConnections(m_oAuthKeyService.OAuthResponse)

            Return connections

        Catch ex As ApiException
            Throw New Exception("GetTenants Error1: " & ex.Message)
        Catch ex As Exception
            Throw New Exception("GetTenants Error2: " & ex.Message)
        End Try

    End Function

    '***************************************************************************************************************************************
    'POST Invoices
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For exporting Invoices
    ''' </summary>
    ''' <param name="objInvoices"></param>
    ''' <returns></returns>
    Public Async Function ImportInvoices(ByVal objInvoices As Accounting.Invoices, Optional ByVal intRetry As Integer = 3) As Task(Of Boolean)

        ' Returns True once the create call completes; any failure ends in an exception, so False
        ' only comes back when a negative intRetry skips the loop.
        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Posts the whole Invoices collection in one call. The response is discarded, so
                ' the created invoices and their IDs are not returned to the caller. A retry after
                ' a rate-limit wait posts the same collection again.
                Await m_accountingApi.CreateInvoicesAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, objInvoices)
                Return True
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function


    '***************************************************************************************************************************************
    'GET Invoice
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET Invoice
    ''' </summary>
    ''' <param name="strInvoiceNumber"></param>
    ''' <returns></returns>
    Public Async Function GetInvoiceByInvoiceNumber(ByVal strInvoiceNumber As String, Optional ByVal intRetry As Integer = 3) As Task(Of Accounting.Invoice)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Both sides of the filter are upper-cased: "inv-7" becomes
                ' InvoiceNumber.ToUpper()=="INV-7", which matches INV-7 stored in any case. The
                ' number is placed between the quotes as given.
                Dim strWhere As String = String.Format("InvoiceNumber.ToUpper()==""{0}""", strInvoiceNumber.ToUpper)
                Dim objAccInvoice As Accounting.Invoice = Nothing
                ' The Nothing fills the positional argument that comes before the where filter.
                Dim objAccInvoices As Accounting.Invoices = Await m_accountingApi.GetInvoicesAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, Nothing, strWhere)
                ' Only the first match is returned; further invoices with the same number are
                ' ignored, and Nothing is returned when none match.
                If objAccInvoices._Invoices.Count > 0 Then
                    objAccInvoice = objAccInvoices._Invoices(0)
                End If
                Return objAccInvoice
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'POST CreditNotes
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For exporting Credit Notes
    ''' </summary>
    ''' <param name="objCreditNotes"></param>
    ''' <returns></returns>
    Public Async Function ImportCreditNotes(ByVal objCreditNotes As Accounting.CreditNotes, Optional ByVal intRetry As Integer = 3) As Task(Of Boolean)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Posts the whole CreditNotes collection in one call and discards the response; a
                ' rate-limit retry posts the same collection again.
                Await m_accountingApi.CreateCreditNotesAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, objCreditNotes)
                Return True
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'POST Purchase Order
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For exporting PO
    ''' </summary>
    ''' <param name="objPOs"></param>
    ''' <returns></returns>
    Public Async Function ImportPurchaseOrders(ByVal objPOs As Accounting.PurchaseOrders, Optional ByVal intRetry As Integer = 3) As Task(Of Boolean)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Posts all purchase orders in one call. Only True reports success, and a retry
                ' after a wait sends the same objects again.
                Await m_accountingApi.CreatePurchaseOrdersAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, objPOs)
                Return True
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function


    '***************************************************************************************************************************************
    'POST Manual Journals
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For exporting Manual Journals
    ''' </summary>
    ''' <param name="objManualJournals"></param>
    ''' <returns></returns>
    Public Async Function ImportManualJournals(ByVal objManualJournals As Accounting.ManualJournals, Optional ByVal intRetry As Integer = 3) As Task(Of Boolean)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Posts all manual journals in one call and discards the response; a rate-limit
                ' retry posts the same collection again.
                Await m_accountingApi.CreateManualJournalsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, objManualJournals)
                Return True
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'GET Tracking Category
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET Tracking Category
    ''' </summary>
    ''' <param name="strName"></param>
    ''' <returns></returns>
    Public Async Function GetTrackingCategoryByName(ByVal strName As String, Optional ByVal intRetry As Integer = 3) As Task(Of Accounting.TrackingCategory)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' The upper-case comparison makes the name match case-insensitive: "region"
                ' becomes Name.ToUpper()=="REGION".
                Dim strWhere As String = String.Format("Name.ToUpper()==""{0}""", strName.ToUpper)
                Dim objAccTC As Accounting.TrackingCategory = Nothing
                ' Here the where filter is the third argument, directly after the tenant ID.
                Dim objAccTCs As Accounting.TrackingCategories = Await m_accountingApi.GetTrackingCategoriesAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, strWhere)
                ' Only the first category is returned, or Nothing if none match; its Options list
                ' is what GetTrackingOptionByCategory searches.
                If objAccTCs._TrackingCategories.Count > 0 Then
                    objAccTC = objAccTCs._TrackingCategories(0)
                End If
                Return objAccTC
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'POST Tracking Option
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For POST Tracking
    ''' </summary>
    ''' <param name="objTrackingCategory"></param>
    ''' <param name="strOptionName"></param>
    ''' <returns></returns>
    Public Async Function ImportTrackingOption(ByVal objTrackingCategory As Accounting.TrackingCategory, ByVal strOptionName As String, Optional ByVal intRetry As Integer = 3) As Task(Of Accounting.TrackingOption)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' A new request object is built on each attempt, and only its Name is set before
                ' it is posted.
                Dim objTrackingOption As New Accounting.TrackingOption
                objTrackingOption.Name = strOptionName
                ' .Value on TrackingCategoryID throws InvalidOperationException for a category
                ' that has no ID, and that error is rethrown without a retry.
                Dim objTrackingOptions As Accounting.TrackingOptions = Await m_accountingApi.CreateTrackingOptionsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, objTrackingCategory.TrackingCategoryID.Value, objTrackingOption)
                ' When the response holds options, its first one replaces the request object, so
                ' the caller gets the returned copy. An empty response returns the local request
                ' object with only Name set.
                If objTrackingOptions.Options.Count > 0 Then
                    objTrackingOption = objTrackingOptions.Options(0)
                End If
                Return objTrackingOption
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'GET Get Items By Code
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET Items
    ''' </summary>
    ''' <param name="strCode"></param>
    ''' <returns></returns>
    Public Async Function GetItemsByCode(ByVal strCode As String, Optional ByVal intRetry As Integer = 3) As Task(Of Accounting.Item)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Matches on the item code without regard to case: "ab-1" becomes
                ' Code.ToUpper()=="AB-1".
                Dim strWhere As String = String.Format("Code.ToUpper()==""{0}""", strCode.ToUpper)
                Dim objAccItem As Accounting.Item = Nothing
                ' As with invoices, the Nothing fills the argument before the where filter.
                Dim objAccItems As Accounting.Items = Await m_accountingApi.GetItemsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, Nothing, strWhere)
                ' Returns the first item found, or Nothing when the code matches none.
                If objAccItems._Items.Count > 0 Then
                    objAccItem = objAccItems._Items(0)
                End If
                Return objAccItem
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function


    '***************************************************************************************************************************************
    'GET Tax Rates
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET Tax By Name
    ''' </summary>
    ''' <param name="strName"></param>
    ''' <returns></returns>
    Public Async Function GetTaxRateByName(ByVal strName As String, Optional ByVal intRetry As Integer = 3) As Task(Of Accounting.TaxRate)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Matches the tax rate name without regard to case, by upper-casing both sides of
                ' the filter.
                Dim strWhere As String = String.Format("Name.ToUpper()==""{0}""", strName.ToUpper)
                Dim objAccTaxRate As Accounting.TaxRate = Nothing
                ' The where filter is the third argument here, as in the tracking-category lookup.
                Dim objAccTaxRates As Accounting.TaxRates = Await m_accountingApi.GetTaxRatesAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, strWhere)
                ' Returns the first matching rate, or Nothing when none match.
                If objAccTaxRates._TaxRates.Count > 0 Then
                    objAccTaxRate = objAccTaxRates._TaxRates(0)
                End If
                Return objAccTaxRate
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function


    '***************************************************************************************************************************************
    'GET Organisations
    '***************************************************************************************************************************************
    ''' <summary>
    ''' GET Organisations
    ''' </summary>
    ''' <param name="lstTenant"></param>
    ''' <returns></returns>
    Public Async Function GetOrganisations(ByVal lstTenant As List(Of Models.Tenant), Optional ByVal intRetry As Integer = 3) As Task(Of List(Of Accounting.Organisation))

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' The list is recreated inside Try, so a retry after a rate-limit wait starts over
                ' from the first tenant and no organisation is added twice.
                Dim lstAccOrg As New List(Of Accounting.Organisation)

                ' An empty tenant list makes no calls and returns an empty list; a Nothing list
                ' raises NullReferenceException, which is rethrown at once.
                For Each objOrg As Models.Tenant In lstTenant
                    ' Each call targets the tenant from the list rather than m_strTenantID, and
                    ' all of them use the same access token.
                    Dim strTenantID As String = objOrg.TenantId.ToString

                    Dim objResult As Accounting.Organisations = Await m_accountingApi.GetOrganisationsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, strTenantID)
                    ' Every organisation in each response is appended, so the result holds the
                    ' organisations of all tenants, in tenant order.
                    lstAccOrg.AddRange(objResult._Organisations)
                Next
                Return lstAccOrg
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'GET Contacts
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET All Contacts
    ''' </summary>
    ''' <returns></returns>
    Public Async Function GetAllContacts(Optional ByVal intRetry As Integer = 3) As Task(Of Accounting.Contacts)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' A single call with no filter, ordering or paging arguments; whatever that one
                ' response holds is returned unchanged.
                Dim objAccContacts As Accounting.Contacts = Await m_accountingApi.GetContactsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID)
                Return objAccContacts
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    ''' <summary>
    ''' API For GET Contact
    ''' </summary>
    ''' <param name="strName"></param>
    ''' <returns></returns>
    Public Async Function GetContactByName(ByVal strName As String, Optional ByVal intRetry As Integer = 3) As Task(Of Accounting.Contact)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Matches the contact name without regard to case: "acme" becomes
                ' Name.ToUpper()=="ACME".
                Dim strWhere As String = String.Format("Name.ToUpper()==""{0}""", strName.ToUpper)
                Dim objAccContact As Accounting.Contact = Nothing
                ' The Nothing fills the argument before the where filter.
                Dim objAccContacts As Accounting.Contacts = Await m_accountingApi.GetContactsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, Nothing, strWhere)
                ' Returns the first contact found, or Nothing when the name matches none.
                If objAccContacts._Contacts.Count > 0 Then
                    objAccContact = objAccContacts._Contacts(0)
                End If
                Return objAccContact
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'POST Contacts
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For exporting Contacts
    ''' </summary>
    ''' <param name="objContacts"></param>
    ''' <returns></returns>
    Public Async Function ImportContacts(ByVal objContacts As Accounting.Contacts, Optional ByVal intRetry As Integer = 3) As Task(Of Boolean)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Uses the library's create call for the whole Contacts collection; a rate-limit
                ' retry sends the same collection again.
                Await m_accountingApi.CreateContactsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, objContacts)
                Return True
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'POST Update Contacts
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For UpdateOrCreate Contacts
    ''' </summary>
    ''' <param name="objContacts"></param>
    ''' <returns></returns>
    Public Async Function UpdateOrCreateContacts(ByVal objContacts As Accounting.Contacts, Optional ByVal intRetry As Integer = 3) As Task(Of Boolean)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Uses the library's update-or-create call instead of the plain create call used
                ' by ImportContacts, so it is the method for contacts that may already exist.
                Await m_accountingApi.UpdateOrCreateContactsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, objContacts)
                Return True
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'GET Employees
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET Employee
    ''' </summary>
    ''' <param name="strFirstName"></param>
    ''' <param name="strLastName"></param>
    ''' <returns></returns>
    Public Async Function GetPayrollEmployeeByName(ByVal strFirstName As String, ByVal strLastName As String, Optional ByVal intRetry As Integer = 3) As Task(Of PayrollAu.Employee)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Both names must match, each without regard to case: "x" and "y" give
                ' FirstName.ToUpper()=="X" && LastName.ToUpper()=="Y".
                Dim strWhere As String = String.Format("FirstName.ToUpper()==""{0}"" && LastName.ToUpper()==""{1}""", strFirstName.ToUpper, strLastName.ToUpper)
                Dim objAccEmployee As PayrollAu.Employee = Nothing
                ' Goes through the payroll client, whose argument before the where filter is again
                ' filled with Nothing.
                Dim objAccEmployees As PayrollAu.Employees = Await m_payrollApi.GetEmployeesAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, Nothing, strWhere)
                ' Returns the first employee found, or Nothing when no employee has both names.
                If objAccEmployees._Employees.Count > 0 Then
                    objAccEmployee = objAccEmployees._Employees(0)
                End If
                Return objAccEmployee
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'POST Timesheet
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For CreateTimesheets
    ''' </summary>
    ''' <param name="lstTimesheet"></param>
    ''' <returns></returns>
    Public Async Function ImportTimesheet(ByVal lstTimesheet As Generic.List(Of PayrollAu.Timesheet), Optional ByVal intRetry As Integer = 3) As Task(Of Boolean)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' Sends every timesheet in the list in one payroll call; a retry after a
                ' rate-limit wait sends the same list again.
                Await m_payrollApi.CreateTimesheetAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, lstTimesheet)
                Return True
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'POST Timesheet
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For UpdateTimesheets
    ''' </summary>
    ''' <param name="guidTimesheetID"></param>
    ''' <param name="lstTimesheet"></param>
    ''' <returns></returns>
    Public Async Function UpdateTimesheet(ByVal guidTimesheetID As Guid, ByVal lstTimesheet As Generic.List(Of PayrollAu.Timesheet), Optional ByVal intRetry As Integer = 3) As Task(Of Boolean)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' guidTimesheetID selects the timesheet to change, and the list carries its new
                ' content.
                Await m_payrollApi.UpdateTimesheetAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, guidTimesheetID, lstTimesheet)
                Return True
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'GET PayItems
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET Pay Items
    ''' </summary>
    ''' <returns></returns>
    Public Async Function GetPayItemsAll(Optional ByVal intRetry As Integer = 3) As Task(Of PayrollAu.PayItems)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                Dim objAccPayItems As PayrollAu.PayItems

                ' Fetches all pay items in one call; the result is what GetEarningsRatesByName
                ' searches.
                objAccPayItems = Await m_payrollApi.GetPayItemsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID)
                Return objAccPayItems
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function


    '***************************************************************************************************************************************
    'GET Timesheet
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GETTimesheet
    ''' </summary>
    ''' <param name="guidEmployeeID"></param>
    ''' <param name="dtStartDate"></param>
    ''' <param name="dtEndDate"></param>
    ''' <returns></returns>
    Public Async Function GetTimesheetByDateRange(ByVal guidEmployeeID As Guid, ByVal dtStartDate As Date, ByVal dtEndDate As Date, Optional ByVal intRetry As Integer = 3) As Task(Of PayrollAu.Timesheet)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try

                ' {0} to {2} take the start date's year, month and day, {3} to {5} take the end
                ' date's, and {6} takes the employee GUID in its default hyphenated form. A
                ' timesheet matches only if it lies wholly inside the range, starting on or after
                ' the start date and ending on or before the end date.
                Dim strWhere As String = String.Format("EmployeeID == Guid.Parse(""{6}"") && (StartDate >= DateTime({0},{1},{2}) && EndDate <= DateTime({3},{4},{5}))",
                                                       dtStartDate.Year,
                                                       dtStartDate.Month,
                                                       dtStartDate.Day,
                                                       dtEndDate.Year,
                                                       dtEndDate.Month,
                                                       dtEndDate.Day,
                                                       guidEmployeeID.ToString)
                Dim objTimesheet As PayrollAu.Timesheet = Nothing
                ' The Nothing fills the argument before the where filter.
                Dim objAccTimesheets As PayrollAu.Timesheets = Await m_payrollApi.GetTimesheetsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, Nothing, strWhere)
                ' Returns the first timesheet in range, or Nothing when the employee has none
                ' there.
                If objAccTimesheets._Timesheets.Count > 0 Then
                    objTimesheet = objAccTimesheets._Timesheets(0)
                End If
                Return objTimesheet
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function


    '***************************************************************************************************************************************
    'GET PayrollCalander
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET Payroll Calander by ID
    ''' </summary>
    ''' <param name="objPayrollCarlendarID"></param>
    ''' <returns></returns>
    Public Async Function GetPayrollCalendarByID(ByVal objPayrollCarlendarID As Guid, Optional ByVal intRetry As Integer = 3) As Task(Of PayrollAu.PayrollCalendar)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                Dim objAccPayrollCalendar As PayrollAu.PayrollCalendar = Nothing
                ' The calendar ID is sent in the request itself rather than in a filter.
                Dim objAccPayrollCalendars As PayrollAu.PayrollCalendars = Await m_payrollApi.GetPayrollCalendarAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, objPayrollCarlendarID)
                ' The response is still a collection, so its first calendar is returned, or
                ' Nothing when it is empty.
                If objAccPayrollCalendars._PayrollCalendars.Count > 0 Then
                    objAccPayrollCalendar = objAccPayrollCalendars._PayrollCalendars(0)
                End If
                Return objAccPayrollCalendar
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************
    'GET PayRuns
    '***************************************************************************************************************************************
    ''' <summary>
    ''' API For GET PayRuns
    ''' </summary>
    ''' <param name="objPayrollCarlendarID"></param>
    ''' <returns></returns>
    Public Async Function GetPayRunByPayrollCalendarID(ByVal objPayrollCarlendarID As Guid, Optional ByVal intRetry As Integer = 3) As Task(Of PayrollAu.PayRuns)

        Dim intAttempt As Integer = 1

        Do While intAttempt <= (intRetry + 1)
            Try
                ' The Guid is written in its default hyphenated form inside Guid.Parse, so the
                ' filter keeps only pay runs of that calendar.
                Dim strWhere As String = String.Format("PayrollCalendarID==Guid.Parse(""{0}"")", objPayrollCarlendarID)
                Dim objAccPayRuns As PayrollAu.PayRuns = Await m_payrollApi.GetPayRunsAsync(m_oAuthKeyService.OAuthResponse.AccessToken, m_strTenantID, Nothing, strWhere)
                ' Returns the whole PayRuns collection rather than a single run, leaving the
                ' caller to choose among them.
                Return objAccPayRuns
            Catch ex As Exception
                If ex.GetType = GetType(ApiException) Then
                    If CheckAppRateLimit(ex) Then
                        If intAttempt <= intRetry Then
                            intAttempt += 1
                            GoTo TryAgain
                        Else
                            Throw ex
                        End If
                    End If
                Else
                    Throw ex
                End If
            End Try
TryAgain:
        Loop

    End Function

    '***************************************************************************************************************************************


End Class
