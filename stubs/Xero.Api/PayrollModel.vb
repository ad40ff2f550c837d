' Stand-in for Xero.Api (older Xero OAuth 1.0 library): the Australian payroll model classes the program builds and reads; StandIn.XeroApi.Mapper maps them to the shared JSON store.

Namespace Xero.Api.Payroll.Common.Model

    ''' <summary>Units per day of a timesheet line (a JSON array of numbers in the store).</summary>
    Public Class NumberOfUnits
        Inherits List(Of Decimal)
    End Class

End Namespace

Namespace Xero.Api.Payroll.Australia.Model

    ''' <summary>A payroll employee. Store: Employees.json.</summary>
    Public Class Employee
        Public Property Id As Guid
        Public Property FirstName As String
        Public Property LastName As String
        Public Property PayrollCalendarID As Guid?
    End Class

    ''' <summary>A timesheet. Store: Timesheets.json.</summary>
    Public Class Timesheet
        Public Property Id As Guid
        Public Property EmployeeId As Guid
        Public Property StartDate As Date
        Public Property EndDate As Date
        Public Property Status As Global.Xero.Api.Payroll.Australia.Model.Status.TimesheetStatus
        Public Property TimesheetLines As List(Of TimesheetLine)
    End Class

    ''' <summary>A timesheet line: earnings rate and units per day.</summary>
    Public Class TimesheetLine
        Public Property EarningsRateId As Guid
        Public Property NumberOfUnits As Global.Xero.Api.Payroll.Common.Model.NumberOfUnits
    End Class

    ''' <summary>The pay items (PayItems.json, one object).</summary>
    Public Class PayItems
        Public Property EarningsRates As New List(Of EarningsRate)
    End Class

    ''' <summary>An earnings rate.</summary>
    Public Class EarningsRate
        Public Property Id As Guid
        Public Property Name As String
    End Class

    ''' <summary>A payroll calendar. Store: PayrollCalendars.json.</summary>
    Public Class PayrollCalendar
        Public Property Id As Guid
        Public Property Name As String
        Public Property CalendarType As Global.Xero.Api.Payroll.Australia.Model.Types.CalendarType
        Public Property StartDate As Date?
    End Class

End Namespace

Namespace Xero.Api.Payroll.Australia.Model.Types

    ''' <summary>Store strings: WEEKLY, FORTNIGHTLY, FOURWEEKLY, MONTHLY, QUARTERLY, TWICEMONTHLY (= SemiMonthly).</summary>
    Public Enum CalendarType
        Weekly
        Fortnightly
        FourWeekly
        Monthly
        Quarterly
        SemiMonthly
    End Enum

End Namespace

Namespace Xero.Api.Payroll.Australia.Model.Status

    Public Enum TimesheetStatus
        Draft
        Processed
        Approved
    End Enum

End Namespace
