' Stand-in for Xero.NetStandard.OAuth2.Model.PayrollAu (Xero payroll AU API records): plain classes with the Xero API JSON names, stored by the stand-in API as JSON files.

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace Xero.NetStandard.OAuth2.Model.PayrollAu

    <JsonConverter(GetType(StringEnumConverter))>
    Public Enum CalendarType
        WEEKLY = 1
        FORTNIGHTLY
        FOURWEEKLY
        MONTHLY
        TWICEMONTHLY
        QUARTERLY
    End Enum

    <JsonConverter(GetType(StringEnumConverter))>
    Public Enum TimesheetStatus
        DRAFT = 1
        PROCESSED
        APPROVED
        REJECTED
        REQUESTED
    End Enum

    Public Class Employee
        Public Property EmployeeID As Guid?
        Public Property FirstName As String
        Public Property LastName As String
        Public Property PayrollCalendarID As Guid?
    End Class

    Public Class Employees
        <JsonProperty("Employees")>
        Public Property _Employees As List(Of Employee)
    End Class

    Public Class EarningsRate
        Public Property EarningsRateID As Guid?
        Public Property Name As String
    End Class

    ''' <summary>All pay items of the organisation (one object).</summary>
    Public Class PayItem
        ''' <summary>
        ''' Only earnings rates are kept; the real PayItem also carries deduction, leave and
        ''' reimbursement types, which this stub does not have.
        ''' </summary>
        Public Property EarningsRates As List(Of EarningsRate)
    End Class

    Public Class PayItems
        <JsonProperty("PayItems")>
        Public Property _PayItems As PayItem
    End Class

    Public Class PayrollCalendar
        Public Property PayrollCalendarID As Guid?
        Public Property Name As String
        Public Property CalendarType As CalendarType?
        Public Property StartDate As DateTime?
    End Class

    Public Class PayrollCalendars
        <JsonProperty("PayrollCalendars")>
        Public Property _PayrollCalendars As List(Of PayrollCalendar)
    End Class

    Public Class PayRun
        Public Property PayRunID As Guid?
        Public Property PayrollCalendarID As Guid?
        Public Property PayRunPeriodStartDate As DateTime?
        Public Property PayRunPeriodEndDate As DateTime?
        ''' <summary>
        ''' A plain string in this stub, whereas the real class types the pay run status as an enum.
        ''' </summary>
        Public Property PayRunStatus As String
    End Class

    Public Class PayRuns
        <JsonProperty("PayRuns")>
        Public Property _PayRuns As List(Of PayRun)
    End Class

    Public Class Timesheet
        Public Property TimesheetID As Guid?
        Public Property EmployeeID As Guid?
        Public Property StartDate As DateTime?
        Public Property EndDate As DateTime?
        Public Property Status As TimesheetStatus?
        Public Property TimesheetLines As List(Of TimesheetLine)

        Public Sub New()
            TimesheetLines = New List(Of TimesheetLine)
        End Sub
    End Class

    Public Class TimesheetLine
        Public Property EarningsRateID As Guid?
        Public Property TrackingItemID As Guid?
        Public Property NumberOfUnits As List(Of Double)
    End Class

    Public Class Timesheets
        <JsonProperty("Timesheets")>
        Public Property _Timesheets As List(Of Timesheet)
    End Class

End Namespace
