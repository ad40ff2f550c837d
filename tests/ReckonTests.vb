Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports BrivoRix.MYOBLiveInterface

''' <summary>
''' Reckon Accounts jobs -t 22, 23, 24, 26 on the desktop path (QBXMLRP2Lib stand-in, company file
''' named by ReckonAccCompanyFile) and the hosted path (ReckonHostedStandIn over HTTP with held
''' tokens), and the Reckon tab of the settings window.
''' </summary>
Public Class ReckonTests

    ''' <summary>Writes a short company file (format: stubs/QBXMLRP2Lib/CompanyFile.vb).</summary>
    Private Shared Function SeedCompany(strFile As String) As String
        ' The company holds one customer and also a job under it, written as customer name, colon,
        ' job name. Jobs 23 and 26 look up that joined name. The Name attribute is what the
        ' settings tab later shows as the company name. Only WIDGET is marked Inventory.
        Dim xCompany = <ReckonCompany Name="Demo Trading Pty Ltd">
                           <Customers><Customer FullName="Acme Corporation"/><Customer FullName="Acme Corporation:Office Fitout"/></Customers>
                           <Vendors><Vendor FullName="Bolt Supplies"/></Vendors>
                           <Items><Item FullName="CONSULT"/><Item FullName="WIDGET" Type="Inventory"/></Items>
                           <SalesTaxCodes><SalesTaxCode FullName="GST"/></SalesTaxCodes>
                           <Employees><Employee FullName="Jane Citizen"/></Employees>
                           <PayrollItemWages><PayrollItemWage FullName="Ordinary Hours"/></PayrollItemWages>
                           <Transactions/>
                       </ReckonCompany>
        ' XElement.Save creates or overwrites the file, so each call leaves a fresh company with
        ' an empty Transactions element.
        xCompany.Save(strFile)
        Return strFile
    End Function

    ''' <summary>The transactions stored in a company file.</summary>
    Private Shared Function Stored(strFile As String) As List(Of XElement)
        ' Returns every child of Transactions in stored order. Callers use Single() or Count, so a
        ' run that posts twice or not at all fails there.
        Return XDocument.Load(strFile).Root.Element("Transactions").Elements().ToList()
    End Function

    ''' <summary>A good one-row input of the job type, with one column replaced or added.</summary>
    Private Shared Function JobRow(strType As String, Optional strKey As String = Nothing, Optional strValue As String = Nothing) As Dictionary(Of String, String)
        Dim dicRow As Dictionary(Of String, String)
        ' Type 22 names a Customer. Types 23 and 24 name a Supplier plus the Customer and Contract
        ' pair that forms the job reference. Any other type gets the timesheet columns used by job
        ' 26.
        Select Case strType
            Case "22"
                dicRow = Row("InvoiceName", "INV 1", "Customer", "Acme Corporation", "InvoiceDate", "05/03/2021", "DueDate", "20/03/2021",
                             "Quantity", "2", "LineType", "CONSULT", "ItemName", "Consulting", "Value", "110", "TaxValue", "10", "TaxCode", "GST")
            Case "23", "24"
                dicRow = Row("InvoiceName", "PO 7", "Supplier", "Bolt Supplies", "InvoiceDate", "05/03/2021", "DueDate", "20/03/2021",
                             "SupplierReference", "REF9", "Quantity", "3", "LineType", "WIDGET", "ItemName", "Widget", "Value", "33",
                             "Customer", "Acme Corporation", "Contract", "Office Fitout", "TaxCode", "GST")
            Case Else
                dicRow = Row("ID", "T1", "FirstName", "Jane", "LastName", "Citizen", "Customer", "Acme Corporation", "Contract", "Office Fitout",
                             "PayrollCategory", "Ordinary Hours", "TimesheetDate", "05/03/2021", "Minutes", "90")
        End Select
        ' The key is set whether or not it exists, so a test can replace a good value or add a new
        ' column. A Nothing value stays in the row as Nothing rather than removing the key.
        If strKey IsNot Nothing Then dicRow(strKey) = strValue
        Return dicRow
    End Function

    ''' <summary>Seeds a desktop company file, points the settings at it and runs the job.</summary>
    Private Shared Function RunDesktop(strType As String, ParamArray aRows() As IDictionary(Of String, String)) As Tuple(Of ProgramResult, String)
        ' The job file and the company file share one new folder per run, so runs do not see each
        ' other's transactions.
        Dim strDir As String = NewTempDir()
        Dim strCompany As String = SeedCompany(Path.Combine(strDir, "Demo.QBW"))
        ' Settings are written before the run because the program takes the company path from
        ' them, not from the command line.
        WriteSettings(Row("ReckonAccCompanyFile", strCompany))
        ' The job file goes after -f and the job type after -t. The path is quoted so a folder
        ' with spaces stays one argument.
        Dim objResult = RunProgram("-f """ & WriteJobXml(strDir, aRows) & """ -t " & strType)
        Return Tuple.Create(objResult, strCompany)
    End Function

    ''' <summary>
    ''' Each case checks one derived field. Amount 100.00 is Value 110 less TaxValue 10. Duration
    ''' PT0H90M0S is the 90 Minutes column kept as minutes, not carried into hours. Day/month/year
    ''' input columns are stored as year-month-day.
    ''' </summary>
    <Theory>
    <InlineData("22", "InvoiceRet", "InvoiceLineRet/Amount", "100.00")>
    <InlineData("22", "InvoiceRet", "DueDate", "2021-03-20")>
    <InlineData("23", "PurchaseOrderRet", "PurchaseOrderLineRet/CustomerRef/FullName", "Acme Corporation:Office Fitout")>
    <InlineData("24", "BillRet", "DueDate", "2021-03-20")>
    <InlineData("26", "TimeTrackingRet", "Duration", "PT0H90M0S")>
    Public Sub DesktopJob_StoresTheTransactionInTheCompanyFile(strType As String, strRet As String, strPath As String, strExpected As String)
        Dim objRun = RunDesktop(strType, JobRow(strType))
        ' An empty StdErr is the success signal. It is checked before the file is read, so a
        ' failed run reports its message first.
        Assert.Equal("", objRun.Item1.StdErr)
        Dim xRet As XElement = Stored(objRun.Item2).Single()
        Assert.Equal(strRet, xRet.Name.LocalName)
        Assert.Equal(strExpected, xRet.XPathSelectElement(strPath).Value)
        Assert.Equal("2021-03-05", xRet.Element("TxnDate").Value)
        ' Timesheets carry no reference number. For the other jobs, spaces in InvoiceName are
        ' dropped, so "INV 1" is stored as "INV1" and "PO 7" as "PO7".
        If strType <> "26" Then Assert.Equal(If(strType = "22", "INV1", "PO7"), xRet.Element("RefNumber").Value)
    End Sub

    ''' <summary>An empty Contract looks up the customer alone.</summary>
    <Theory>
    <InlineData("22", "InvoiceRet")>
    <InlineData("26", "TimeTrackingRet")>
    Public Sub Job_WithAnEmptyContract_PostsForTheCustomer(strType As String, strRet As String)
        ' Contract is set to an empty string rather than removed, so this exercises the
        ' empty-value branch, not a missing column.
        Dim objRun = RunDesktop(strType, JobRow(strType, "Contract", ""))
        Assert.Equal("", objRun.Item1.StdErr)
        Dim xRet As XElement = Stored(objRun.Item2).Single()
        Assert.Equal(strRet, xRet.Name.LocalName)
        ' With no contract, the reference is the bare customer name without the colon-joined job
        ' part.
        Assert.Equal("Acme Corporation", xRet.XPathSelectElement("CustomerRef/FullName").Value)
    End Sub

    ''' <summary>Status 500 (not found) on a lookup gives the job's own text, and nothing is posted.</summary>
    <Theory>
    <InlineData("22", "Customer", "Nobody", "Customer 'Nobody' does not exist in Reckon Accounts")>
    <InlineData("22", "Contract", "Roof", "Job 'Acme Corporation' does not exist in Reckon Accounts")>
    <InlineData("22", "LineType", "NOPE", "Item Code 'NOPE' does not exist in Reckon Accounts.")>
    <InlineData("22", "TaxCode", "XYZ", "Tax Code 'XYZ' does not exist in Reckon Accounts.")>
    <InlineData("22", "TaxCode", " ", "Tax Code was not selected for Item Lines in Brivorix. Please specify it.")>
    <InlineData("23", "Supplier", "Nobody", "Supplier 'Nobody' does not exist in Reckon Accounts")>
    <InlineData("23", "Contract", "Roof", "Job 'Acme Corporation:Roof' does not exist in Reckon Accounts")>
    <InlineData("24", "TaxCode", "XYZ", "Tax Code 'XYZ' does not exist in Xero.")>
    <InlineData("26", "LastName", "Doe", "Timesheet ID 'T1' - There is no employee 'Jane Doe' in Reckon Accounts.")>
    <InlineData("26", "Contract", "Roof", "Customer 'Acme Corporation:Roof' does not exist in Reckon Accounts")>
    <InlineData("26", "PayrollCategory", "Overtime", "Timesheet ID 'T1' - Employee Jane Citizen has no payroll item wage 'Overtime' assigned in Reckon Accounts.")>
    Public Sub Job_WithAnUnknownReference_PrintsItsDoesNotExistText(strType As String, strKey As String, strValue As String, strExpected As String)
        ' Each case swaps one column for a value the seeded company lacks. A single space as
        ' TaxCode counts as not selected, which gives a different text from an unknown code.
        Dim objRun = RunDesktop(strType, JobRow(strType, strKey, strValue))
        Assert.Equal(strExpected, objRun.Item1.StdErr)
        ' The failed lookup stops the job before anything is written, so Transactions stays empty.
        Assert.Empty(Stored(objRun.Item2))
    End Sub

    ''' <summary>
    ''' One TimeTrackingAddRq per row in one message: all answered 0 ("00") is success; a rejected
    ''' row (another status code) throws the answers' messages.
    ''' </summary>
    <Theory>
    <InlineData("60", "", 2)>
    <InlineData("-5", "Status OKThere was an error when converting the duration ""PT0H-5M0S"" in the field ""Duration"".", 1)>
    Public Sub Timesheet_OfSeveralRows_SucceedsOnlyWhenEveryRowIsAccepted(strSecondMinutes As String, strExpected As String, intStored As Integer)
        ' The second row differs only in Minutes and a later date, so the stored count and order
        ' show which rows were accepted.
        Dim dicSecond = JobRow("26", "Minutes", strSecondMinutes)
        dicSecond("TimesheetDate") = "06/03/2021"
        Dim objRun = RunDesktop("26", JobRow("26"), dicSecond)
        ' With 60 minutes, both rows are accepted and nothing is printed. With -5, the second row
        ' is rejected, the printed text is built from the answers' messages, and only one
        ' transaction remains.
        Assert.Equal(strExpected, objRun.Item1.StdErr)
        Dim lstStored = Stored(objRun.Item2)
        Assert.Equal(intStored, lstStored.Count)
        ' The first stored entry carries the first row's date in both cases. This shows the
        ' accepted row is kept even when a later row in the same message is rejected.
        Assert.Equal("2021-03-05", lstStored(0).Element("TxnDate").Value)
    End Sub

    ''' <summary>
    ''' Binds loopback port 0 so the system picks a free port, reads which port was given, then
    ''' releases it so the child process can bind that number.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim objListener As New TcpListener(IPAddress.Loopback, 0)
        objListener.Start()
        Dim intPort As Integer = CType(objListener.LocalEndpoint, IPEndPoint).Port
        objListener.Stop()
        Return intPort
    End Function

    ''' <summary>
    ''' Hosted path with tokens held from an earlier sign-in: the job posts through the HTTP
    ''' stand-in into the company file of its folder; the service's error envelope (no such file)
    ''' gives a status other than 0 and 500 on the first lookup, so its message is the job's error.
    ''' </summary>
    <Theory>
    <InlineData("Demo.QBW", "", 1)>
    <InlineData("Missing.QBW", "Error: company file not found", 0)>
    Public Sub HostedJob_PostsThroughTheServiceWithTheHeldToken(strCompanyFile As String, strExpected As String, intStored As Integer)
        Dim strDir As String = NewTempDir()
        Dim strCompany As String = SeedCompany(Path.Combine(strDir, "Demo.QBW"))
        Dim intPort As Integer = FreePort()
        ' The executable is found by climbing four folders above the program's folder into the
        ' project's stubs tree, so that build output must exist.
        Dim strExe As String = Path.GetFullPath(Path.Combine(ProgramDir, "..", "..", "..", "..", "stubs", "ReckonHosted", "bin", "Debug", "net48", "ReckonHostedStandIn.exe"))
        ' The arguments are the port and the folder holding the company files, with the paths
        ' quoted. The process is started through mono.
        Dim psi As New Diagnostics.ProcessStartInfo("mono", """" & strExe & """ " & intPort & " """ & strDir & """")
        psi.UseShellExecute = False
        ' Input is redirected so the Finally block can send "stop". Output is redirected so the
        ' test can learn when the service is ready.
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        Using p = Diagnostics.Process.Start(psi)
            Try
                ' Blocks until the first output line, so the job cannot start before the service
                ' reports it is listening on the chosen port.
                Assert.Equal("listening " & intPort, p.StandardOutput.ReadLine())
                ' The hosted settings carry tokens already held, so the job runs without an
                ' interactive sign-in. Only the company file name varies: Demo.QBW matches the
                ' seeded file, and Missing.QBW matches nothing in the folder.
                WriteSettings(Row("ReckonAccUseHosted", "true", "ReckonAccHostedAPIURL", "http://127.0.0.1:" & intPort & "/RAH/v2/",
                                  "ReckonAccHostedAccessToken", "held-access", "ReckonAccHostedRefreshToken", "held-refresh",
                                  "ReckonAccHostedSubscriptionKey", "key", "ReckonAccHostedCompanyFile", strCompanyFile,
                                  "ReckonAccHostedUsername", "admin", "ReckonAccHostedPassword", "pw"))
                Dim objResult = RunProgram("-f """ & WriteJobXml(strDir, JobRow("22")) & """ -t 22")
                Assert.Equal(strExpected, objResult.StdErr)
                ' The service writes into the same seeded file. One stored transaction shows the
                ' post went through; zero shows the error stopped it.
                Assert.Equal(intStored, Stored(strCompany).Count)
            Finally
                ' Sent even when an assertion fails, so the service does not outlive the test. If
                ' it has not exited within 10 seconds, it is killed.
                p.StandardInput.WriteLine("stop")
                If Not p.WaitForExit(10000) Then p.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Drives the settings tab with real button clicks and collects the message boxes each click
    ''' raises, so they do not block the test.
    ''' </summary>
    <Fact>
    Public Sub ReckonTab_TestAndAllowAccessShowsTheCompany_HelpOpensItsText()
        Dim strCompany As String = SeedCompany(Path.Combine(NewTempDir(), "Demo.QBW"))
        WriteSettings(Row("ReckonAccCompanyFile", strCompany))
        Using frm As New frmSettings()
            frm.Show()
            ' Index 2 selects this tab. The company text box is already filled from the saved
            ' settings when the form loads.
            frm.tabControlMain.SelectedIndex = 2
            Assert.Equal(strCompany, frm.txtReckonAccCompanyFile.Text)
            ' A working company file gives exactly one message and fills the company-name label
            ' from the file's Name attribute.
            Dim lstMessages = CollectMessageBoxes(Sub() frm.btnReckonAccAllowAccess.PerformClick())
            Assert.Equal({"Tested Successfully!"}, lstMessages.ToArray())
            Assert.Equal("Demo Trading Pty Ltd", frm.lblReckonAccCompanyName.Text)

            ' The suffix names a file that does not exist. The message quotes the full path
            ' exactly as typed.
            frm.txtReckonAccCompanyFile.Text = strCompany & ".missing"
            lstMessages = CollectMessageBoxes(Sub() frm.btnReckonAccAllowAccess.PerformClick())
            Assert.Equal({"Could not open the Reckon Accounts company file '" & strCompany & ".missing': the file does not exist."}, lstMessages.ToArray())

            ' frmHelp is modal: a timer inside its message loop reads it and clicks OK.
            Dim strTitle As String = Nothing
            Dim strText As String = Nothing
            Dim objTimer As New Timer With {.Interval = 100}
            AddHandler objTimer.Tick, Sub()
                                          ' A Forms Timer ticks on the UI thread, which the modal
                                          ' dialog's own message loop keeps pumping. The list is
                                          ' copied first because clicking OK closes the form and
                                          ' changes OpenForms during the loop.
                                          For Each objHelp As frmHelp In Application.OpenForms.OfType(Of frmHelp)().ToList()
                                              strTitle = objHelp.Text
                                              strText = objHelp.txtHelp.Text
                                              objHelp.btnOK.PerformClick()
                                          Next
                                      End Sub
            objTimer.Start()
            Try
                ' OnLinkClicked is protected, so it is invoked by reflection with the label's
                ' first link, raising LinkClicked as a user click would. The call returns only
                ' after the help dialog closes.
                GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                    .Invoke(frm.lnkReckonAccHelp, {New LinkLabelLinkClickedEventArgs(frm.lnkReckonAccHelp.Links(0))})
            Finally
                ' Stopped in Finally so the timer cannot fire during later code if the invoke
                ' throws.
                objTimer.Stop()
            End Try
            ' Title and text are checked after the dialog has closed, using the values the tick
            ' handler copied.
            Assert.Equal("How to allow the application to access Company File!", strTitle)
            Assert.StartsWith("1. From your computer, go to Reckon Accounts application's installation folder.", strText)
            Assert.Contains("6. Click Continue button then click Done.", strText)
        End Using
    End Sub

End Class
