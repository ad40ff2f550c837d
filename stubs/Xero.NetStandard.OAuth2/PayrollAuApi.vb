' Stand-in for Xero.NetStandard.OAuth2.Api.PayrollAuApi (Xero payroll AU API): reads and writes the tenant's organisation folder (<XERO_STANDIN_DIR>/<org>/<Entity>.json), filtering by the where text.

Imports System.Threading.Tasks
Imports Newtonsoft.Json.Linq
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Model.PayrollAu
Imports StandIn.XeroOAuth2
Imports StandIn.XeroStore

Namespace Xero.NetStandard.OAuth2.Api

    ''' <summary>Payroll AU calls; each checks the access token (401) and the tenant (404) first.</summary>
    Public Class PayrollAuApi

        ''' <summary>
        ''' In these list calls ifModifiedSince is ignored, so every record passing the where filter
        ''' comes back; the real API sends it as the If-Modified-Since header and returns only
        ''' records changed after that time.
        ''' </summary>
        Public Function GetEmployeesAsync(accessToken As String, xeroTenantId As String, Optional ifModifiedSince As DateTime? = Nothing, Optional where As String = Nothing) As Task(Of Employees)
            Return clsTasks.Run(Function() New Employees With {._Employees = Query(Of Employee)(accessToken, xeroTenantId, "Employees", where)})
        End Function

        Public Function GetTimesheetsAsync(accessToken As String, xeroTenantId As String, Optional ifModifiedSince As DateTime? = Nothing, Optional where As String = Nothing) As Task(Of Timesheets)
            Return clsTasks.Run(Function() New Timesheets With {._Timesheets = Query(Of Timesheet)(accessToken, xeroTenantId, "Timesheets", where)})
        End Function

        Public Function GetPayRunsAsync(accessToken As String, xeroTenantId As String, Optional ifModifiedSince As DateTime? = Nothing, Optional where As String = Nothing) As Task(Of PayRuns)
            Return clsTasks.Run(Function() New PayRuns With {._PayRuns = Query(Of PayRun)(accessToken, xeroTenantId, "PayRuns", where)})
        End Function

        ''' <summary>The calendar with this id (an empty list when there is none).</summary>
        Public Function GetPayrollCalendarAsync(accessToken As String, xeroTenantId As String, payrollCalendarID As Guid) As Task(Of PayrollCalendars)
            Return clsTasks.Run(
                Function()
                    Dim strOrgDir = clsTokenStore.Open(accessToken, xeroTenantId)
                    Dim lstCals = clsStore.ReadArray(strOrgDir, "PayrollCalendars").OfType(Of JObject)().
                        Where(Function(c) HasGuid(c, "PayrollCalendarID", payrollCalendarID)).
                        Select(Function(c) ToModel(Of PayrollCalendar)(c)).ToList()
                    Return New PayrollCalendars With {._PayrollCalendars = lstCals}
                End Function)
        End Function

        ''' <summary>All pay items (PayItems.json, one object); empty lists when the file is missing.</summary>
        Public Function GetPayItemsAsync(accessToken As String, xeroTenantId As String) As Task(Of PayItems)
            Return clsTasks.Run(
                Function()
                    Dim strOrgDir = clsTokenStore.Open(accessToken, xeroTenantId)
                    Dim objRec = clsStore.ReadObject(strOrgDir, "PayItems")
                    Dim objItem As PayItem = If(objRec Is Nothing, New PayItem, ToModel(Of PayItem)(objRec))
                    If objItem.EarningsRates Is Nothing Then objItem.EarningsRates = New List(Of EarningsRate)
                    Return New PayItems With {._PayItems = objItem}
                End Function)
        End Function

        ''' <summary>Stores new timesheets with fresh ids (400 when the employee is unknown).</summary>
        Public Function CreateTimesheetAsync(accessToken As String, xeroTenantId As String, timesheet As List(Of Timesheet)) As Task(Of Timesheets)
            Return clsTasks.Run(
                Function()
                    Dim strOrgDir = clsTokenStore.Open(accessToken, xeroTenantId)
                    If timesheet Is Nothing OrElse timesheet.Count = 0 Then
                        Throw New ApiException(400, "A validation exception occurred: no Timesheets were given.")
                    End If
                    Dim lstNew As New List(Of JObject)
                    For Each objTs In timesheet
                        CheckTimesheet(strOrgDir, objTs)
                        Dim objRec = ToJObject(objTs)
                        objRec.Remove("TimesheetID")
                        If objRec("Status") Is Nothing Then objRec("Status") = "DRAFT"
                        objRec.AddFirst(New JProperty("TimesheetID", Guid.NewGuid().ToString()))
                        lstNew.Add(objRec)
                    Next
                    clsStore.Modify(strOrgDir, "Timesheets", Sub(arr)
                                                                 For Each objRec In lstNew
                                                                     arr.Add(objRec)
                                                                 Next
                                                             End Sub)
                    Return New Timesheets With {._Timesheets = lstNew.Select(Function(r) ToModel(Of Timesheet)(r)).ToList()}
                End Function)
        End Function

        ''' <summary>Replaces the stored timesheet with this id by the (first) one given (404 when unknown).</summary>
        Public Function UpdateTimesheetAsync(accessToken As String, xeroTenantId As String, timesheetID As Guid, timesheet As List(Of Timesheet)) As Task(Of Timesheets)
            Return clsTasks.Run(
                Function()
                    Dim strOrgDir = clsTokenStore.Open(accessToken, xeroTenantId)
                    If timesheet Is Nothing OrElse timesheet.Count = 0 Then
                        Throw New ApiException(400, "A validation exception occurred: no Timesheet was given.")
                    End If
                    CheckTimesheet(strOrgDir, timesheet(0))
                    Dim objRec = ToJObject(timesheet(0))
                    objRec.Remove("TimesheetID")
                    objRec.AddFirst(New JProperty("TimesheetID", timesheetID.ToString()))
                    clsStore.Modify(strOrgDir, "Timesheets",
                        Sub(arr)
                            Dim objOld = arr.OfType(Of JObject)().FirstOrDefault(Function(t) HasGuid(t, "TimesheetID", timesheetID))
                            If objOld Is Nothing Then
                                Throw New ApiException(404, "The timesheet '" & timesheetID.ToString() & "' was not found.")
                            End If
                            objOld.Replace(objRec)
                        End Sub)
                    Return New Timesheets With {._Timesheets = New List(Of Timesheet) From {ToModel(Of Timesheet)(objRec)}}
                End Function)
        End Function

        '----------------------------------------------------------------------------------------------

        Private Function Query(Of T)(strAccessToken As String, strTenantId As String, strEntity As String, strWhere As String) As List(Of T)
            Dim strOrgDir = clsTokenStore.Open(strAccessToken, strTenantId)
            Return clsTenants.Query(Of T)(strOrgDir, strEntity, strWhere)
        End Function

        Private Sub CheckTimesheet(strOrgDir As String, objTs As Timesheet)
            If objTs Is Nothing OrElse Not objTs.EmployeeID.HasValue Then
                Throw New ApiException(400, "A validation exception occurred: a timesheet must have an EmployeeID.")
            End If
            If Not objTs.StartDate.HasValue OrElse Not objTs.EndDate.HasValue Then
                Throw New ApiException(400, "A validation exception occurred: a timesheet must have a StartDate and an EndDate.")
            End If
            If Not clsStore.ReadArray(strOrgDir, "Employees").OfType(Of JObject)().Any(Function(e) HasGuid(e, "EmployeeID", objTs.EmployeeID.Value)) Then
                Throw New ApiException(400, "A validation exception occurred: the employee '" & objTs.EmployeeID.Value.ToString() & "' does not exist.")
            End If
        End Sub

    End Class

End Namespace
