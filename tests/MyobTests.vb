Imports System.Windows.Forms
Imports BrivoRix.MYOBLiveInterface
Imports Newtonsoft.Json.Linq

''' <summary>
''' MYOB AccountRight jobs (-t 1 to 6) against the stand-in's company file folders, and the MYOB tab
''' of the settings window.
''' </summary>
Public Class MyobTests

    ''' <summary>
    ''' Fixed UIDs are written into the seeded records so that the tests can check which record each
    ''' stored document links to. CUST2 is the customer that has only a LastName, "Smith", which the
    ''' timesheet rows name.
    ''' </summary>
    Private Const CUST As String = "c0000000-0000-0000-0000-000000000001"
    Private Const CUST2 As String = "c0000000-0000-0000-0000-000000000002"
    Private Const SUPP As String = "50000000-0000-0000-0000-000000000001"
    Private Const ITEM As String = "10000000-0000-0000-0000-000000000001"
    Private Const JOB As String = "30000000-0000-0000-0000-000000000001"
    Private Const TAX As String = "70000000-0000-0000-0000-000000000001"
    Private Const ACC As String = "a0000000-0000-0000-0000-000000000001"
    Private Const EMP As String = "e0000000-0000-0000-0000-000000000001"
    Private Const PAYD As String = "d0000000-0000-0000-0000-000000000001"
    Private Const CAT As String = "ca000000-0000-0000-0000-000000000001"

    ''' <summary>A folder of company files holding one, "Acme"; returns the company file folder.</summary>
    Private Shared Function SeedCompanyFile(strRoot As String, Optional strSettingsJson As String = Nothing) As String
        ' Every test gets its own root folder, and "Acme" is the one company file folder inside
        ' it.
        Dim strCf As String = Path.Combine(strRoot, "Acme")
        Directory.CreateDirectory(strCf)
        ' Each key becomes a "<Key>.json" record file, which makes eight files. The item "OLD" is
        ' inactive and gets a random UID. The employee reaches its wage categories through the
        ' PAYD UID, which is shared with the EmployeePayrollDetails record.
        Dim dicFiles As New Dictionary(Of String, String) From {
            {"Customer", "[{'UID':'" & CUST & "','CompanyName':'O''Brien & Sons','IsActive':true},{'UID':'" & CUST2 & "','LastName':'Smith','IsActive':true}]"},
            {"Supplier", "[{'UID':'" & SUPP & "','CompanyName':'Parts Co','IsActive':true}]"},
            {"Item", "[{'UID':'" & ITEM & "','Number':'WID-1','IsActive':true},{'UID':'" & Guid.NewGuid().ToString() & "','Number':'OLD','IsActive':false}]"},
            {"Job", "[{'UID':'" & JOB & "','Number':'J100','IsActive':true}]"},
            {"TaxCode", "[{'UID':'" & TAX & "','Code':'GST'}]"},
            {"Account", "[{'UID':'" & ACC & "','Number':'6-1100','IsActive':true}]"},
            {"Employee", "[{'UID':'" & EMP & "','FirstName':'Ann','LastName':'Lee','IsActive':true,'EmployeePayrollDetails':{'UID':'" & PAYD & "'}}]"},
            {"EmployeePayrollDetails", "[{'UID':'" & PAYD & "','Wage':{'WageCategories':[{'UID':'" & CAT & "','Name':'Base Hourly'}]}}]"}}
        For Each kv In dicFiles
            ' Single quotes stand in for JSON quotes, and a doubled single quote becomes a literal
            ' apostrophe. For example, 'O''Brien & Sons' first turns into "O""Brien & Sons", and
            ' the second replace turns that into "O'Brien & Sons".
            File.WriteAllText(Path.Combine(strCf, kv.Key & ".json"), kv.Value.Replace("'", """").Replace("""""", "'"))
        Next
        ' A sign-in file is only written when it is asked for, which brings the folder to nine
        ' files. The connect test counts on that number.
        If strSettingsJson IsNot Nothing Then File.WriteAllText(Path.Combine(strCf, "CompanyFile.json"), strSettingsJson)
        Return strCf
    End Function

    Private Shared Sub WriteMyobSettings(strRoot As String, strCf As String, ParamArray aExtra() As String)
        ' The default settings use the local mode, with the API URL set to the root folder as a
        ' file URI.
        Dim dic = Row("MYOBUseCloud", "false", "MYOBLocalApiUrl", New Uri(strRoot).AbsoluteUri, "MYOBCompanyFile", strCf)
        ' Extra pairs replace the defaults key by key. For example, the cloud test passes
        ' MYOBUseCloud "true" and an empty MYOBLocalApiUrl here.
        For Each kv In Row(aExtra)
            dic(kv.Key) = kv.Value
        Next
        WriteSettings(dic)
    End Sub

    ''' <summary>
    ''' Reads back what the run stored for one record type. A missing file gives an empty array, so
    ''' counting its records gives 0.
    ''' </summary>
    Private Shared Function Stored(strCf As String, strType As String) As JArray
        Dim strFile As String = Path.Combine(strCf, strType & ".json")
        If Not File.Exists(strFile) Then Return New JArray()
        ' Dates are kept as their raw strings, such as "2023-12-25T00:00:00". Numbers are read as
        ' Decimal so that their scale survives, which keeps "110.50" and "2.0" as written instead
        ' of turning them into 110.5 and 2.
        Using objReader As New Newtonsoft.Json.JsonTextReader(New StringReader(File.ReadAllText(strFile))) With {
            .DateParseHandling = Newtonsoft.Json.DateParseHandling.None, .FloatParseHandling = Newtonsoft.Json.FloatParseHandling.Decimal}
            Return JArray.Load(objReader)
        End Using
    End Function

    ''' <summary>Seeds a company file, points the settings at it and runs one job from its rows.</summary>
    Private Shared Function RunJob(strType As String, ByRef strCf As String, ParamArray aRows() As IDictionary(Of String, String)) As ProgramResult
        ' A fresh temp root for each job keeps one run's stored records from reaching another run.
        Dim strRoot As String = NewTempDir()
        strCf = SeedCompanyFile(strRoot)
        WriteMyobSettings(strRoot, strCf)
        ' The rows are written to a job XML file, which is passed with -f, and the job type is
        ' passed with -t.
        Return RunProgram("-f """ & WriteJobXml(strRoot, aRows) & """ -t " & strType)
    End Function

    Private Shared Function SaleRow(ParamArray aOverrides() As String) As Dictionary(Of String, String)
        ' The default row for the document jobs. The apostrophe in the customer name must match
        ' the seeded record. An empty ItemDescription makes the line description come from
        ' ItemName. "INV 0001" is expected back as "INV0001", with the space removed.
        Dim dic = Row("InvoiceName", "INV 0001", "Customer", "O'Brien & Sons", "Supplier", "Parts Co", "InvoiceDate", "25/12/2023",
                      "CustomerReference", "PO9", "SupplierReference", "S9", "Quantity", "2", "LineType", "WID-1",
                      "ItemDescription", "", "ItemName", "Widget", "DiscountValue", "5", "Contract", "J100", "TaxCode", "GST",
                      "Value", "110.50", "Notes", "first")
        ' An override whose value is Nothing drops the field entirely. The bad-input theory uses
        ' this to leave out TaxCode altogether, and a blank TaxCode gives the same error.
        For Each kv In Row(aOverrides)
            If kv.Value Is Nothing Then dic.Remove(kv.Key) Else dic(kv.Key) = kv.Value
        Next
        Return dic
    End Function

    Private Shared Function TimesheetRow(ParamArray aOverrides() As String) As Dictionary(Of String, String)
        ' The payroll category is padded and cased differently from the seeded "Base Hourly", yet
        ' it must still resolve to CAT. "Smith" must match CUST2 through its LastName.
        Dim dic = Row("ID", "T1", "FirstName", "Ann", "LastName", "Lee", "PayrollCategory", " base HOURLY ", "Contract", "J100",
                      "Customer", "Smith", "TimesheetDate", "04/03/2024", "Minutes", "90", "Notes", "work")
        For Each kv In Row(aOverrides)
            dic(kv.Key) = kv.Value
        Next
        Return dic
    End Function

    <Theory>
    <InlineData("file-uri", "pw", "")>
    <InlineData("file-uri", "wrong", "Encountered a communication error (file://")>
    <InlineData("missing-folder", "pw", "Encountered a communication error (file://")>
    <InlineData("Acme", "pw", "Invalid URI: The format of the URI could not be determined.")>
    Public Sub Connect_T1_OpensTheCompanyFileWithItsSignInAndPostsNothing(strCompanyFile As String, strPassword As String, strError As String)
        ' The company file's own sign-in is Admin/pw, and the settings password passed to the run
        ' is either the right one or the wrong one.
        Dim strRoot As String = NewTempDir()
        Dim strCf As String = SeedCompanyFile(strRoot, "{""Username"":""Admin"",""Password"":""pw""}")
        ' There are three forms of the setting: a file URI of the seeded folder, a file URI of a
        ' folder that does not exist, and the bare name "Acme", which fails to parse as a URI.
        Dim strSetting As String = If(strCompanyFile = "file-uri", New Uri(strCf).AbsoluteUri,
                                      If(strCompanyFile = "missing-folder", New Uri(strCf & "-gone").AbsoluteUri, strCompanyFile))
        WriteMyobSettings(strRoot, strSetting, "MYOBUserID", "Admin", "MYOBPassword", strPassword)
        Dim objResult = RunProgram("-f """ & WriteJobXml(strRoot, SaleRow()) & """ -t 1")
        ' StartsWith with an empty expected string passes for any output, so the next line also
        ' requires stderr to be empty exactly when no error is expected.
        Assert.StartsWith(strError, objResult.StdErr)
        Assert.Equal(strError = "", objResult.StdErr = "")
        ' Nine files are the eight seeded records plus CompanyFile.json, so job 1 stores nothing.
        Assert.Equal(9, Directory.GetFiles(strCf).Length)
    End Sub

    <Fact>
    Public Sub SaleInvoice_T2_StoresTheInvoiceWithItsLinks()
        Dim strCf As String = Nothing
        ' Two rows build one invoice. The second row's blank Contract leaves that line without a
        ' job, its ItemDescription "Spare" becomes the line description, and its Notes "last"
        ' becomes the invoice comment.
        Dim objResult = RunJob("2", strCf, SaleRow("CustomerBillingAddressLine1", "1 Main St"), SaleRow("Contract", " ", "ItemDescription", "Spare", "Notes", "last"))
        Assert.Equal("", objResult.StdErr)
        ' Single fails if the two rows were posted as two invoices.
        Dim objInv = Stored(strCf, "ItemInvoice").Single()
        Assert.Equal("INV0001", CStr(objInv("Number")))
        Assert.Equal(CUST, CStr(objInv("Customer")("UID")))
        ' The row date "25/12/2023" is read day first.
        Assert.Equal("2023-12-25T00:00:00", CStr(objInv("Date")))
        Assert.Equal("PO9", CStr(objInv("CustomerPurchaseOrderNumber")))
        ' A billing address line is stored with a trailing CRLF.
        Assert.Equal("1 Main St" & vbCrLf, CStr(objInv("ShipToAddress")))
        Assert.Equal(TAX, CStr(objInv("FreightTaxCode")("UID")))
        Assert.Equal("last", CStr(objInv("Comment")))
        Dim objLine = objInv("Lines")(0)
        ' A quantity of "2" is stored as "2.0", and a discount of "5" as "5.0". The total keeps
        ' the row's "110.50".
        Assert.Equal({"Widget", "2.0", "5.0", "110.50", ITEM, JOB, TAX},
                     {CStr(objLine("Description")), CStr(objLine("ShipQuantity")), CStr(objLine("DiscountPercent")), CStr(objLine("Total")),
                      CStr(objLine("Item")("UID")), CStr(objLine("Job")("UID")), CStr(objLine("TaxCode")("UID"))})
        ' With no job, the line has no Job key at all, so the lookup returns Nothing.
        Assert.Null(objInv("Lines")(1)("Job"))
        Assert.Equal("Spare", CStr(objInv("Lines")(1)("Description")))
    End Sub

    <Theory>
    <InlineData("3", "ItemPurchaseOrder")>
    <InlineData("4", "ItemBill")>
    Public Sub ItemPurchase_T3_T4_StoreTheOrderOrBillWithItsLinks(strType As String, strRecord As String)
        Dim strCf As String = Nothing
        ' A padded contract " J100 " must still resolve to the seeded job.
        Dim objResult = RunJob(strType, strCf, SaleRow("Contract", " J100 ", "SupplierBillingAddressLine1", "2 Side St"))
        Assert.Equal("", objResult.StdErr)
        Dim objDoc = Stored(strCf, strRecord).Single()
        Assert.Equal({"INV0001", SUPP, "S9", "2 Side St" & vbCrLf, "True", "True", "first"},
                     {CStr(objDoc("Number")), CStr(objDoc("Supplier")("UID")), CStr(objDoc("SupplierInvoiceNumber")), CStr(objDoc("ShipToAddress")),
                      CStr(objDoc("IsReportable")), CStr(objDoc("IsTaxInclusive")), CStr(objDoc("Comment"))})
        Dim objLine = objDoc("Lines")(0)
        Assert.Equal({"2.0", "0.0", "110.50", ITEM, JOB, TAX},
                     {CStr(objLine("BillQuantity")), CStr(objLine("ReceivedQuantity")), CStr(objLine("Total")),
                      CStr(objLine("Item")("UID")), CStr(objLine("Job")("UID")), CStr(objLine("TaxCode")("UID"))})
        ' Only the bill carries the freight tax code.
        Assert.Equal(If(strType = "4", TAX, Nothing), CStr(objDoc("FreightTaxCode")?("UID")))
    End Sub

    ''' <summary>
    ''' The service order's line carries its description, an account, a job and a tax code instead
    ''' of an item.
    ''' </summary>
    <Fact>
    Public Sub ServicePurchaseOrder_T5_StoresTheOrderWithAccountLinks()
        Dim strCf As String = Nothing
        ' For job 5, LineType names an account number, which resolves to ACC.
        Dim objResult = RunJob("5", strCf, SaleRow("LineType", "6-1100", "ItemDescription", "Labour"))
        Assert.Equal("", objResult.StdErr)
        Dim objDoc = Stored(strCf, "ServicePurchaseOrder").Single()
        Assert.Equal({"INV0001", SUPP, "True"}, {CStr(objDoc("Number")), CStr(objDoc("Supplier")("UID")), CStr(objDoc("IsTaxInclusive"))})
        Dim objLine = objDoc("Lines")(0)
        Assert.Equal({"Labour", "110.50", ACC, JOB, TAX},
                     {CStr(objLine("Description")), CStr(objLine("Total")), CStr(objLine("Account")("UID")), CStr(objLine("Job")("UID")), CStr(objLine("TaxCode")("UID"))})
    End Sub

    <Fact>
    Public Sub Timesheet_T6_StoresTheTimesheetWithItsLinks()
        Dim strCf As String = Nothing
        ' The second row has no contract, a later date and 60 minutes, and both rows go into one
        ' timesheet for the same employee.
        Dim objResult = RunJob("6", strCf, TimesheetRow(), TimesheetRow("Contract", "", "TimesheetDate", "06/03/2024", "Minutes", "60"))
        Assert.Equal("", objResult.StdErr)
        Dim objTs = Stored(strCf, "Timesheet").Single()
        ' The start date is the first row's date (4 March) and the end date is the second row's
        ' date (6 March).
        Assert.Equal({EMP, "2024-03-04T00:00:00", "2024-03-06T00:00:00"}, {CStr(objTs("Employee")("UID")), CStr(objTs("StartDate")), CStr(objTs("EndDate"))})
        Dim objLine = objTs("Lines")(0)
        ' 90 minutes are stored as 1.5 hours on an entry dated the row's day.
        Assert.Equal({CAT, JOB, CUST2, "work", "2024-03-04T00:00:00", "1.5"},
                     {CStr(objLine("PayrollCategory")("UID")), CStr(objLine("Job")("UID")), CStr(objLine("Customer")("UID")), CStr(objLine("Notes")),
                      CStr(objLine("Entries")(0)("Date")), CStr(objLine("Entries")(0)("Hours"))})
        Assert.Null(objTs("Lines")(1)("Job"))
    End Sub

    <Theory>
    <InlineData("2", "InvoiceName", "INV 123456", "Sale Invoice 'INV123456' has more than 8 digits. Please correct it.")>
    <InlineData("3", "InvoiceName", "PO1234567", "Purchase Order 'PO1234567' has more than 8 digits. Please correct it.")>
    <InlineData("4", "InvoiceName", "PI1234567", "Purchase Invoice 'PI1234567' has more than 8 digits. Please correct it.")>
    <InlineData("5", "InvoiceName", "SO1234567", "Purchase Order 'SO1234567' has more than 8 digits. Please correct it.")>
    <InlineData("2", "Customer", "Nobody", "Customer 'Nobody' does not exist in MyOb")>
    <InlineData("3", "Supplier", "Nobody", "Supplier 'Nobody' does not exist in MyOb")>
    <InlineData("4", "LineType", "OLD", "Item Code 'OLD' does not exist in Myob.")>
    <InlineData("5", "LineType", "WID-1", "Account No 'WID-1' does not exist in Myob.")>
    <InlineData("2", "Contract", "J9", "Job Code (Contract) 'J9' does not exist in Myob.")>
    <InlineData("3", "TaxCode", "FRE", "Tax Code 'FRE' does not exist in Myob.")>
    <InlineData("4", "TaxCode", " ", "Tax Code was not selected for Item Lines in Brivorix. Please specify it.")>
    <InlineData("2", "TaxCode", Nothing, "Tax Code was not selected for Item Lines in Brivorix. Please specify it.")>
    Public Sub DocumentJobs_WithBadInput_PrintTheCodesErrorAndPostNothing(strType As String, strField As String, strValue As String, strError As String)
        Dim strCf As String = Nothing
        ' LineType normally stays a valid code for the job type: "6-1100" for job 5 and "WID-1"
        ' otherwise. When LineType is the field under test, it takes the bad value. For example,
        ' job 5 with "WID-1" fails because that is an item number, not an account number.
        Dim objResult = RunJob(strType, strCf, SaleRow(strField, strValue, "LineType", If(strType = "5" AndAlso strField <> "LineType", "6-1100", If(strField = "LineType", strValue, "WID-1"))))
        Assert.Equal(strError, objResult.StdErr)
        ' Only the eight seeded files remain, so nothing was stored.
        Assert.Equal(8, Directory.GetFiles(strCf).Length)
    End Sub

    <Theory>
    <InlineData("LastName", "Leigh", "Timesheet ID 'T1' - There is no employee 'Ann Leigh' in Myob.")>
    <InlineData("PayrollCategory", "Overtime", "Timesheet ID 'T1' - Employee Ann Lee has no wage's payroll 'Overtime' assigned in Myob.")>
    <InlineData("Customer", "Nobody", "Customer 'Nobody' does not exist in MyOb")>
    <InlineData("Contract", "J9", "Job Code (Contract) 'J9' does not exist in Myob.")>
    Public Sub Timesheet_WithBadInput_PrintsTheCodesErrorAndPostsNothing(strField As String, strValue As String, strError As String)
        Dim strCf As String = Nothing
        ' Each case breaks one field of an otherwise valid timesheet row.
        Dim objResult = RunJob("6", strCf, TimesheetRow(strField, strValue))
        Assert.Equal(strError, objResult.StdErr)
        Assert.False(File.Exists(Path.Combine(strCf, "Timesheet.json")))
    End Sub

    <Theory>
    <InlineData("Admin", "pw", "")>
    <InlineData("Admin", "wrong", "Encountered a communication error (file://")>
    Public Sub CompanyFileSignIn_UsesTheSettingsUserAndPassword(strUser As String, strPassword As String, strError As String)
        Dim strRoot As String = NewTempDir()
        ' The company file accepts only Admin/pw, and the credentials come from the settings user
        ' and password.
        Dim strCf As String = SeedCompanyFile(strRoot, "{""Username"":""Admin"",""Password"":""pw""}")
        WriteMyobSettings(strRoot, New Uri(strCf).AbsoluteUri, "MYOBUserID", strUser, "MYOBPassword", strPassword)
        Dim objResult = RunProgram("-f """ & WriteJobXml(strRoot, SaleRow()) & """ -t 2")
        Assert.StartsWith(strError, objResult.StdErr)
        ' Right credentials store one invoice, and wrong ones store none.
        Assert.Equal(If(strError = "", 1, 0), Stored(strCf, "ItemInvoice").Count)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub Cloud_WithHeldTokens_RenewsExpiredOnesAndServesTheJob(blnExpired As Boolean)
        Dim strRoot As String = NewTempDir()
        Dim strCf As String = SeedCompanyFile(strRoot)
        ' Cloud mode is switched on with a developer key and secret, and the local API URL is
        ' blanked.
        WriteMyobSettings(strRoot, New Uri(strCf).AbsoluteUri, "MYOBUseCloud", "true", "MYOBDeveloperKey", "key", "MYOBDeveloperSecret", "secret", "MYOBLocalApiUrl", "")
        ' The tokens file lives in the program folder, which other runs share, so it is deleted in
        ' the Finally block.
        Dim strTokens As String = Path.Combine(ProgramDir, "MyobOAuthTokens.json")
        ' A token received in 2020 with a 1200-second lifetime has long expired. One received now
        ' is still inside its lifetime.
        Dim strReceived As String = If(blnExpired, "2020-01-01T00:00:00Z", DateTime.UtcNow.ToString("yyyy-MM-dd'T'HH:mm:ss'Z'", Globalization.CultureInfo.InvariantCulture))
        File.WriteAllText(strTokens, "{""AccessToken"":""held"",""RefreshToken"":""r1"",""ExpiresIn"":1200,""ReceivedTime"":""" & strReceived & """}")
        Try
            ' The second argument points the cloud URL the run uses at the temp root, so the cloud
            ' path reaches the seeded folders.
            Dim objResult = RunProgram("-f """ & WriteJobXml(strRoot, SaleRow()) & """ -t 2", Row("MYOB_STANDIN_CLOUD_URL", New Uri(strRoot).AbsoluteUri))
            Assert.Equal("", objResult.StdErr)
            Assert.Equal(1, Stored(strCf, "ItemInvoice").Count)
            Dim objTokens = JObject.Parse(File.ReadAllText(strTokens))
            ' The held access token is kept when it is fresh and replaced only when it has
            ' expired.
            Assert.Equal(blnExpired, CStr(objTokens("AccessToken")) <> "held")
        Finally
            File.Delete(strTokens)
        End Try
    End Sub

    <Fact>
    Public Sub SettingsWindow_CompanyFileButton_ListsCompanyFilesAndFillsTheChosenOne()
        Dim strRoot As String = NewTempDir()
        SeedCompanyFile(strRoot)
        ' Beta carries a CompanyFile.json with a Name, so its name comes from that file. Acme has
        ' none and is listed by its folder name.
        Dim strBeta As String = Path.Combine(strRoot, "Beta")
        Directory.CreateDirectory(strBeta)
        File.WriteAllText(Path.Combine(strBeta, "CompanyFile.json"), "{""Name"":""Beta Pty Ltd""}")
        ' The settings file starts with only an SQL timeout, so the MYOB values come from what the
        ' test types into the form.
        WriteSettings(Row("BrivoRixSQLConnectionTimeOut", "30"))
        Dim lstNames As New List(Of String)
        Using frm As New frmSettings()
            frm.Show()
            ' Choosing cloud enables the developer group and disables the local group, and
            ' choosing local does the reverse.
            frm.rdbUseMyobCloud.Checked = True
            Assert.True(frm.grbMyobDeveloper.Enabled AndAlso Not frm.grbMyobLocal.Enabled)
            frm.rdbUseMyobLocal.Checked = True
            Assert.True(frm.grbMyobLocal.Enabled AndAlso Not frm.grbMyobDeveloper.Enabled)
            frm.txtMyobLocalApiUrl.Text = New Uri(strRoot).AbsoluteUri
            ' Once the list is shown, a double-click on Beta's row chooses it.
            Dim objTimer As New Timer With {.Interval = 100}
            AddHandler objTimer.Tick, Sub()
                                          ' The click opens the list modally and blocks, so this
                                          ' timer polls from within the dialog's message loop
                                          ' until the list appears.
                                          Dim dlg = Application.OpenForms.OfType(Of frmMyobCompanyList).FirstOrDefault()
                                          If dlg Is Nothing OrElse dlg.dgvCompanyFile.Rows.Count = 0 Then Exit Sub
                                          ' Stopping first ensures that only one double-click is
                                          ' sent.
                                          objTimer.Stop()
                                          lstNames.AddRange(dlg.dgvCompanyFile.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Name").Value)))
                                          ' OnCellDoubleClick is protected, so it is reached by
                                          ' reflection. Cell (column 1, row 1) is on the second
                                          ' row, which is Beta.
                                          GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                              Invoke(dlg.dgvCompanyFile, {New DataGridViewCellEventArgs(1, 1)})
                                      End Sub
            objTimer.Start()
            ' Any message box shown during the click is captured, and the next line requires that
            ' there were none.
            Dim lstMessages = CollectMessageBoxes(Sub() frm.btnMyobCompanyFile.PerformClick())
            objTimer.Stop()
            Assert.Empty(lstMessages)
            Assert.Equal({"Acme", "Beta Pty Ltd"}, lstNames.ToArray())
            ' The chosen folder is filled in as a URI, and its name is filled in from Beta's
            ' CompanyFile.json.
            Assert.Equal(New Uri(strBeta).ToString(), frm.txtMyobCompanyFile.Text)
            Assert.Equal("Beta Pty Ltd", frm.lblCompanyName.Text)
            ' The entries were saved to disk before the list opened.
            Assert.Contains("<MYOBLocalApiUrl>" & New Uri(strRoot).AbsoluteUri & "</MYOBLocalApiUrl>", File.ReadAllText(Path.Combine(ProgramDir, "settings.xml")))
        End Using
    End Sub

End Class
