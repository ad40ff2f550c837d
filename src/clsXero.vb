' Wraps Xero accounting and Australian payroll API calls so the rest of the program can look up,
' report on and create records through one object. The constructor builds two clients, one
' accounting and one payroll, and stores them in fields that the methods reuse. Most lookups build
' a filter string with String.Format, upper-casing both sides so that matches ignore case. Create
' and update methods return an empty string on success and report failures only by throwing. A few
' of them retry after a per-minute rate-limit error. The tracking-option and earnings-rate
' searches work on objects the caller has already fetched, so those lookups must come first.
Imports System.Data.SqlClient
Imports System.IO
Imports Xero.Api.Core
Imports Xero.Api.Core.Model
Imports Xero.Api.Example
Imports Xero.Api.Example.Credentials
Imports Xero.Api.Core.Helpers
Imports Xero.Api.Example.Applications
Imports Xero.Api.Core.Response
Imports Xero.Api.Infrastructure.Exceptions
Imports Xero.Api.Infrastructure.OAuth
Imports Xero.Api.Infrastructure.Interfaces
Imports Xero.Api.Payroll.Australia
Imports Xero.Api.Payroll.Australia.Model

Public Class clsXero

    ''' <summary>
    ''' Accounting client used by the item, account, contact, report, journal, invoice, purchase
    ''' order, tracking and credit note methods. It is created once in the constructor and reused
    ''' for the life of this object.
    ''' </summary>
    Private m_xeroAPI As clsXeroApiCore

    ''' <summary>
    ''' Payroll client used by the employee, timesheet, pay item and payroll calendar methods. It is
    ''' created alongside m_xeroAPI, so both exist before any method runs.
    ''' </summary>
    Private m_xeroAPIPayroll As clsXeroAPIPayroll
    Public Sub New()
        Try
            ' Both clients are constructed with False. If either constructor throws, the exception
            ' propagates and no clsXero instance is produced.
            m_xeroAPI = New clsXeroApiCore(False)
            m_xeroAPIPayroll = New clsXeroAPIPayroll(False)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Function GetItemsAll() As List(Of Item)
        Try
            ' Find with no filter returns every item, and ToList gathers the results into a list
            ' that the caller owns.
            Dim listItems As List(Of Item) = m_xeroAPI.Items.Find().ToList
            Return listItems
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetItemsByID(ByVal guiID As Guid) As Item
        Try
            ' Looks up a single item by its Xero identifier.
            Dim objItem As Item = m_xeroAPI.Items.Find(guiID)
            Return objItem
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function GetTrialBalanceByDateRange(ByVal dtStartDate As DateTime, ByVal dtEndDate As DateTime) As Xero.Api.Core.Model.Reports.Report
        Try
            ' Requests the trial balance report as at dtEndDate.
            Dim objReport As Xero.Api.Core.Model.Reports.Report = m_xeroAPI.Reports.TrailBalance(dtEndDate)
            Return objReport
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function GetExecutiveSummaryByDateRange(ByVal dtEndDate As DateTime) As Xero.Api.Core.Model.Reports.Report
        Try
            ' Requests the executive summary report as at dtEndDate.
            Dim objReport As Xero.Api.Core.Model.Reports.Report = m_xeroAPI.Reports.ExecutiveSummary(dtEndDate)
            Return objReport
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetProfitLossByDateRange(ByVal dtStartDate As DateTime, ByVal dtEndDate As DateTime) As Xero.Api.Core.Model.Reports.Report
        Try
            ' The current local time from Now is passed as the first argument, followed by the
            ' start and end of the period.
            Dim objReport As Xero.Api.Core.Model.Reports.Report = m_xeroAPI.Reports.ProfitAndLoss(Now, dtStartDate, dtEndDate)
            Return objReport
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetManualJournalsByDateRange(ByVal dtStartDate As DateTime, ByVal dtEndDate As DateTime) As List(Of ManualJournal)
        Try
            ' Only the year, month and day go into the filter, so the time of day is dropped. The
            ' start bound is exclusive and the end bound inclusive. For example, day 1 to day 31
            ' of a month returns journals dated the 2nd through the 31st.
            Dim listManualJournals As List(Of ManualJournal) = m_xeroAPI.ManualJournals.Where(String.Format("Date > DateTime({0},{1},{2}) && Date <= DateTime({3},{4},{5})",
                                dtStartDate.Year, dtStartDate.Month, dtStartDate.Day, dtEndDate.Year, dtEndDate.Month, dtEndDate.Day)).Find.ToList
            Return listManualJournals
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetJournalsByDateRange(ByVal dtStartDate As DateTime, ByVal dtEndDate As DateTime) As List(Of Journal)
        Try
            ' Both bounds are exclusive and fall at midnight. A journal created any time after
            ' midnight on the start day is included, but one created on the end day is not.
            Dim listJournals As List(Of Journal) = m_xeroAPI.Journals.Where(String.Format("CreatedDateUTC > DateTime({0},{1},{2}) && CreatedDateUTC < DateTime({3},{4},{5}) ",
                                dtStartDate.Year, dtStartDate.Month, dtStartDate.Day, dtEndDate.Year, dtEndDate.Month, dtEndDate.Day)).Find.ToList
            Return listJournals
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function GetJournalsByAccCode(ByVal strAccountCode As String) As List(Of Journal)
        Try
            ' Upper-casing both the field and the argument makes the match ignore case, so "abc"
            ' and "ABC" find the same journals. A Nothing code throws NullReferenceException
            ' before any request is made.
            Dim listJournals As List(Of Journal) = m_xeroAPI.Journals.Where(String.Format("Code.ToUpper() == ""{0}""",
                                strAccountCode.ToUpper)).Find.ToList
            Return listJournals
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function GetAccountsByCode(ByVal strCode As String) As Account
        Try
            ' FirstOrDefault returns Nothing when no account code matches. When several accounts
            ' match, only the first is returned.
            Dim objAccount As Account = m_xeroAPI.Accounts.Where(String.Format("Code.ToUpper() == ""{0}""",
                                strCode.ToUpper)).Find.FirstOrDefault
            Return objAccount
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function GetAccountByName(ByVal strName As String) As Account
        Try
            ' Works the same way as the code lookup but compares account names, returning the
            ' first match or Nothing.
            Dim objAccount As Account = m_xeroAPI.Accounts.Where(String.Format("Name.ToUpper() == ""{0}""",
                                strName.ToUpper)).Find.FirstOrDefault
            Return objAccount
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetAccountsByType(ByVal strType As String) As List(Of Account)
        Try
            ' Returns every account whose type matches, ignoring case, or an empty list when none
            ' do.
            Dim listAccounts As List(Of Account) = m_xeroAPI.Accounts.Where(String.Format("Type.ToUpper() == ""{0}""",
                                strType.ToUpper)).Find.ToList
            Return listAccounts
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetContactAll() As List(Of Contact)
        Try
            ' Returns all contacts with no filter applied.
            Dim listContacts As List(Of Contact) = m_xeroAPI.Contacts.Find().ToList
            Return listContacts
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function GetContactByName(ByVal strName As String) As Contact
        Try
            ' Matches the contact name ignoring case and returns the first match or Nothing. A
            ' Nothing name throws NullReferenceException before the request.
            Dim objContact As Xero.Api.Core.Model.Contact = m_xeroAPI.Contacts.Where(String.Format("Name.ToUpper()==""{0}""", strName.ToUpper)).Find.FirstOrDefault
            Return objContact
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetTrackingCategoryByName(ByVal strName As String) As Xero.Api.Core.Model.TrackingCategory
        Try
            ' The category returned here is the input that GetTrackingOptionByCategory and
            ' ImportTrackingOption need.
            Dim objTrackingCategory As Xero.Api.Core.Model.TrackingCategory = m_xeroAPI.TrackingCategories.Where(String.Format("Name.ToUpper()==""{0}""", strName.ToUpper)).Find.FirstOrDefault
            Return objTrackingCategory
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetTrackingOptionByCategory(ByVal objTrackingCategory As Xero.Api.Core.Model.TrackingCategory, ByVal strOptionName As String) As Xero.Api.Core.Model.Option
        ' Counts rate-limit retries. It is declared above the label so that jumping back to
        ' TryAgain keeps the count.
        Dim intRetry As Integer = 0
TryAgain:
        Try
            ' Searches the Options list already held by the category object, so no request is
            ' sent. List.Find returns Nothing when no option name matches.
            Dim objOption As Xero.Api.Core.Model.Option = objTrackingCategory.Options.Find(Function(c As Xero.Api.Core.Model.Option) c.Name.ToUpper = strOptionName.ToUpper)
            Return objOption
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As RateExceededException
            ' Only the per-minute limit is retried. Any other limit kind is rethrown at once.
            If ex2.RateLimitProblem = "Minute" Then
                ' Each failure sleeps 50 seconds before the counter is checked. Attempts 1 to 3
                ' fail and retry. When attempt 4 fails, intRetry reaches 4 and the exception is
                ' thrown. That makes at most four attempts and 200 seconds of sleeping.
                Threading.Thread.Sleep(50000)
                intRetry += 1
                If intRetry > 3 Then
                    Throw ex2
                Else
                    ' Jumps back into the Try block to repeat the same call with the unchanged
                    ' arguments.
                    GoTo TryAgain
                End If

            Else
                Throw ex2
            End If

        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function ImportTrackingOption(ByVal objTrackingCategory As Xero.Api.Core.Model.TrackingCategory, ByVal strOptionName As String) As Xero.Api.Core.Model.Option
        Dim intRetry As Integer = 0
TryAgain:
        Try
            Dim objOption As New Xero.Api.Core.Model.Option
            objOption.Name = strOptionName
            ' Indexes the tracking categories by objTrackingCategory.Id to add the option. The
            ' category passed in must therefore carry its Id, as one returned by
            ' GetTrackingCategoryByName does.
            m_xeroAPI.TrackingCategories(objTrackingCategory.Id).Add(objOption)
            ' Returns the Option instance built in this method.
            Return objOption
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As RateExceededException
            If ex2.RateLimitProblem = "Minute" Then
                Threading.Thread.Sleep(50000)
                intRetry += 1
                If intRetry > 3 Then
                    Throw ex2
                Else
                    GoTo TryAgain
                End If

            Else
                Throw ex2
            End If
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetInvoiceByID(ByVal guiID As Guid) As Invoice
        Try
            ' Looks up a single invoice by its Xero identifier.
            Dim objInvoice As Invoice = m_xeroAPI.Invoices.Find(guiID)
            Return objInvoice
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function GetInvoicesByDateRange(ByVal dtStartDate As DateTime, ByVal dtEndDate As DateTime) As List(Of Invoice)
        Try
            ' Both bounds on Date are exclusive and use whole days. Passing the same day as start
            ' and end therefore returns an empty list.
            Dim listInvoices As List(Of Invoice) = m_xeroAPI.Invoices.Where(String.Format("Date > DateTime({0},{1},{2}) && Date < DateTime({3},{4},{5})",
                      dtStartDate.Year, dtStartDate.Month, dtStartDate.Day, dtEndDate.Year, dtEndDate.Month, dtEndDate.Day)).Find.ToList
            Return listInvoices
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function ImportInvoice(ByVal objInvoice As Invoice) As String
        Dim intRetry As Integer = 0
TryAgain:
        Try
            ' Uses the same per-minute retry as ImportTrackingOption: up to four attempts, with a
            ' 50-second wait after each failure.
            m_xeroAPI.Invoices.Create(objInvoice)
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As RateExceededException
            If ex2.RateLimitProblem = "Minute" Then
                Threading.Thread.Sleep(50000)
                intRetry += 1
                If intRetry > 3 Then
                    Throw ex2
                Else
                    GoTo TryAgain
                End If

            Else
                Throw ex2
            End If

        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try

        ' An empty string means success, because every failure leaves by an exception.
        Return ""
    End Function



    Function ImportInvoices(ByVal listInvoices As List(Of Invoice)) As String
        Dim intRetry As Integer = 0
TryAgain:
        Try
            ' The whole list is sent in one Create call. A per-minute retry resends the entire
            ' list.
            m_xeroAPI.Invoices.Create(listInvoices)
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As RateExceededException
            If ex2.RateLimitProblem = "Minute" Then
                Threading.Thread.Sleep(50000)
                intRetry += 1
                If intRetry > 3 Then
                    Throw ex2
                Else
                    GoTo TryAgain
                End If

            Else
                Throw ex2
            End If

        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try

        Return ""
    End Function

    Function ImportPurchaseOrder(ByVal objPO As PurchaseOrder) As String
        Try
            ' This method has no rate-limit retry, so any failure is rethrown after the first
            ' attempt.
            m_xeroAPI.PurchaseOrders.Create(objPO)
        Catch ex As Exception
            Throw ex
        End Try

        Return ""
    End Function

    Function ImportPurchaseOrders(ByVal listPOs As List(Of PurchaseOrder)) As String
        Try
            m_xeroAPI.PurchaseOrders.Create(listPOs)
        Catch ex As Exception
            Throw ex
        End Try

        Return ""
    End Function

    Function GetPurchaseOrdersByDateRange(ByVal dtStartDate As DateTime, ByVal dtEndDate As DateTime) As List(Of PurchaseOrder)
        Try
            ' The date range is set through the DateFrom and DateTo builder calls rather than a
            ' filter string.
            Dim listPurchaseOrders As List(Of PurchaseOrder) = m_xeroAPI.PurchaseOrders.DateFrom(dtStartDate).DateTo(dtEndDate).Find.ToList
            Return listPurchaseOrders
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function ImportManualJournal(ByVal objManualJournal As ManualJournal) As String
        Try
            ' Creates the manual journal in a single attempt with no retry.
            m_xeroAPI.ManualJournals.Create(objManualJournal)
        Catch ex As Exception
            Throw ex
        End Try
        Return ""
    End Function

    Function GetPayrollEmployeeByName(ByVal strFirstName As String, ByVal strLastName As String) As Xero.Api.Payroll.Australia.Model.Employee
        Try
            ' Both the first and last names must match, ignoring case. The result is Nothing when
            ' no employee matches.
            Dim objEmployee As Xero.Api.Payroll.Australia.Model.Employee = m_xeroAPIPayroll.Employees.Where(String.Format("FirstName.ToUpper()==""{0}"" && LastName.ToUpper()==""{1}""", strFirstName.ToUpper, strLastName.ToUpper)).Find.FirstOrDefault
            Return objEmployee
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetTimesheetByDateRange(ByVal guidEmployeeID As Guid, ByVal dtStartDate As DateTime, ByVal dtEndDate As DateTime) As Timesheet
        Try
            ' Placeholders 0 to 5 hold the date parts, and placeholder 6 holds the employee Guid
            ' text inside Guid.Parse. Both bounds are inclusive, so a timesheet matches only if it
            ' lies wholly within the range. Only the first match is returned.
            Dim objTimesheet As Timesheet = m_xeroAPIPayroll.Timesheets.Where(String.Format("EmployeeID == Guid.Parse(""{6}"") && (StartDate >= DateTime({0},{1},{2}) && EndDate <= DateTime({3},{4},{5}))",
                                                dtStartDate.Year, dtStartDate.Month, dtStartDate.Day, dtEndDate.Year, dtEndDate.Month, dtEndDate.Day, guidEmployeeID.ToString)).Find.FirstOrDefault
            Return objTimesheet
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetTimesheetStartDate(ByVal objPayrollCarlendarID As Guid) As DateTime
        Try
            ' GetValueOrDefault yields DateTime.MinValue when the calendar has no StartDate.
            Return m_xeroAPIPayroll.PayrollCalendars.Find(objPayrollCarlendarID).StartDate.GetValueOrDefault
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function ImportTimesheet(ByVal objTimesheet As Timesheet) As String
        Try
            ' Creates the timesheet in a single attempt with no retry.
            m_xeroAPIPayroll.Timesheets.Create(objTimesheet)
        Catch ex As Exception
            Throw ex
        End Try
        Return ""
    End Function

    Function UpdateTimesheet(ByVal objTimesheet As Timesheet) As String
        Try
            ' Sends the timesheet through Update rather than Create, in a single attempt with no
            ' retry.
            m_xeroAPIPayroll.Timesheets.Update(objTimesheet)
        Catch ex As Exception
            Throw ex
        End Try
        Return ""
    End Function
    Function GetPayItemsAll() As PayItems
        Try
            ' Keeps only the first PayItems object from the response. Pass it to
            ' GetEarningsRatesByName, which searches it without another request.
            Dim objPayItems As PayItems = m_xeroAPIPayroll.PayItems.Find().FirstOrDefault
            Return objPayItems
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function GetEarningsRatesByName(ByVal objPayItems As PayItems, ByVal strName As String) As EarningsRate
        Try
            ' Searches the EarningsRates list of the given PayItems in memory. It returns Nothing
            ' when no rate name matches, ignoring case.
            Dim objEarningsRate As EarningsRate = objPayItems.EarningsRates.Find(Function(c As EarningsRate) c.Name.ToUpper = strName.ToUpper)
            Return objEarningsRate
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function GetPayrollCalendarByID(ByVal objPayrollCarlendarID As Guid) As PayrollCalendar
        Try
            ' Looks up a payroll calendar by its Guid.
            Dim objPayrollCalendar As PayrollCalendar = m_xeroAPIPayroll.PayrollCalendars.Find(objPayrollCarlendarID)
            Return objPayrollCalendar
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The first item whose code matches, ignoring case, or Nothing.
    ''' </summary>
    Function GetItemsByCode(ByVal strCode As String) As Item
        Try
            ' Builds the same upper-cased equality filter used by the account lookups, here on the
            ' item Code field.
            Dim objItem As Item = m_xeroAPI.Items.Where(String.Format("Code.ToUpper()==""{0}""", strCode.ToUpper)).Find.FirstOrDefault
            Return objItem
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The first tax rate whose name matches, ignoring case, or Nothing.
    ''' </summary>
    Function GetTaxRateByName(ByVal strName As String) As TaxRate
        Try
            ' Builds the upper-cased equality filter on the tax rate Name field.
            Dim objTaxRate As TaxRate = m_xeroAPI.TaxRates.Where(String.Format("Name.ToUpper()==""{0}""", strName.ToUpper)).Find.FirstOrDefault
            Return objTaxRate
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function ImportCreditNote(ByVal objCreditNote As CreditNote) As String
        Try
            ' Creates the credit note in a single attempt with no rate-limit retry. It returns an
            ' empty string when no exception is thrown.
            m_xeroAPI.CreditNotes.Create(objCreditNote)
        Catch ex1 As ValidationException
            Throw ex1
        Catch ex2 As XeroApiException
            Throw ex2
        Catch ex As Exception
            Throw ex
        End Try

        Return ""
    End Function

End Class
