' Builds one payroll timesheet from a DataSet of timesheet rows and saves it to Xero Payroll AU.
' SaveXeroTimesheet2 connects through clsXeroAPI2 and finds the employee named on the first row.
' It works out the pay period from that employee's payroll calendar and fetches any timesheet Xero
' already holds for that period. Each row becomes a line with an earnings rate matched from
' PayrollCategory, an optional tracking option under the "Contract" category, and hours placed on
' that row's day. The result is saved as a draft, either by updating the existing timesheet or by
' importing a new one, and any failure reaches the caller as an exception.
Imports System.Data.SqlClient


Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Validation
Imports MYOB.AccountRight.SDK.Communication
Imports MYOB.AccountRight.SDK.Extensions

Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Config
Imports Xero.NetStandard.OAuth2.Model
Imports Xero.NetStandard.OAuth2.Token
Imports Xero.NetStandard.OAuth2.Model.PayrollAu
Imports System.Threading
Imports Newtonsoft
Imports System.Net.Http.Headers
Imports Microsoft.Extensions.Logging
Imports System.Net.Http

Imports BrivoRix.MYOBLiveInterface.enums
Imports BrivoRix.Utility

Partial Module mdlStartup

    ''' <summary>
    ''' Returns an empty string when it succeeds and also when ds is Nothing, because msg is never
    ''' assigned; errors are reported only by thrown exceptions.
    ''' </summary>
    Private Async Function SaveXeroTimesheet2(ByVal ds As DataSet) As Threading.Tasks.Task(Of String)
        Dim msg As String = ""
        Dim tsXero As New Xero.NetStandard.OAuth2.Model.PayrollAu.Timesheet
        If ds IsNot Nothing Then
            Try
                Dim clsX As New clsXeroAPI2()
                Await clsX.ConnectToXero(False)

                ' These lookup lists are created anew on each call, so every lookup against them
                ' starts empty and the first search always goes to Xero.
                Dim GetEmployeeList As New List(Of Xero.NetStandard.OAuth2.Model.PayrollAu.Employee)
                Dim GetPayrollCalendarList As New List(Of Xero.NetStandard.OAuth2.Model.PayrollAu.PayrollCalendar)
                Dim GetTrackingOptionList As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.TrackingOption)

                Dim tsData As DataTable = ds.Tables(0)
                Dim AddTimesheet As Boolean = False
                If tsData.Rows.Count > 0 Then
                    ' Only the first row supplies the ID and the employee name, and every row is
                    ' booked to that one employee.
                    Dim ts As DataRow = tsData.Rows(0)
                    Dim tsID As String = ts("ID").ToString
                    Dim tsIDString As String = "Timesheet ID '" & tsID & "' - "
                    Dim fName As String = ""
                    Dim lName As String = ""
                    ' If either name column is missing, both names stay empty and the search is
                    ' for the name " ".
                    If tsData.Columns.Contains("FirstName") And tsData.Columns.Contains("LastName") Then
                        fName = ts("FirstName").ToString
                        lName = ts("LastName").ToString
                    End If
                    Dim empName As String = fName & " " & lName
                    Dim getEmployee As Xero.NetStandard.OAuth2.Model.PayrollAu.Employee = (From c In GetEmployeeList Where c.FirstName = fName And c.LastName = lName).FirstOrDefault
                    If getEmployee Is Nothing Then
                        getEmployee = Await clsX.GetPayrollEmployeeByName(fName, lName, 3)
                        If getEmployee Is Nothing Then Throw New Exception(tsIDString & "There is no employee '" & empName & "' in Xero.")
                        GetEmployeeList.Add(getEmployee)
                    End If
                    tsXero.EmployeeID = getEmployee.EmployeeID

                    ' All pay items are fetched once here and reused for each row's earnings-rate
                    ' match further down.
                    Dim GetPayItems As Xero.NetStandard.OAuth2.Model.PayrollAu.PayItems = Await clsX.GetPayItemsAll(3)

                    Dim empPayrollCalendarID As Guid = getEmployee.PayrollCalendarID
                    ' In VB, Nothing for a Guid equals Guid.Empty, so both tests reject an
                    ' employee with no payroll calendar.
                    If empPayrollCalendarID = Nothing Or empPayrollCalendarID = Guid.Empty Then Throw New Exception(tsIDString & "There is no payroll carlendar assigned to employee '" & empName & "' in Xero.")
                    Dim getPayrollCalendar As Xero.NetStandard.OAuth2.Model.PayrollAu.PayrollCalendar = (From c In GetPayrollCalendarList Where c.PayrollCalendarID = empPayrollCalendarID).FirstOrDefault
                    If getPayrollCalendar Is Nothing Then
                        getPayrollCalendar = Await clsX.GetPayrollCalendarByID(empPayrollCalendarID, 3)
                        If getPayrollCalendar Is Nothing Then Throw New Exception(tsIDString & "There is no payroll carlendar id '" & empPayrollCalendarID.ToString & "' in Xero.")
                        GetPayrollCalendarList.Add(getPayrollCalendar)
                    End If

                    Await clsX.GetPayRunByPayrollCalendarID(empPayrollCalendarID, 3)

                    ' The period always begins on the calendar's StartDate, and its inclusive end
                    ' depends on the calendar type. For example, MONTHLY with a start on the 15th
                    ' gives the 15th of the next month minus one day, which is the 14th.
                    Dim PayPeriodStartDate As Date = getPayrollCalendar.StartDate
                    Dim PayPeriodEndDate As Date
                    Select Case getPayrollCalendar.CalendarType
                        Case = Xero.NetStandard.OAuth2.Model.PayrollAu.CalendarType.FORTNIGHTLY
                            PayPeriodEndDate = PayPeriodStartDate.AddDays(13)
                        Case = Xero.NetStandard.OAuth2.Model.PayrollAu.CalendarType.FOURWEEKLY
                            PayPeriodEndDate = PayPeriodStartDate.AddDays(27)
                        Case = Xero.NetStandard.OAuth2.Model.PayrollAu.CalendarType.MONTHLY
                            PayPeriodEndDate = PayPeriodStartDate.AddMonths(1)
                            PayPeriodEndDate = PayPeriodEndDate.AddDays(-1)
                        Case = Xero.NetStandard.OAuth2.Model.PayrollAu.CalendarType.QUARTERLY
                            PayPeriodEndDate = PayPeriodStartDate.AddMonths(3)
                            PayPeriodEndDate = PayPeriodEndDate.AddDays(-1)
                        Case = Xero.NetStandard.OAuth2.Model.PayrollAu.CalendarType.TWICEMONTHLY
                            PayPeriodEndDate = PayPeriodStartDate.AddDays(14)
                        Case = Xero.NetStandard.OAuth2.Model.PayrollAu.CalendarType.WEEKLY
                            PayPeriodEndDate = PayPeriodStartDate.AddDays(6)
                    End Select

                    ' When a timesheet already exists for this employee and period, it replaces
                    ' the blank one, and the new lines are appended to the lines it already has.
                    Dim GetTimesheet As Xero.NetStandard.OAuth2.Model.PayrollAu.Timesheet = Await clsX.GetTimesheetByDateRange(getEmployee.EmployeeID, PayPeriodStartDate, PayPeriodEndDate, 3)

                    If GetTimesheet IsNot Nothing Then
                        tsXero = GetTimesheet
                        ' When True, the save below updates the existing timesheet instead of
                        ' importing a new one.
                        AddTimesheet = True
                    End If

                    Dim GetTimesheetLines As New List(Of Xero.NetStandard.OAuth2.Model.PayrollAu.TimesheetLine)
                    For Each dr As DataRow In tsData.Rows
                        Dim tsDate As Date = Date.Parse(dr("TimesheetDate"))
                        ' A row dated outside the period throws, which stops the whole timesheet
                        ' before anything is sent to Xero.
                        If tsDate >= PayPeriodStartDate And tsDate <= PayPeriodEndDate Then
                            Dim tsLine As New Xero.NetStandard.OAuth2.Model.PayrollAu.TimesheetLine
                            'pay item
                            Dim payBrivoRixName As String = ""
                            If tsData.Columns.Contains("PayrollCategory") Then
                                payBrivoRixName = dr("PayrollCategory").ToString
                            Else
                                Throw New Exception(tsIDString & "There is no Payroll Category for this timesheet in BrivoRix.")
                            End If
                            ' Matched by name against the already fetched pay items, so nothing is
                            ' awaited here.
                            Dim getEarningRate As Xero.NetStandard.OAuth2.Model.PayrollAu.EarningsRate = clsX.GetEarningsRatesByName(GetPayItems, payBrivoRixName, 3)
                            If getEarningRate Is Nothing Then Throw New Exception(tsIDString & "Employee " & empName & " has no earning rate '" & payBrivoRixName & "' assigned in Xero.")
                            tsLine.EarningsRateID = getEarningRate.EarningsRateID

                            ' The "Contract" tracking category is fetched again for every row. If
                            ' it is not found, lines go out with no tracking item.
                            Dim getTrackingCat As Xero.NetStandard.OAuth2.Model.Accounting.TrackingCategory = Await clsX.GetTrackingCategoryByName("Contract", 3)

                            'tracking item
                            Dim getTrackingItem As Xero.NetStandard.OAuth2.Model.Accounting.TrackingOption = Nothing
                            If getTrackingCat IsNot Nothing Then
                                If tsData.Columns.Contains("Contract") Then
                                    ' Appending "" turns a DBNull value into an empty string, and
                                    ' a blank contract skips tracking for this line.
                                    Dim trackingItemName As String = dr("Contract") & ""
                                    If trackingItemName.Trim.Length > 0 Then
                                        ' The cache is keyed by option name, so later rows with
                                        ' the same contract reuse the option without another call
                                        ' to Xero.
                                        getTrackingItem = (From c In GetTrackingOptionList Where c.Name = trackingItemName).FirstOrDefault
                                        If getTrackingItem Is Nothing Then
                                            getTrackingItem = clsX.GetTrackingOptionByCategory(getTrackingCat, trackingItemName, 3)
                                            If getTrackingItem Is Nothing Then
                                                ' If the category has no option with this name, it
                                                ' falls back to ImportTrackingOption with the same
                                                ' name.
                                                getTrackingItem = Await clsX.ImportTrackingOption(getTrackingCat, trackingItemName, 3)
                                            End If
                                            ' The category ID is set on the option before it is
                                            ' cached, so cached entries carry it too.
                                            getTrackingItem.TrackingCategoryID = getTrackingCat.TrackingCategoryID
                                            GetTrackingOptionList.Add(getTrackingItem)
                                        End If
                                        tsLine.TrackingItemID = getTrackingItem.TrackingOptionID
                                    End If
                                End If
                            End If

                            ' This is the number of days past the start, so the loop below runs
                            ' one more time than this value. A weekly period gives 6, which
                            ' produces 7 daily slots.
                            Dim DaysInPeriod As Integer = (PayPeriodEndDate - PayPeriodStartDate).TotalDays
                            Dim unitList As New List(Of Double)
                            ' This is the zero-based index of the row's day in the period. For
                            ' example, the third day of a weekly period gives index 2, so 450
                            ' minutes gives 7.5 hours and the list [0,0,7.5,0,0,0,0].
                            Dim tsDateDay As Integer = (tsDate - PayPeriodStartDate).TotalDays
                            ' Minutes are converted to hours. For example, 90 gives 1.5.
                            Dim tsUnit As Double = Double.Parse(dr("Minutes") / 60)
                            For i = 0 To DaysInPeriod
                                If i = tsDateDay Then
                                    unitList.Add(tsUnit)
                                Else
                                    unitList.Add(0)
                                End If
                            Next
                            tsLine.NumberOfUnits = unitList

                            ' Each row becomes its own line even when rows share an earnings rate,
                            ' so two rows on different days give two lines.
                            GetTimesheetLines.Add(tsLine)
                        Else
                            Throw New Exception(tsIDString & "Timesheet Date " & tsDate.ToString & " is not within the current pay period '" & PayPeriodStartDate.ToString("dd/MM/yyyy") & "-" & PayPeriodEndDate.ToString("dd/MM/yyyy") & "' in Xero.")
                        End If
                    Next
                    ' The period dates are set after the lines are added, and they overwrite the
                    ' dates of any fetched timesheet with the same computed values.
                    tsXero.TimesheetLines.AddRange(GetTimesheetLines)
                    tsXero.StartDate = PayPeriodStartDate
                    tsXero.EndDate = PayPeriodEndDate
                    tsXero.Status = Xero.NetStandard.OAuth2.Model.PayrollAu.TimesheetStatus.DRAFT

                    Dim timesheet As New List(Of Xero.NetStandard.OAuth2.Model.PayrollAu.Timesheet)
                    timesheet.Add(tsXero)

                    If AddTimesheet Then
                        ' The update sends the existing TimesheetID together with the whole merged
                        ' timesheet, including its earlier lines and the new ones.
                        Await clsX.UpdateTimesheet(tsXero.TimesheetID, timesheet, 3)
                    Else
                        Await clsX.ImportTimesheet(timesheet, 3)
                    End If
                    ts = Nothing
                End If

            Catch ex1 As ApiException
                ' Only the message of the Xero API error is kept in the new exception.
                Throw New Exception(ex1.Message)

            Catch ex As Exception

                Throw ex

            End Try
        End If

        Return msg
    End Function


End Module
