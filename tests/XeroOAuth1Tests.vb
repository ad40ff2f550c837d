Imports BrivoRix.MYOBLiveInterface
Imports Newtonsoft.Json.Linq

''' <summary>
''' Xero jobs -t 12, 13, 14, 16, 17 with XeroUseOAuth10 True (clsXero on the Xero.Api stand-in, a
''' .pfx-signed private application) and the settings window's "Test Connection".
''' </summary>
Public Class XeroOAuth1Tests

    ''' <summary>A signing certificate made once with openssl, in the legacy PKCS#12 form Mono reads.</summary>
    Private Shared ReadOnly s_strPfx As New Lazy(Of String)(
        Function()
            Dim strDir As String = NewTempDir()
            ' Lazy and Shared, so openssl runs once for all tests. The 3DES/SHA1 options give the
            ' legacy PKCS#12 form, and "secret" matches XeroSigningCertificatePass below.
            RunProcess("bash", "-c ""cd '" & strDir & "' && openssl req -x509 -newkey rsa:2048 -nodes -keyout key.pem -out cert.pem -days 3650 -subj '/CN=Xero private app' && " &
                "openssl pkcs12 -export -in cert.pem -inkey key.pem -out x.pfx -passout pass:secret -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1""", Nothing, 60000)
            Dim strPfx As String = Path.Combine(strDir, "x.pfx")
            Return strPfx
        End Function)

    ''' <summary>
    ''' A new root per test instance, so no test sees another's stored records.
    ''' </summary>
    Private ReadOnly m_strRoot As String = NewTempDir()
    Private ReadOnly m_strOrg As String

    ''' <summary>Seeds one organisation folder (key "DEMO") and writes the OAuth 1.0 settings.</summary>
    Public Sub New()
        m_strOrg = Path.Combine(m_strRoot, "DEMO")
        Directory.CreateDirectory(m_strOrg)
        ' JToken.Parse accepts these single-quoted strings, and Seed rewrites them as ordinary
        ' double-quoted JSON. Organisation and PayItems are single objects, while the other
        ' entities are arrays.
        Seed("Organisation", "{'OrganisationID':'0b9d1e3c-0000-4000-8000-000000000001','Name':'Demo Company (AU)'}")
        ' The differing DefaultCurrency values let the sale and bill tests check that CurrencyCode
        ' comes from the contact.
        Seed("Contacts", "[{'ContactID':'0b9d1e3c-0000-4000-8000-000000000002','Name':'Acme Pty','DefaultCurrency':'AUD'}," &
                         "{'ContactID':'0b9d1e3c-0000-4000-8000-000000000003','Name':'Bolt Supplies','DefaultCurrency':'NZD'}]")
        Seed("Items", "[{'ItemID':'0b9d1e3c-0000-4000-8000-000000000004','Code':'WIDGET','SalesDetails':{'AccountCode':'200'},'PurchaseDetails':{'AccountCode':'300'}}]")
        Seed("TaxRates", "[{'Name':'GST on Income','TaxType':'OUTPUT'},{'Name':'GST on Expenses','TaxType':'INPUT'}]")
        Seed("TrackingCategories", "[{'TrackingCategoryID':'0b9d1e3c-0000-4000-8000-000000000005','Name':'Contract','Options':[{'TrackingOptionID':'0b9d1e3c-0000-4000-8000-000000000006','Name':'JOB1'}]}]")
        Seed("Invoices", "[{'InvoiceID':'0b9d1e3c-0000-4000-8000-000000000007','InvoiceNumber':'OLD1','Type':'ACCREC','Contact':{'ContactID':'0b9d1e3c-0000-4000-8000-000000000002'}}]")
        Seed("Employees", "[{'EmployeeID':'0b9d1e3c-0000-4000-8000-000000000008','FirstName':'Jane','LastName':'Doe','PayrollCalendarID':'0b9d1e3c-0000-4000-8000-000000000009'}]")
        ' A weekly calendar starting Monday 4 March 2024 gives the pay period 4–10 March used by
        ' the timesheet test.
        Seed("PayrollCalendars", "[{'PayrollCalendarID':'0b9d1e3c-0000-4000-8000-000000000009','CalendarType':'WEEKLY','StartDate':'2024-03-04T00:00:00'}]")
        Seed("PayItems", "{'EarningsRates':[{'EarningsRateID':'0b9d1e3c-0000-4000-8000-00000000000a','Name':'Ordinary Hours'}]}")
        WriteXeroSettings("DEMO")
    End Sub

    Private Sub Seed(strEntity As String, strJson As String)
        File.WriteAllText(Path.Combine(m_strOrg, strEntity & ".json"), JToken.Parse(strJson).ToString())
    End Sub

    Private Shared Sub WriteXeroSettings(strKey As String)
        ' A different key here makes the job look for a different organisation folder. NOORG has
        ' none, which the error theory uses.
        WriteSettings(Row("XeroUseOAuth10", "true", "XeroDeveloperKey", strKey, "XeroDeveloperSecret", "x",
                          "XeroSigningCertificate", s_strPfx.Value, "XeroSigningCertificatePass", "secret"))
    End Sub

    Private Function Stored(strEntity As String) As JArray
        ' DateParseHandling.None keeps stored dates as their text, such as "2024-03-15T00:00:00",
        ' so CStr compares the written string.
        Using objReader As New Newtonsoft.Json.JsonTextReader(New StringReader(File.ReadAllText(Path.Combine(m_strOrg, strEntity & ".json")))) With {.DateParseHandling = Newtonsoft.Json.DateParseHandling.None}
            Return JArray.Load(objReader)
        End Using
    End Function

    ''' <summary>Runs -f job.xml -t N against the seeded organisations; returns stderr.</summary>
    Private Function RunJob(strType As String, ParamArray aRows() As IDictionary(Of String, String)) As String
        Dim strFile As String = WriteJobXml(NewTempDir(), aRows)
        Return RunProgram("-f """ & strFile & """ -t " & strType, New Dictionary(Of String, String) From {{"XERO_STANDIN_DIR", m_strRoot}}).StdErr
    End Function

    ''' <summary>A valid one-line document of each job type.</summary>
    Private Shared Function GoodRow(strType As String) As Dictionary(Of String, String)
        Select Case strType
            ' The lower-case customer, item and tax names check matching that ignores case. The
            ' stored contact name is "Acme Pty", while the item code keeps the typed "widget".
            ' Dates are day/month, as the program runs with en-AU.
            Case "12"
                Return Row("InvoiceName", "INV 1", "Customer", "acme pty", "InvoiceDate", "15/03/2024", "Quantity", "2", "LineType", "widget",
                           "ItemName", "Widget", "Value", "100", "TaxCode", "gst on income")
            Case "13", "14"
                Return Row("InvoiceName", "P1", "Supplier", "Bolt Supplies", "InvoiceDate", "15/03/2024", "Quantity", "2", "LineType", "WIDGET",
                           "ItemName", "Widget", "Value", "100", "TaxCode", "GST on Expenses")
            Case "16"
                Return Row("ID", "T1", "FirstName", "Jane", "LastName", "Doe", "PayrollCategory", "Ordinary Hours", "TimesheetDate", "05/03/2024", "Minutes", "90")
            Case Else
                ' The Else branch serves type 17. The padded narration is expected back trimmed as
                ' "Accrual".
                Return Row("Narration", " Accrual ", "Date", "15/03/2024", "Description", "Dr", "AccountCode", "400", "Tracking", "JOB1",
                           "TaxType", "GST on Expenses", "TaxAmount", "10", "LineAmount", "100")
        End Select
    End Function

    ''' <summary>
    ''' The sign of the rows' Value sum picks the entity. For example, 100 + -10 = 90 gives an
    ''' invoice, and 10 + -100 = -90 gives a credit note. Account and tax come from the item's sales
    ''' or purchase details and the tax rate's TaxType.
    ''' </summary>
    <Theory>
    <InlineData("12", "100", "-10", "Invoices", "ACCREC", "200", "OUTPUT")>
    <InlineData("12", "10", "-100", "CreditNotes", "ACCRECCREDIT", "200", "OUTPUT")>
    <InlineData("14", "100", "-10", "Invoices", "ACCPAY", "300", "INPUT")>
    <InlineData("14", "10", "-100", "CreditNotes", "ACCPAYCREDIT", "300", "INPUT")>
    Public Sub SaleAndBill_SignOfValueSum_StoresInvoiceOrCreditNote(strType As String, strValue1 As String, strValue2 As String,
                                                                     strEntity As String, strDocType As String, strAccount As String, strTax As String)
        Dim dicRow2 = GoodRow(strType)
        dicRow2("Value") = strValue2
        Dim dicRow1 = GoodRow(strType)
        dicRow1("Value") = strValue1
        ' The row holding strValue1 is passed first, so stored LineItems keep that order.
        Assert.Equal("", RunJob(strType, dicRow1, dicRow2))

        ' Last, because Invoices already holds the seeded OLD1.
        Dim objDoc = DirectCast(Stored(strEntity).Last, JObject)
        Assert.Equal(strDocType, CStr(objDoc("Type")))
        ' "INV 1" is stored as "INV1", with the space removed.
        Assert.Equal(If(strType = "12", "INV1", "P1"), CStr(objDoc(If(strEntity = "Invoices", "InvoiceNumber", "CreditNoteNumber"))))
        Assert.Equal(If(strType = "12", "Acme Pty", "Bolt Supplies"), CStr(objDoc("Contact")("Name")))
        Assert.Equal(If(strType = "12", "AUD", "NZD"), CStr(objDoc("CurrencyCode")))
        Assert.Equal({"SUBMITTED", "Exclusive"}, {CStr(objDoc("Status")), CStr(objDoc("LineAmountTypes"))})
        ' Credit note lines are negated, so the larger line is positive either way.
        Dim decSign As Decimal = If(strEntity = "Invoices", 1D, -1D)
        Assert.Equal({decSign * CDec(strValue1), decSign * CDec(strValue2)}, objDoc("LineItems").Select(Function(l) CDec(l("LineAmount"))).ToArray())
        Assert.Equal({strAccount, strTax}, {CStr(objDoc("LineItems")(0)("AccountCode")), CStr(objDoc("LineItems")(0)("TaxType"))})
    End Sub

    <Fact>
    Public Sub SaleInvoice_StoresDatesDiscountAndCreatesMissingContractOption()
        Dim dicRow = GoodRow("12")
        dicRow("Quantity") = "4"
        dicRow("Value") = "90"
        For Each kv In Row("DueDate", "30/03/2024", "CustomerReference", "PO9", "DiscountValue", "10", "Contract", "JOB2", "ItemDescription", "Blue")
            dicRow(kv.Key) = kv.Value
        Next
        Assert.Equal("", RunJob("12", dicRow))

        ' Dates are stored as text with no zone, in the store's yyyy-MM-ddTHH:mm:ss form.
        Dim objInv = Stored("Invoices").Last
        Assert.Equal({"2024-03-15T00:00:00", "2024-03-30T00:00:00", "PO9"}, {CStr(objInv("Date")), CStr(objInv("DueDate")), CStr(objInv("Reference"))})
        Dim objLine = objInv("LineItems")(0)
        ' 90 after a 10 % discount over 4 units: 25 each.
        Assert.Equal({25D, 10D, 4D}, {CDec(objLine("UnitAmount")), CDec(objLine("DiscountRate")), CDec(objLine("Quantity"))})
        Assert.Equal({"widget", "Blue"}, {CStr(objLine("ItemCode")), CStr(objLine("Description"))})
        ' JOB2 is not among the Contract options, so the job adds it to the stored category after
        ' JOB1.
        Assert.Equal({"Contract", "JOB2"}, {CStr(objLine("Tracking")(0)("Name")), CStr(objLine("Tracking")(0)("Option"))})
        Assert.Equal({"JOB1", "JOB2"}, Stored("TrackingCategories")(0)("Options").Select(Function(o) CStr(o("Name"))).ToArray())
    End Sub

    <Fact>
    Public Sub PurchaseOrder_IsStoredWithDeliveryDetails()
        Dim dicRow = GoodRow("13")
        For Each kv In Row("DueDate", "20/03/2024", "SupplierReference", "R1", "SupplierBillingAddressLine1", "1 Main St", "DiscountValue", "20")
            dicRow(kv.Key) = kv.Value
        Next
        Assert.Equal("", RunJob("13", dicRow))

        Dim objPo = Stored("PurchaseOrders").Single
        ' The delivery date comes from DueDate, and the address line ends with CRLF.
        Assert.Equal({"P1", "Bolt Supplies", "2024-03-20T00:00:00", "1 Main St" & vbCrLf, "R1", "SUBMITTED"},
                     {CStr(objPo("PurchaseOrderNumber")), CStr(objPo("Contact")("Name")), CStr(objPo("DeliveryDate")), CStr(objPo("DeliveryAddress")), CStr(objPo("Reference")), CStr(objPo("Status"))})
        Dim objLine = objPo("LineItems")(0)
        ' A 100 line after a 20 % discount over 2 units: 100 / 0.8 = 125 gross, so 62.5 each.
        Assert.Equal({100D, 62.5D, 20D}, {CDec(objLine("LineAmount")), CDec(objLine("UnitAmount")), CDec(objLine("DiscountRate"))})
        Assert.Equal({"300", "INPUT"}, {CStr(objLine("AccountCode")), CStr(objLine("TaxType"))})
    End Sub

    <Fact>
    Public Sub Timesheet_IsCreatedForThePeriod_ThenASecondRunReplacesItsLines()
        Assert.Equal("", RunJob("16", GoodRow("16")))
        Dim objFirst = Stored("Timesheets").Single
        Assert.Equal({"2024-03-04T00:00:00", "2024-03-10T00:00:00", "DRAFT"}, {CStr(objFirst("StartDate")), CStr(objFirst("EndDate")), CStr(objFirst("Status"))})
        ' 5 March is the second day of the period starting 4 March, so index 1 gets 90 / 60 = 1.5
        ' hours.
        Assert.Equal({0D, 1.5D, 0D, 0D, 0D, 0D, 0D}, objFirst("TimesheetLines")(0)("NumberOfUnits").Select(Function(u) CDec(u)).ToArray())

        ' Second run in the same week: the stored timesheet keeps its id and gets only the new lines.
        Dim dicRow1 = GoodRow("16")
        dicRow1("TimesheetDate") = "10/03/2024"
        dicRow1("Minutes") = "120"
        Assert.Equal("", RunJob("16", dicRow1))
        Dim objSecond = Stored("Timesheets").Single
        Assert.Equal(CStr(objFirst("TimesheetID")), CStr(objSecond("TimesheetID")))
        ' 10 March is the last day, index 6, with 120 minutes giving 2. The earlier 5 March line
        ' is gone, not added to.
        Assert.Equal({"0,0,0,0,0,0,2"},
                     objSecond("TimesheetLines").Select(Function(l) String.Join(",", l("NumberOfUnits").Select(Function(u) CDec(u).ToString("0")))).ToArray())
        Assert.Equal("0b9d1e3c-0000-4000-8000-00000000000a", CStr(objSecond("TimesheetLines")(0)("EarningsRateID")))

        ' A date outside the period stops the import instead of sending its hours as zeros.
        Dim dicRow2 = GoodRow("16")
        dicRow2("TimesheetDate") = "11/03/2024"
        ' Row 1 is in the period but is not applied either: the file below is unchanged. The
        ' period start prints as 4/03/2024 in en-AU form.
        Assert.Equal("Timesheet ID 'T1' - Timesheet date '11/03/2024' is outside the pay period 4/03/2024 - 10/03/2024 in Xero.", RunJob("16", dicRow1, dicRow2))
        Assert.Equal({"0,0,0,0,0,0,2"},
                     Stored("Timesheets").Single()("TimesheetLines").Select(Function(l) String.Join(",", l("NumberOfUnits").Select(Function(u) CDec(u).ToString("0")))).ToArray())
    End Sub

    <Fact>
    Public Sub ManualJournal_IsPostedWithTaxAndTracking()
        Dim dicRow2 = GoodRow("17")
        ' Row 2 keeps GoodRow's tax name, so both lines get INPUT. Its blank Tracking leaves the
        ' line with no Tracking array. The lines balance, since 100 + 10 - 110 = 0.
        For Each kv In Row("Description", "Cr", "AccountCode", "800", "Tracking", "", "TaxAmount", "0", "LineAmount", "-110")
            dicRow2(kv.Key) = kv.Value
        Next
        Assert.Equal("", RunJob("17", GoodRow("17"), dicRow2))

        Dim objMj = Stored("ManualJournals").Single
        Assert.Equal({"Accrual", "2024-03-15T00:00:00", "POSTED", "Exclusive"}, {CStr(objMj("Narration")), CStr(objMj("Date")), CStr(objMj("Status")), CStr(objMj("LineAmountTypes"))})
        Dim colLines = objMj("JournalLines")
        Assert.Equal({"400:INPUT:100:10:JOB1", "800:INPUT:-110:0:"},
                     colLines.Select(Function(l) String.Join(":", CStr(l("AccountCode")), CStr(l("TaxType")), CDec(l("LineAmount")).ToString("0"),
                                                           CDec(l("TaxAmount")).ToString("0"), If(l("Tracking") Is Nothing, "", CStr(l("Tracking")(0)("Option"))))).ToArray())
    End Sub

    ''' <summary>Errors as the jobs word them; "key" changes the XeroDeveloperKey setting instead of a column.</summary>
    <Theory>
    <InlineData("12", "Customer", "Nobody", "Customer 'Nobody' does not exist in Xero")>
    <InlineData("14", "LineType", "NOPE", "Item Code 'NOPE' does not exist in Xero.")>
    <InlineData("13", "TaxCode", "GST Free", "Tax Code 'GST Free' does not exist in Xero.")>
    <InlineData("17", "TaxType", " ", "Tax Code was not selected for Item Lines in Brivorix. Please specify it.")>
    <InlineData("12", "InvoiceName", "OLD 1", "A validation exception occurred - Invoice # must be unique.")>
    <InlineData("16", "FirstName", "Jim", "Timesheet ID 'T1' - There is no employee 'Jim Doe' in Xero.")>
    <InlineData("16", "PayrollCategory", "Overtime", "Timesheet ID 'T1' - Employee Jane Doe has no earning rate 'Overtime' assigned in Xero.")>
    <InlineData("17", "key", "NOORG", "oauth_problem=consumer_key_unknown&oauth_problem_advice=Consumer key was not recognised")>
    Public Sub Job_Errors_AreWordedAsTheCodeWordsThem(strType As String, strColumn As String, strValue As String, strExpected As String)
        Dim dicRow = GoodRow(strType)
        ' "key" rewrites settings.xml through WriteXeroSettings, so this run uses an organisation
        ' folder that does not exist.
        If strColumn = "key" Then WriteXeroSettings(strValue) Else dicRow(strColumn) = strValue
        Assert.Equal(strExpected, RunJob(strType, dicRow))
        ' After any of these errors only the seeded invoice remains, and none of the other entity
        ' files was created. Nothing was written. "OLD 1" fails because, without the space, it
        ' repeats the seeded invoice number.
        Assert.Single(Stored("Invoices"))
        Assert.False(File.Exists(Path.Combine(m_strOrg, "CreditNotes.json")) OrElse File.Exists(Path.Combine(m_strOrg, "Timesheets.json")) OrElse
                     File.Exists(Path.Combine(m_strOrg, "ManualJournals.json")) OrElse File.Exists(Path.Combine(m_strOrg, "PurchaseOrders.json")))
    End Sub

    <Fact>
    Public Sub SettingsWindow_TestConnection_ShowsTheOrganisationName()
        ' Set on the test process because the window runs in process. It is cleared in Finally so
        ' later tests in the same process do not see it.
        Environment.SetEnvironmentVariable("XERO_STANDIN_DIR", m_strRoot)
        Try
            Using frm As New frmSettings()
                frm.Show()
                ' Index 1 is the Xero Connection tab. Its key box is filled from the settings the
                ' constructor wrote.
                frm.tabControlMain.SelectedIndex = 1
                Assert.Equal("DEMO", frm.txtXeroDeveloperKey.Text)
                Dim lstMessages = CollectMessageBoxes(Sub() frm.btnTestXeroConnection.PerformClick())
                Assert.Equal({"Tested Successfully!" & vbCrLf & vbCrLf & "Company Name: Demo Company (AU)"}, lstMessages.ToArray())
                ' The key typed in the window is used at once.
                frm.txtXeroDeveloperKey.Text = "NOORG"
                lstMessages = CollectMessageBoxes(Sub() frm.btnTestXeroConnection.PerformClick())
                ' With NOORG the test fails, so the message names no company.
                Assert.DoesNotContain("Company Name", lstMessages.Single())
            End Using
        Finally
            Environment.SetEnvironmentVariable("XERO_STANDIN_DIR", Nothing)
        End Try
    End Sub

End Class
