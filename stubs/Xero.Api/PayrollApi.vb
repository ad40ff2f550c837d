' Stand-in for Xero.Api (older Xero OAuth 1.0 library): AustralianPayroll and its endpoints (employees, timesheets, payroll calendars, pay items) on the organisation folder XERO_STANDIN_DIR/<consumer key>.
Imports Newtonsoft.Json.Linq
Imports StandIn.XeroApi
Imports StandIn.XeroStore
Imports Xero.Api.Core.Endpoints
Imports Xero.Api.Infrastructure.Exceptions
Imports Xero.Api.Infrastructure.Interfaces
Imports Xero.Api.Infrastructure.RateLimiter
Imports Xero.Api.Payroll.Australia.Endpoints
Imports Xero.Api.Payroll.Australia.Model

Namespace Xero.Api.Payroll

    ''' <summary>The Australian payroll API of one organisation: the folder whose name is the consumer key.</summary>
    Public Class AustralianPayroll

        Private ReadOnly m_objStore As OrgStore

        Public Sub New(baseUri As String, auth As IAuthenticator, consumer As IConsumer, user As IUser,
                       readMapper As IJsonObjectMapper, writeMapper As IXmlObjectMapper, rateLimiter As IRateLimiter)
            ' A malformed base URL fails here, as the library's own Uri handling does; the organisation is looked up on the first call.
            Dim objUri As New Uri(baseUri)
            m_objStore = New OrgStore(If(consumer Is Nothing, Nothing, consumer.ConsumerKey))
        End Sub

        Public ReadOnly Property Employees As EmployeesEndpoint
            Get
                Return New EmployeesEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property PayItems As PayItemsEndpoint
            Get
                Return New PayItemsEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property PayrollCalendars As PayrollCalendarsEndpoint
            Get
                Return New PayrollCalendarsEndpoint(m_objStore)
            End Get
        End Property

        Public ReadOnly Property Timesheets As TimesheetsEndpoint
            Get
                Return New TimesheetsEndpoint(m_objStore)
            End Get
        End Property

    End Class

End Namespace

Namespace Xero.Api.Payroll.Australia.Endpoints

    Public Class EmployeesEndpoint
        Inherits XeroReadEndpoint(Of EmployeesEndpoint, Employee)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "Employees", "EmployeeID", AddressOf Mapper.EmployeeFromJson)
        End Sub
    End Class

    Public Class PayrollCalendarsEndpoint
        Inherits XeroReadEndpoint(Of PayrollCalendarsEndpoint, PayrollCalendar)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "PayrollCalendars", "PayrollCalendarID", AddressOf Mapper.PayrollCalendarFromJson)
        End Sub
    End Class

    ''' <summary>PayItems.json holds one object, so Find() gives one PayItems (none when the file is missing).</summary>
    Public Class PayItemsEndpoint
        Inherits XeroReadEndpoint(Of PayItemsEndpoint, PayItems)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "PayItems", Nothing, AddressOf Mapper.PayItemsFromJson)
        End Sub

        Friend Overrides Function Records() As IEnumerable(Of JObject)
            Dim objRecord As JObject = m_objStore.ReadObject("PayItems")
            If objRecord Is Nothing Then Return New List(Of JObject)()
            Return New List(Of JObject) From {objRecord}
        End Function
    End Class

    Public Class TimesheetsEndpoint
        Inherits XeroReadEndpoint(Of TimesheetsEndpoint, Timesheet)
        Friend Sub New(objStore As OrgStore)
            MyBase.New(objStore, "Timesheets", "TimesheetID", AddressOf Mapper.TimesheetFromJson)
        End Sub

        ''' <summary>Stores a new timesheet (fresh TimesheetID) and returns it; ValidationException when the employee does not exist.</summary>
        Public Function Create(item As Timesheet) As Timesheet
            Dim blnKnown As Boolean = m_objStore.ReadList("Employees").OfType(Of JObject)().Any(Function(e) GuidOf(e, "EmployeeID").Equals(item.EmployeeId))
            If Not blnKnown Then
                Throw New ValidationException({New Global.Xero.Api.Infrastructure.Model.ValidationError With {.Message = "The employee '" & item.EmployeeId.ToString() & "' does not exist."}})
            End If
            Dim objRecord As New JObject
            Put(objRecord, "TimesheetID", Guid.NewGuid())
            Mapper.TimesheetToJson(item, objRecord)
            m_objStore.Modify("Timesheets", Sub(colRecords) colRecords.Add(objRecord))
            Return Mapper.TimesheetFromJson(objRecord)
        End Function

        ''' <summary>Replaces the stored timesheet's employee, dates, status and lines (found by Id) and returns it.</summary>
        Public Function Update(item As Timesheet) As Timesheet
            Dim objRecord As JObject = Nothing
            m_objStore.Modify("Timesheets",
                Sub(colRecords)
                    objRecord = colRecords.OfType(Of JObject)().FirstOrDefault(Function(r) GuidOf(r, "TimesheetID").Equals(item.Id))
                    If objRecord Is Nothing Then
                        Throw New XeroApiException("NotFound", New Exception("The timesheet '" & item.Id.ToString() & "' does not exist."))
                    End If
                    Mapper.TimesheetToJson(item, objRecord)
                End Sub)
            Return Mapper.TimesheetFromJson(objRecord)
        End Function
    End Class

End Namespace
