' Sends the rows of a DataSet to Xero as one of three documents: an accounts-payable invoice or
' credit note, a payroll timesheet, or a posted manual journal. Each function creates its own
' clsXero and reads only the first table. Header fields come from the first row, and each row
' becomes one line. Referenced Xero records (supplier, item, tax rate, employee, calendar,
' earnings rate) are checked while the lines are built, and the function throws at the first
' missing one before the document is sent. Only the final import or update call writes the
' document, except that missing Contract tracking options are created as rows are read. Errors
' reach the caller only as exceptions, because every function returns an empty string.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Net.Http
Imports System.ServiceProcess
Imports CefSharp
Imports CefSharp.WinForms
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports Newtonsoft.Json
Imports Xero.Api.Core
Imports Xero.Api.Core.Model
Imports Xero.Api.Core.Model.Types
Imports Xero.Api.Example.Applications.Application.Public
Imports Xero.Api.Example.Applications.Application.Public.Models
Imports Xero.Api.Example.Applications.Storage
Imports Xero.Api.Infrastructure.Exceptions
Imports Xero.Api.Infrastructure.Model
Imports Xero.Api.Payroll.Australia.Model
Imports Xero.Api.Payroll.Australia.Model.Types
Imports Contact = Xero.Api.Core.Model.Contact

Partial Module mdlStartup

    ''' <summary>
    '''   Save Xero Purchase Invoice (or Credit Note when the total value is negative).
    '''   Items, tracking options and tax rates already fetched are kept in local lists and reused before querying the API again.
    ''' </summary>
    ''' <param name="ds">DataSet from BrivoRix</param>
    ''' <returns>Empty string</returns>
    Private Function SaveXeroPurchaseInvoice(ds As DataSet) As String
        ' The return value is never changed, so callers always get an empty string. Success is the
        ' absence of an exception, and a Nothing DataSet does nothing.
        Dim strRtn As String = ""
        If Not ds Is Nothing Then
            Try
                ' A new clsXero is made on each call, and every lookup and import below goes
                ' through it.
                Dim MyXero As New clsXero() ' Purchase Invoice

                Dim blnIsInvoice As Boolean = False
                ' These three lists act as per-call caches. A code seen on an earlier row is found
                ' here without another API call, and the lists are discarded when the function
                ' returns.
                Dim colXeroItems As List(Of Xero.Api.Core.Model.Item) = New List(Of Xero.Api.Core.Model.Item)
                Dim colOptions As List(Of Xero.Api.Core.Model.Option) = New List(Of Xero.Api.Core.Model.Option)
                Dim colTaxRate As List(Of Xero.Api.Core.Model.TaxRate) = New List(Of Xero.Api.Core.Model.TaxRate)

                '  Contract Option
                Dim ContractTrackingCategory As TrackingCategory = MyXero.GetTrackingCategoryByName("Contract")
                ' The Contract category must exist even if no row has a Contract value, because it
                ' is checked before the table is read.
                If ContractTrackingCategory Is Nothing Then
                    Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")
                End If


                ' Get the Header
                Dim myTable As DataTable = ds.Tables(0)
                ' An empty table sends nothing and still returns an empty string.
                If myTable.Rows.Count > 0 Then

                    ' The sign of the summed Value column picks the document type. For example,
                    ' rows of -100 and 20 total -80, which gives a credit note.
                    Dim dcAmount As Decimal = Decimal.Zero
                    For Each myRow As DataRow In myTable.Rows
                        dcAmount += Decimal.Parse(myRow("Value"))
                    Next ' myRow
                    ' The variable is left untyped so the same property assignments below work on
                    ' either an Invoice or a CreditNote through late binding.
                    Dim myDocument

                    ' A total of exactly zero counts as an invoice.
                    If dcAmount >= Decimal.Zero Then
                        myDocument = New Invoice()
                        blnIsInvoice = True
                    Else
                        myDocument = New CreditNote()
                        blnIsInvoice = False
                    End If

                    Dim myRowHeader As DataRow = myTable.Rows(0)
                    ' All header values come from the first row only. Spaces are stripped from the
                    ' number, so "INV 001" becomes "INV001".
                    Dim myDocNumber As String = myRowHeader("InvoiceName").ToString().Replace(" ", "")
                    Dim mySupplier As String = myRowHeader("Supplier").ToString()

                    myDocument.Number = myDocNumber

                    ' The supplier is matched by name. A missing supplier throws before any line
                    ' is built.
                    Dim SupplierContact As Contact = MyXero.GetContactByName(mySupplier)
                    If SupplierContact Is Nothing Then
                        Throw New Exception("Supplier '" & mySupplier & "' does not exist in Xero")
                    End If
                    myDocument.Contact = SupplierContact
                    myDocument.Date = Date.Parse(myRowHeader("InvoiceDate"))
                    ' DueDate and SupplierReference are optional columns, and the fields stay
                    ' unset when a column is absent.
                    If myTable.Columns.Contains("DueDate") Then
                        myDocument.DueDate = Date.Parse(myRowHeader("DueDate"))
                    End If
                    If myTable.Columns.Contains("SupplierReference") Then
                        myDocument.Reference = myRowHeader("SupplierReference").ToString()
                    End If
                    Dim colLineItems As List(Of LineItem) = New List(Of LineItem)()
                    ' Each row becomes one line item. A throw on any row abandons the whole
                    ' document, since the import only happens after the loop.
                    For Each myRow As DataRow In myTable.Rows
                        Dim newLineItem As LineItem = New LineItem()
                        newLineItem.Quantity = Decimal.Parse(myRow("Quantity"))

                        Dim strItemCode As String = myRow("LineType")
                        ' The item is looked up in the local cache by Code first. Only a miss
                        ' calls the API, and the result is cached for later rows.
                        Dim MyItem As Item = colXeroItems.Where(Function(i) i.Code = strItemCode).FirstOrDefault()
                        If MyItem Is Nothing Then
                            MyItem = MyXero.GetItemsByCode(strItemCode)
                            If MyItem Is Nothing Then
                                Throw New Exception("Item Code '" & strItemCode & "' does not exist in Xero.")
                            End If
                            colXeroItems.Add(MyItem)
                        End If
                        ' The row's LineType value is used as the item code. The account code is
                        ' taken from the item's purchase details, not from the row.
                        newLineItem.ItemCode = strItemCode
                        If myTable.Columns.Contains("ItemDescription") Then
                            newLineItem.Description = myRow("ItemDescription") & ""
                            If newLineItem.Description.Trim.Length = 0 Then
                                newLineItem.Description = myRow("ItemName") & ""
                            End If
                        Else
                            newLineItem.Description = myRow("ItemName") & ""
                        End If
                        newLineItem.AccountCode = MyItem.PurchaseDetails.AccountCode

                        ' 20220223 Need to also calculate Unit Price because Xero subsequently recalculates Line Amount based on Quantity multiplied by Unit Price.

                        newLineItem.LineAmount = Decimal.Parse(myRow("Value"))
                        ' Credit note lines are sign-flipped so the document carries positive
                        ' amounts. The rows -100 and 20 become lines of 100 and -20. The unit
                        ' price below uses the flipped amount.
                        If Not blnIsInvoice Then
                            newLineItem.LineAmount = -newLineItem.LineAmount
                        End If
                        Dim decDiscountValue As Decimal = Decimal.Zero
                        ' DiscountValue is read as a percentage. It is stored as the line's
                        ' discount rate and also feeds the unit price calculation.
                        If myTable.Columns.Contains("DiscountValue") Then
                            decDiscountValue = Decimal.Parse(myRow("DiscountValue"))
                            newLineItem.DiscountRate = decDiscountValue
                        End If
                        ' Unit price is grossed up by the discount percentage so that Xero's own
                        ' Quantity × UnitAmount less discount comes back to the line value. For
                        ' example, Value 90, DiscountValue 10 and Quantity 2 give 90 / 0.9 / 2 =
                        ' 50. A zero quantity or a discount of 100 leaves the unit price unset.
                        If newLineItem.Quantity <> 0 AndAlso decDiscountValue <> 100 Then
                            newLineItem.UnitAmount = (newLineItem.LineAmount / ((100 - decDiscountValue) / 100)) / newLineItem.Quantity
                        End If

                        ' Contract is an optional column, and a blank cell leaves the line without
                        ' tracking.
                        If myTable.Columns.Contains("Contract") Then
                            Dim strContract As String = (myRow("Contract") & "")
                            If strContract.Trim.Length > 0 Then
                                ' Tracking Category Option is actually the Project Code.
                                Dim MyOption As [Option] = colOptions.Where(Function(i) i.Name = strContract).FirstOrDefault()
                                ' The option is found in the cache by name, then through the
                                ' category in Xero, and is created in Xero if still absent.
                                ' Options created here remain in Xero even if a later row throws.
                                If MyOption Is Nothing Then
                                    MyOption = MyXero.GetTrackingOptionByCategory(ContractTrackingCategory, strContract)
                                    If MyOption Is Nothing Then
                                        ' Create Tracking Option
                                        MyOption = MyXero.ImportTrackingOption(ContractTrackingCategory, strContract)
                                    End If
                                    colOptions.Add(MyOption)
                                End If
                                ' Tracking refers to the category and option by name, not by ID.
                                Dim MyItemTracking As ItemTracking = New ItemTracking()
                                Dim MyItemTrackingCategory As ItemTrackingCategory = New ItemTrackingCategory()
                                MyItemTrackingCategory.Name = ContractTrackingCategory.Name
                                MyItemTrackingCategory.[Option] = MyOption.Name
                                MyItemTracking.Add(MyItemTrackingCategory)
                                newLineItem.Tracking = MyItemTracking
                            End If
                        End If
                        ' A TaxCode is required on every line. A missing column or a blank cell
                        ' throws. The code is matched against tax rate names, and the line
                        ' receives that rate's TaxType.
                        If myTable.Columns.Contains("TaxCode") Then
                            Dim MyTaxCodeLink As New TaxCodeLink()
                            Dim strTaxCode As String = (myRow("TaxCode") & "")
                            strTaxCode = strTaxCode.Trim
                            If strTaxCode.Length > 0 Then
                                Dim MyTaxRate As TaxRate = colTaxRate.Where(Function(i) i.Name = strTaxCode).FirstOrDefault()
                                If MyTaxRate Is Nothing Then
                                    MyTaxRate = MyXero.GetTaxRateByName(strTaxCode)
                                    If MyTaxRate Is Nothing Then
                                        Throw New Exception("Tax Code '" & strTaxCode & "' does not exist in Xero.")
                                    End If
                                    colTaxRate.Add(MyTaxRate)
                                End If
                                newLineItem.TaxType = MyTaxRate.TaxType
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                            End If

                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If
                        colLineItems.Add(newLineItem)
                    Next ' myRow

                    ' The currency is taken from the supplier contact's default currency, not from
                    ' the DataSet.
                    myDocument.CurrencyCode = SupplierContact.DefaultCurrency

                    myDocument.LineItems = colLineItems
                    myDocument.Type = InvoiceType.AccountsPayable
                    ' With Exclusive amounts, LineAmount excludes tax, and Xero applies tax from
                    ' each line's TaxType. The document is created as Submitted rather than Draft.
                    myDocument.LineAmountTypes = LineAmountType.Exclusive
                    myDocument.Status = Xero.Api.Core.Model.Status.InvoiceStatus.Submitted

                    ' The flag set from the total's sign picks which import call receives the
                    ' untyped document.
                    If blnIsInvoice Then
                        MyXero.ImportInvoice(myDocument)
                    Else
                        MyXero.ImportCreditNote(myDocument)
                    End If

                    myRowHeader = Nothing

                End If

            Catch ex As ValidationException

                ' Each validation error message is appended to the main message, giving text such
                ' as "message - error one - error two".
                Dim myMessage As String = ex.Message
                For Each validationError As ValidationError In ex.ValidationErrors
                    myMessage &= " - " & validationError.Message
                Next
                Throw New Exception(myMessage)
            Catch ex As RateExceededException
                Dim newMessage As String = ""
                ' Any RateLimitProblem other than "Minute" is reported as the daily limit.
                Select Case ex.RateLimitProblem
                    Case "Minute"
                        newMessage = "API Rate Limits - Exceed Minute Limit: 60 calls in a rolling 60 second window"
                    Case Else
                        newMessage = "API Rate Limits - Exceed Daily Limit: 5000 calls in a rolling 24 hour window"
                End Select
                Throw New Exception(newMessage)
            Catch ex As XeroApiException
                ' The inner exception's message is preferred when one exists, because it usually
                ' carries the API's response text.
                Throw New Exception(If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
            Catch ex As Exception
                Throw ex
            End Try
        End If

        Return strRtn
    End Function

    ''' <summary>
    ''' New Timesheet Import.
    ''' </summary>
    ''' <param name="ds">BrivoRix DataSet</param>
    ''' <returns></returns>
    Private Function SaveXeroTimesheet(ds As DataSet) As String
        ' As with the invoice, the empty return value carries no result, and failures surface only
        ' as exceptions.
        Dim strRtn As String = ""

        ' This new timesheet is replaced by the existing one from Xero when one already covers the
        ' period.
        Dim MyTimesheet As Timesheet = New Timesheet()


        If Not ds Is Nothing Then
            Try
                Dim MyXero As New clsXero()


                ' Get the Header
                Dim myTable As DataTable = ds.Tables(0)

                Dim blnIsTimesheetUpdate As Boolean = False

                If myTable.Rows.Count > 0 Then

                    Dim myRowHeader As DataRow = myTable.Rows(0)
                    ' ID is used only to prefix error messages.
                    Dim ID = myRowHeader("ID").ToString()

                    Dim strErrPrefix As String = "Timesheet ID '" & ID & "' - "

                    Dim FirstName As String = ""
                    Dim LastName As String = ""

                    ' Both name columns must be present. If either is missing, both names stay
                    ' empty and are passed to the lookup that way.
                    If myTable.Columns.Contains("FirstName") And myTable.Columns.Contains("LastName") Then
                        FirstName = myRowHeader("FirstName").ToString
                        LastName = myRowHeader("LastName").ToString
                    End If
                    Dim strEmployeeName As String = FirstName & " " & LastName

                    ' The employee is matched on first and last name. The resulting Id is stored
                    ' on the new timesheet.
                    Dim XeroEmployee As Xero.Api.Payroll.Australia.Model.Employee = MyXero.GetPayrollEmployeeByName(FirstName, LastName)
                    If XeroEmployee Is Nothing Then
                        Throw New Exception(strErrPrefix & "There is no employee '" & strEmployeeName & "' in Xero.")
                    Else
                        MyTimesheet.EmployeeId = XeroEmployee.Id
                    End If
                    ' Now you have an employee we must check if the timesheet is in the current pay period
                    ' If so Update the existing timesheet
                    ' if it is outside the pay period or otherwise does not exist create a New Timesheet 

                    'Step 1. Check the Current Pay Period and its dates

                    ' Get Pay Items from Xero
                    Dim XeroPayItems As PayItems = MyXero.GetPayItemsAll()

                    ' GetValueOrDefault turns a missing calendar ID into Guid.Empty, which the
                    ' next line rejects.
                    Dim myGuid As Guid = XeroEmployee.PayrollCalendarID.GetValueOrDefault()
                    If myGuid = Nothing Or myGuid = Guid.Empty Then
                        Throw New Exception(strErrPrefix & "There is no payroll carlendar assigned to employee '" & strEmployeeName & "' in Xero.")
                    End If

                    'Modification made to use the Employees general Payroll Calendar to get the StartDate not a specific PayrollPeriod

                    Dim myPayrollCalendar As PayrollCalendar = MyXero.GetPayrollCalendarByID(myGuid)
                    If myPayrollCalendar Is Nothing Then
                        Throw New Exception(strErrPrefix & "There is no payroll carlendar id '" & myGuid.ToString & "' in Xero.")
                    End If

                    ' The period window is derived from the calendar's StartDate. Reading Value
                    ' throws if the calendar has no start date.
                    Dim datPeriodStart As Date = myPayrollCalendar.StartDate.Value
                    Dim datPeriodEnd As Date

                    ' Period end is inclusive. Weekly adds 6 days, fortnightly 13, four-weekly 27,
                    ' and semi-monthly 14, which gives 15 days, or runs to the month's last day when
                    ' it starts on the 16th. Monthly runs from 1 Mar to 31 Mar.
                    ' Any other calendar type leaves the end at the default date.
                    Select Case myPayrollCalendar.CalendarType
                        Case CalendarType.FortNightly
                            datPeriodEnd = datPeriodStart.AddDays(13)
                        Case CalendarType.FourWeekly
                            datPeriodEnd = datPeriodStart.AddDays(27)
                        Case CalendarType.Monthly
                            datPeriodEnd = datPeriodStart.AddMonths(1)
                            datPeriodEnd = datPeriodEnd.AddDays(-1)
                        Case CalendarType.Quarterly
                            datPeriodEnd = datPeriodStart.AddMonths(3)
                            datPeriodEnd = datPeriodEnd.AddDays(-1)
                        Case CalendarType.SemiMonthly
                            If datPeriodStart.Day = 16 Then
                                datPeriodEnd = New Date(datPeriodStart.Year, datPeriodStart.Month, Date.DaysInMonth(datPeriodStart.Year, datPeriodStart.Month))
                            Else
                                datPeriodEnd = datPeriodStart.AddDays(14)
                            End If
                        Case CalendarType.Weekly
                            datPeriodEnd = datPeriodStart.AddDays(6)
                    End Select
                    'Step 2. Get the Pay Period Dates and check if the timesheet date is within those dates
                    ' Get the timesheet where the timesheet fits within the pay period dates
                    Dim myTimesheet2 As Timesheet = MyXero.GetTimesheetByDateRange(XeroEmployee.Id, datPeriodStart, datPeriodEnd)
                    ' When Xero already has a timesheet for this window, that object is reused and
                    ' later sent through UpdateTimesheet instead of ImportTimesheet.
                    If Not myTimesheet2 Is Nothing Then
                        'it already exists, so we will need to update it
                        MyTimesheet = myTimesheet2
                        blnIsTimesheetUpdate = True
                    End If

                    Dim lstLines As List(Of TimesheetLine) = New List(Of TimesheetLine)()
                    ' Each row becomes its own TimesheetLine, even when two rows share a date and
                    ' an earnings rate.
                    For Each myRow As DataRow In myTable.Rows

                        Dim MyLine As New TimesheetLine()
                        Dim strPayrollCategory As String = ""

                        ' The column check runs inside the loop, so a missing PayrollCategory
                        ' column throws on the first row.
                        If Not myTable.Columns.Contains("PayrollCategory") Then
                            Throw New Exception(strErrPrefix & "There is no Payroll Category for this timesheet in BrivoRix.")
                        Else
                            strPayrollCategory = myRow("PayrollCategory").ToString
                        End If
                        ' Fetch Xero EarningRate object
                        Dim XeroEarningRate As EarningsRate = MyXero.GetEarningsRatesByName(XeroPayItems, strPayrollCategory)
                        If XeroEarningRate Is Nothing Then
                            Throw New Exception(strErrPrefix & "Employee " & strEmployeeName & " has no earning rate '" & strPayrollCategory & "' assigned in Xero.")
                        End If

                        MyLine.EarningsRateId = XeroEarningRate.Id
                        Dim datTimesheetDate As Date = Date.Parse(myRow("TimesheetDate"))


                        ' Because the period end is inclusive, the slot count is this value plus
                        ' one. A fortnight gives 13 here and 14 slots in the loop below.
                        Dim intPeriodMaxUnits As Int32 = (datPeriodEnd - datPeriodStart).TotalDays
                        ' Xero ABA Implementation note: Our implementation is 14 days in a fortnight so if your pay period is 13 days you will need to increase to 14.
                        Dim lstZeroArray As Xero.Api.Payroll.Common.Model.NumberOfUnits = New Xero.Api.Payroll.Common.Model.NumberOfUnits()
                        ' Day offset of this row inside the period. A start of 1 Jul and a
                        ' timesheet date of 3 Jul give index 2, the third slot. A date before the
                        ' start or after the end matches no slot, so the import stops with an
                        ' error.
                        Dim intIndex As Int32 = (datTimesheetDate - datPeriodStart).TotalDays
                        If intIndex < 0 Or intIndex > intPeriodMaxUnits Then
                            Throw New Exception(strErrPrefix & "Timesheet date '" & datTimesheetDate.ToShortDateString() & "' is outside the pay period " & datPeriodStart.ToShortDateString() & " - " & datPeriodEnd.ToShortDateString() & " in Xero.")
                        End If
                        ' Minutes are converted to hours. For example, 90 minutes gives 1.5.
                        Dim decHours As Decimal = Decimal.Parse(myRow("Minutes") / 60)

                        Dim pos As Int32
                        ' Each line gets one entry per day of the period, zero except at this
                        ' row's day. A weekly period, index 2 and 150 minutes give 0, 0, 2.5, 0,
                        ' 0, 0, 0.
                        For pos = 0 To intPeriodMaxUnits
                            If pos = intIndex Then
                                lstZeroArray.Add(decHours)
                            Else
                                lstZeroArray.Add(Decimal.Zero)
                            End If
                        Next
                        MyLine.NumberOfUnits = lstZeroArray
                        lstLines.Add(MyLine)

                    Next

                    ' Assigning the list replaces any lines the fetched timesheet carried, so the
                    ' sent timesheet holds only lines built from this DataSet.
                    MyTimesheet.TimesheetLines = lstLines
                    MyTimesheet.StartDate = datPeriodStart
                    MyTimesheet.EndDate = datPeriodEnd
                    ' Both new and updated timesheets are sent as Draft.
                    MyTimesheet.Status = Xero.Api.Payroll.Australia.Model.Status.TimesheetStatus.Draft


                    ' The choice between update and create was made once, when the timesheet for
                    ' the window was looked up.
                    If blnIsTimesheetUpdate Then
                        MyXero.UpdateTimesheet(MyTimesheet)
                    Else
                        MyXero.ImportTimesheet(MyTimesheet)
                    End If

                    myRowHeader = Nothing

                End If

            Catch ex As ValidationException

                ' Validation errors are flattened into one message, in the same way as for the
                ' invoice.
                Dim strMessage As String = ex.Message
                For Each validationError As ValidationError In ex.ValidationErrors
                    strMessage &= " - " & validationError.Message
                Next
                Throw New Exception(strMessage)
            Catch ex As XeroApiException
                ' The inner exception's message is preferred when present.
                Throw New Exception(If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
            Catch ex As Exception

                Throw ex
            End Try
        End If

        Return strRtn
    End Function

    Private Function SaveXeroManualJournal(ds As DataSet) As String
        ' The return value is always empty, and failures surface only as exceptions.
        Dim strRtn As String = ""

        ' The journal is created before the DataSet is checked, but it is only sent when the table
        ' has rows.
        Dim MyManualJournal As ManualJournal = New ManualJournal
        If Not ds Is Nothing Then
            Try
                Dim MyXero As New clsXero()

                ' Validate Tracking Category

                '  Contract Option
                Dim ContractTrackingCategory As TrackingCategory = MyXero.GetTrackingCategoryByName("Contract")
                ' The Contract category must exist even when no row uses the Tracking column.
                If ContractTrackingCategory Is Nothing Then
                    Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")
                End If


                ' Get the Header
                Dim myTable As DataTable = ds.Tables(0)


                ' An empty table sends no journal.
                If myTable.Rows.Count > 0 Then

                    Dim myRowHeader As DataRow = myTable.Rows(0)
                    ' Narration and date are read from the first row only, and the narration is
                    ' trimmed.
                    MyManualJournal.Narration = myRowHeader("Narration").ToString().Trim()
                    MyManualJournal.Date = Date.Parse(myRowHeader("Date"))

                    Dim lstLines As New List(Of Line)
                    ' Each row becomes one journal line, and any throw abandons the whole journal
                    ' before it is sent.
                    For Each myRow As DataRow In myTable.Rows

                        Dim newLineItem As New Line()
                        ' An empty Description cell gives an empty description. CStr fails on a
                        ' null AccountCode, so it must be filled on every row.
                        newLineItem.Description = myRow("Description") & ""
                        newLineItem.AccountCode = CStr(myRow("AccountCode"))

                        ' Tracking is an optional column. Unlike the invoice path there is no
                        ' cache, so every non-blank row queries Xero for the option and creates it
                        ' when it is not found.
                        If myTable.Columns.Contains("Tracking") Then
                            Dim strTrackingOptionCode As String = (myRow("Tracking") & "")
                            If strTrackingOptionCode.Trim.Length > 0 Then
                                ' Tracking Category Option is actually the Project Description.
                                Dim ContractTrackingOption As [Option] = MyXero.GetTrackingOptionByCategory(ContractTrackingCategory, strTrackingOptionCode)
                                If ContractTrackingOption Is Nothing Then
                                    ' Create Tracking Option
                                    ContractTrackingOption = MyXero.ImportTrackingOption(ContractTrackingCategory, strTrackingOptionCode)
                                End If

                                ' As on invoices, tracking refers to the category and option by
                                ' name.
                                Dim MyItemTracking As ItemTracking = New ItemTracking()
                                Dim MyItemTrackingCategory As ItemTrackingCategory = New ItemTrackingCategory()
                                MyItemTrackingCategory.Name = ContractTrackingCategory.Name
                                MyItemTrackingCategory.Option = ContractTrackingOption.Name
                                MyItemTracking.Add(MyItemTrackingCategory)

                                newLineItem.Tracking = MyItemTracking
                            End If
                        End If

                        ' TaxType is required on every line. A missing column or a blank cell
                        ' throws. The value is matched against tax rate names, and a new lookup is
                        ' made for every row.
                        If myTable.Columns.Contains("TaxType") Then

                            Dim MyTaxCodeLink As New TaxCodeLink()
                            Dim strTaxCode As String = (myRow("TaxType") & "")
                            strTaxCode = strTaxCode.Trim
                            If strTaxCode.Length > 0 Then
                                Dim MyTaxRate As TaxRate = MyXero.GetTaxRateByName(strTaxCode)
                                If MyTaxRate Is Nothing Then
                                    Throw New Exception("Tax Code '" & strTaxCode & "' does not exist in Xero.")
                                End If
                                newLineItem.TaxType = MyTaxRate.TaxType
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                            End If

                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If

                        ' TaxAmount and LineAmount are passed on with their sign unchanged. A
                        ' blank or non-numeric cell makes Decimal.Parse throw.
                        newLineItem.TaxAmount = Decimal.Parse(myRow("TaxAmount"))


                        newLineItem.Amount = Decimal.Parse(myRow("LineAmount"))


                        lstLines.Add(newLineItem)

                    Next ' myRow
                    MyManualJournal.Lines = lstLines

                    ' Amounts are sent as tax-exclusive, and the journal is created as Posted
                    ' rather than Draft.
                    MyManualJournal.LineAmountTypes = LineAmountType.Exclusive
                    MyManualJournal.Status = Xero.Api.Core.Model.Status.ManualJournalStatus.Posted

                    ' This single call writes the journal, after every line has been built and
                    ' checked.
                    MyXero.ImportManualJournal(MyManualJournal)
                    myRowHeader = Nothing

                End If

            Catch ex As ValidationException

                ' Validation errors are flattened into one message, in the same way as for the
                ' other two documents.
                Dim myMessage As String = ex.Message
                For Each validationError As ValidationError In ex.ValidationErrors
                    myMessage &= " - " & validationError.Message
                Next
                Throw New Exception(myMessage)
            Catch ex As XeroApiException
                ' The inner exception's message is preferred when one exists.
                Throw New Exception(If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
            Catch ex As Exception

                Throw ex
            End Try
        End If

        ' The journal path also always returns an empty string.
        Return strRtn
    End Function

End Module
