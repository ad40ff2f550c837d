' Converts a DataSet of exported rows into MYOB AccountRight records and posts them, either as one
' service purchase order or as one payroll timesheet. Both functions read header values from the
' first row of the first table and build one MYOB line per row. Each supplier, account, job, tax
' code, employee, customer or payroll category named in the data is resolved by a lookup helper,
' and the UID of the first match is put into the matching SDK link object. Any lookup that returns
' no items aborts the whole save with a descriptive exception, so nothing is posted. SDK
' validation and communication exceptions are rethrown as plain exceptions carrying a single
' message.
Imports System.Reflection
Imports System.Xml.Serialization


Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports Newtonsoft.Json

Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Configuration
Imports System.Data.SqlClient

Partial Module mdlStartup

#Region "MYOB"

#Region "Purchase"

    ''' <summary>
    ''' Builds and inserts one service purchase order from ds, with one line per row. It returns an
    ''' empty string when it finishes. Failures surface only as exceptions, and a null DataSet or an
    ''' empty first table posts nothing.
    ''' </summary>
    Private Function SaveServicePurchaseOrder(ByVal ds As DataSet) As String
        Dim strerr As String = ""
        Dim maPurchaseOrder As New Purchase.ServicePurchaseOrder
        If Not ds Is Nothing Then
            Try
                Dim dataT As DataTable = ds.Tables(0)
                If dataT.Rows.Count > 0 Then
                    Dim dataR As DataRow = dataT.Rows(0)

                    ' Spaces are removed before the length check, so "PO 123 45" becomes "PO12345"
                    ' (7 characters) and passes. Anything longer than 8 characters is rejected
                    ' before any MYOB lookup runs.
                    Dim purchaseNo As String = dataR("InvoiceName").ToString().Replace(" ", "")
                    If purchaseNo.Length > 8 Then
                        Throw New Exception("Purchase Order '" & purchaseNo & "' has more than 8 digits. Please correct it.")
                    End If
                    Dim supplier As String = dataR("Supplier").ToString()

                    maPurchaseOrder.Number = purchaseNo
                    ' The supplier is matched on the first row only, and the first match in the
                    ' returned page is used.
                    Dim pgSupplier As PagedCollection(Of Contact.Supplier) = GetSupplierList(supplier)
                    If pgSupplier.Items.Count = 0 Then
                        Throw New Exception("Supplier '" & supplier & "' does not exist in MyOb")
                    End If
                    Dim maSupplier As Contact.Supplier = pgSupplier.Items(0)
                    Dim maSupplierLink As New Contact.SupplierLink
                    maSupplierLink.UID = maSupplier.UID
                    maPurchaseOrder.Supplier = maSupplierLink

                    ' The order date is parsed from the first row's InvoiceDate with Date.Parse,
                    ' so an unparseable value throws before any line is built.
                    maPurchaseOrder.Date = Date.Parse(dataR("InvoiceDate"))
                    If dataT.Columns.Contains("SupplierReference") Then
                        maPurchaseOrder.SupplierInvoiceNumber = dataR("SupplierReference").ToString()
                    End If

                    Dim address As String = ""
                    ' Only the columns that exist are appended, each followed by CRLF. With Line1
                    ' and Line2 present, the result is "line1\r\nline2\r\n", and with none present
                    ' it stays "".
                    For Each columnName As String In {"SupplierBillingAddressLine1", "SupplierBillingAddressLine2", "SupplierBillingAddressLine3", "SupplierBillingAddressLine4"}
                        If dataT.Columns.Contains(columnName) Then
                            address &= dataR.Item(columnName) & vbCrLf
                        End If
                    Next
                    maPurchaseOrder.ShipToAddress = address
                    maPurchaseOrder.IsReportable = True
                    Dim lstMaLines As New List(Of Purchase.ServicePurchaseOrderLine)
                    ' Every row, including the first, becomes a line. Rows are validated in order,
                    ' and the first row that fails stops the whole order.
                    For Each dataRowp As DataRow In dataT.Rows
                        Dim maLine As New Purchase.ServicePurchaseOrderLine
                        Dim acc As String = dataRowp.Item("LineType")

                        ' LineType holds the account identifier passed to the account lookup, and
                        ' each row is resolved separately.
                        Dim pgAcc As PagedCollection(Of GeneralLedger.Account) = GetAccountList(acc)
                        If pgAcc.Items.Count = 0 Then
                            Throw New Exception("Account No '" & acc & "' does not exist in Myob.")
                        End If

                        Dim maAccount As GeneralLedger.Account = pgAcc.Items(0)
                        Dim maAccountLink As New GeneralLedger.AccountLink
                        maAccountLink.UID = maAccount.UID
                        maLine.Account = maAccountLink

                        ' A blank or whitespace-only ItemDescription falls back to ItemName.
                        ' Appending an empty string makes each cell a String before Trim is
                        ' called.
                        If dataT.Columns.Contains("ItemDescription") Then
                            maLine.Description = dataRowp("ItemDescription") & ""
                            If maLine.Description.Trim.Length = 0 Then
                                maLine.Description = dataRowp("ItemName") & ""
                            End If
                        Else
                            maLine.Description = dataRowp("ItemName") & ""
                        End If

                        ' The job link is optional: a missing Contract column or a blank value
                        ' leaves the line without a job, but a non-blank code that is not found
                        ' throws.
                        If dataT.Columns.Contains("Contract") Then
                            Dim job As String = dataRowp("Contract") & ""
                            job = job.Trim
                            If job.Trim().Length > 0 Then
                                Dim pgJob As PagedCollection(Of GeneralLedger.Job) = GetJobList(job)
                                If pgJob.Items.Count = 0 Then
                                    Throw New Exception("Job Code (Contract) '" & job & "' does not exist in Myob.")
                                End If

                                Dim maJob As GeneralLedger.Job = pgJob.Items(0)
                                Dim maJobLink As New GeneralLedger.JobLink
                                maJobLink.UID = maJob.UID
                                maLine.Job = maJobLink
                            End If
                        End If

                        ' Unlike the job, a tax code is required on every line: a missing column,
                        ' a blank value or an unknown code all throw.
                        If dataT.Columns.Contains("TaxCode") Then
                            Dim maTaxCodeLink As New GeneralLedger.TaxCodeLink
                            Dim maTaxCode As String = dataRowp("TaxCode") & ""
                            maTaxCode = maTaxCode.Trim
                            If maTaxCode.Length > 0 Then
                                Dim pgg As PagedCollection(Of GeneralLedger.TaxCode) = GetTaxCodeList(maTaxCode)
                                If pgg.Items.Count = 0 Then
                                    Throw New Exception("Tax Code '" & maTaxCode & "' does not exist in Myob.")
                                End If

                                Dim maTax As GeneralLedger.TaxCode = pgg.Items(0)

                                maTaxCodeLink.UID = maTax.UID
                                maLine.TaxCode = maTaxCodeLink
                            Else
                                Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                            End If
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If
                        ' Value is treated as a tax-inclusive total, because IsTaxInclusive is set
                        ' to True on the order below.
                        maLine.Total = dataRowp("Value")
                        lstMaLines.Add(maLine)
                        ' This is reassigned on every row, so the order's comment ends up holding
                        ' the Notes of the last row.
                        maPurchaseOrder.Comment = dataRowp("Notes")
                    Next
                    maPurchaseOrder.IsTaxInclusive = True


                    ' The order is inserted only after every line has resolved, so a bad row
                    ' leaves nothing half-posted from this call.
                    maPurchaseOrder.Lines = lstMaLines.ToArray()
                    g_maMyob.InsertPurchaseServiceOrder(maPurchaseOrder)
                    dataR = Nothing

                End If

            Catch ex As ApiValidationException
                ' Only the first validation error's message is kept in the rethrown exception.
                Throw New Exception(ex.Errors(0).Message)
            Catch ex As ApiCommunicationException
                Throw New Exception(ex.InnerException.Message)
            Catch ex As Exception
                Throw ex
            End Try
        End If
        Return strerr
    End Function

#End Region

#Region "Timesheet"


    ''' <summary>
    ''' Builds and inserts one timesheet for one employee, with one line per row and a single dated
    ''' entry on each line. Like SaveServicePurchaseOrder, it returns "" on success and reports
    ''' problems only as exceptions.
    ''' </summary>
    Private Function SaveTimesheet(ByVal ds As DataSet) As String
        Dim strerr As String = ""
        Dim maTimesheet As New Payroll.Timesheet
        If Not ds Is Nothing Then
            Try
                Dim dataT As DataTable = ds.Tables(0)
                If dataT.Rows.Count > 0 Then
                    Dim dataR As DataRow = dataT.Rows(0)
                    Dim timesheetNo As String = dataR("ID").ToString()
                    ' This prefix ties messages about the employee and payroll category to the
                    ' timesheet's ID. The job and customer errors below do not use it.
                    Dim tsId As String = "Timesheet ID '" & timesheetNo & "' - "

                    Dim maFirstName As String = ""
                    Dim maLastName As String = ""
                    ' Both name columns must exist for either to be read. Otherwise the employee
                    ' lookup runs with two empty names and, if it finds nothing, reports a name of
                    ' " ".
                    If dataT.Columns.Contains("FirstName") And dataT.Columns.Contains("LastName") Then
                        maFirstName = dataR("FirstName").ToString
                        maLastName = dataR("LastName").ToString
                    End If
                    Dim fullName As String = maFirstName & " " & maLastName
                    ' The employee is resolved once, from the first row, and that employee is used
                    ' for every line.
                    Dim pgEmployee As PagedCollection(Of Contact.Employee) = GetEmployeeList(maFirstName, maLastName)
                    If pgEmployee.Items.Count = 0 Then
                        Throw New Exception(tsId & "There is no employee '" & fullName & "' in Myob.")
                    End If
                    Dim maEmployee As Contact.Employee = pgEmployee.Items(0)

                    Dim maEmployeeLink As New Contact.EmployeeLink
                    maEmployeeLink.UID = maEmployee.UID
                    maTimesheet.Employee = maEmployeeLink

                    ' The employee's payroll-details link is used to fetch the full payroll
                    ' record. Its Wage categories are the only payroll categories a line may use.
                    Dim WageID As Contact.EmployeePayrollDetailsLink = maEmployee.EmployeePayrollDetails
                    Dim pgWage As PagedCollection(Of Contact.EmployeePayrollDetails) = GetEmployeePayrollDetailsList(WageID.UID.ToString)
                    If pgWage.Items.Count = 0 Then
                        Throw New Exception(tsId & "Employee " & fullName & " has no Wage's Payroll in Myob.")
                    End If

                    Dim lstMaTimesheetLine As New List(Of Payroll.TimesheetLine)
                    For Each dataRowp As DataRow In dataT.Rows
                        Dim maTSLine As New Payroll.TimesheetLine
                        Dim Category As String = ""
                        If Not dataT.Columns.Contains("PayrollCategory") Then
                            Throw New Exception(tsId & "There is no Payroll Category for this timesheet in BrivoRix.")
                        End If
                        Category = dataRowp("PayrollCategory").ToString

                        ' Names are compared after trimming and lower-casing, so " Base Hourly "
                        ' matches "base hourly". The first matching category is the one kept.
                        For Each pl As PayrollCategory.PayrollCategoryLink In pgWage.Items(0).Wage.WageCategories
                            If pl.Name.Trim.ToLower = Category.Trim.ToLower Then
                                maTSLine.PayrollCategory = pl
                                Exit For
                            End If
                        Next
                        If maTSLine.PayrollCategory Is Nothing Then
                            Throw New Exception(tsId & "Employee " & fullName & " has no wage's payroll '" & Category & "' assigned in Myob.")
                        End If

                        ' The job link is optional here, just as on purchase lines.
                        If dataT.Columns.Contains("Contract") Then
                            Dim job As String = dataRowp("Contract") & ""
                            job = job.Trim
                            If job.Trim.Length > 0 Then
                                Dim pgJob As PagedCollection(Of GeneralLedger.Job) = GetJobList(job)
                                If pgJob.Items.Count = 0 Then
                                    Throw New Exception("Job Code (Contract) '" & job & "' does not exist in Myob.")
                                End If
                                Dim maJob As GeneralLedger.Job = pgJob.Items(0)
                                Dim maJobLink As New GeneralLedger.JobLink
                                maJobLink.UID = maJob.UID
                                maTSLine.Job = maJobLink
                            End If
                        End If

                        ' A customer is required on every row. A missing Customer column throws
                        ' from the DataRow indexer instead of producing the message below.
                        Dim custName As String = dataRowp("Customer").ToString()
                        Dim pgCustomer As PagedCollection(Of Contact.Customer) = GetCustomerList(custName)
                        If pgCustomer.Items.Count = 0 Then
                            Throw New Exception("Customer '" & custName & "' does not exist in MyOb")
                        End If
                        Dim maCustomer As Contact.Customer = pgCustomer.Items(0)
                        Dim maCustLink As New Contact.CustomerLink
                        maCustLink.UID = maCustomer.UID
                        maTSLine.Customer = maCustLink

                        Dim an As New Payroll.TimesheetEntry
                        an.Date = Date.Parse(dataRowp("TimesheetDate"))
                        ' Minutes are divided by 60 and the result is parsed back to Decimal, so
                        ' 90 minutes gives 1.5 hours and 45 minutes gives 0.75.
                        an.Hours = Decimal.Parse(dataRowp("Minutes") / 60)
                        maTSLine.Entries = {an}
                        If dataT.Columns.Contains("Notes") Then
                            maTSLine.Notes = dataRowp("Notes")
                        End If
                        Dim times As String = ""
                        If dataT.Columns.Contains("StartTime") Then
                            times = dataRowp("StartTime")
                        End If
                        If dataT.Columns.Contains("StopTime") Then
                            times = times & (" - " & dataRowp("StopTime"))
                        End If

                        lstMaTimesheetLine.Add(maTSLine)
                    Next

                    maTimesheet.Lines = lstMaTimesheetLine.ToArray()
                    ' The period is taken from the first and last rows' entry dates, so it covers
                    ' every entry only when the rows arrive in date order.
                    maTimesheet.StartDate = maTimesheet.Lines(0).Entries(0).Date
                    maTimesheet.EndDate = maTimesheet.Lines(maTimesheet.Lines.Count - 1).Entries(0).Date
                    ' Nothing is sent to MYOB until every row has resolved its category, job and
                    ' customer.
                    g_maMyob.InsertTimesheet(maTimesheet)
                    dataR = Nothing

                End If

            Catch ex As ApiValidationException
                ' Exceptions are translated the same way as in SaveServicePurchaseOrder, so
                ' callers see a single message either way.
                Throw New Exception(ex.Errors(0).Message)
            Catch ex As ApiCommunicationException
                Throw New Exception(ex.InnerException.Message)
            Catch ex As Exception
                Throw ex
            End Try
        End If
        Return strerr
    End Function


#End Region

#End Region

End Module
