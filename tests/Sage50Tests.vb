Imports BrivoRix.MYOBLiveInterface
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Sage 50 jobs (-t 32, 33, 34 Accounts; -t 36 Payroll) run through the program's start, and the
''' Sage 50 tab of the settings window. A company is a folder: accounts.json (posted documents under
''' posted\) and payroll.json.
''' </summary>
Public Class Sage50Tests

    ''' <summary>
    ''' The accounts company has one user, one customer, one supplier and two stock codes. Jobs look
    ''' names up against these, and the user's password must match the settings for the company to
    ''' open.
    ''' </summary>
    Private Const AccountsJson As String =
        "{""Name"":""Demo Ltd"",""Users"":[{""Name"":""MANAGER"",""Password"":""pw""}]," &
        """Customers"":[{""Reference"":""ACME01"",""Name"":""Acme Pty""}]," &
        """Suppliers"":[{""Reference"":""SUPP01"",""Name"":""Widget Co""}]," &
        """Stock"":[{""STOCK_CODE"":""W1""},{""STOCK_CODE"":""W2""}]}"

    ''' <summary>
    ''' Payment elements are named by Reference and Description. The single employee has one entry
    ''' per element with Units 0. Timesheet jobs add hours to these entries, and failure tests check
    ''' they stay at zero.
    ''' </summary>
    Private Const PayrollJson As String =
        "{""Name"":""Demo Payroll"",""Users"":[{""Name"":""MANAGER"",""Password"":""pp""}]," &
        """Payments"":[{""Reference"":""1"",""Description"":""Basic Hours""},{""Reference"":""2"",""Description"":""Overtime""}]," &
        """Employees"":[{""Reference"":""E1"",""Forename"":""Jane"",""Surname"":""Doe""," &
        """Payments"":[{""Reference"":""1"",""Units"":0},{""Reference"":""2"",""Units"":0}]}]}"

    ''' <summary>A new folder holding one company folder "demo" (accounts.json and payroll.json); returns the company folder.</summary>
    Private Shared Function SeedCompany() As String
        ' The company folder sits inside a fresh temporary folder. The settings tab tests pass
        ' that parent folder and expect the "demo" folder to be found in it.
        Dim strCompany As String = Path.Combine(NewTempDir(), "demo")
        Directory.CreateDirectory(strCompany)
        File.WriteAllText(Path.Combine(strCompany, "accounts.json"), AccountsJson)
        File.WriteAllText(Path.Combine(strCompany, "payroll.json"), PayrollJson)
        Return strCompany
    End Function

    ''' <summary>
    ''' Accounts and payroll point at the same folder. A given password replaces both defaults ("pw"
    ''' and "pp"), so "wrong" breaks both connections.
    ''' </summary>
    Private Shared Sub WriteSageSettings(strCompany As String, Optional strPassword As String = Nothing)
        WriteSettings(Row("Sage50AccCompanyFilePath", strCompany, "Sage50AccUsername", "MANAGER", "Sage50AccPassword", If(strPassword, "pw"),
                          "Sage50PayrollCompanyFilePath", strCompany, "Sage50PayrollUsername", "MANAGER", "Sage50PayrollPassword", If(strPassword, "pp")))
    End Sub

    ''' <summary>
    ''' Each run writes its job file into its own new folder, apart from the company folder.
    ''' </summary>
    Private Shared Function RunJob(intType As Integer, ParamArray aRows() As IDictionary(Of String, String)) As ProgramResult
        Return RunProgram("-f """ & WriteJobXml(NewTempDir(), aRows) & """ -t " & intType)
    End Function

    ''' <summary>A posted document, dates kept as the stored text.</summary>
    Private Shared Function ReadPosted(strCompany As String, strName As String) As JObject
        ' Posted documents are named by type, hyphen and invoice number, such as
        ' SalesInvoice-1001, under the company's posted folder.
        Using objReader As New JsonTextReader(New StringReader(File.ReadAllText(Path.Combine(strCompany, "posted", strName & ".json"))))
            ' Without this, the reader turns ISO date strings into DateTime values, and CStr would
            ' then format them by culture instead of returning the stored text.
            objReader.DateParseHandling = DateParseHandling.None
            Return JObject.Load(objReader)
        End Using
    End Function

    Private Shared Function Values(objRecord As JToken, ParamArray aNames() As String) As String()
        ' A missing field becomes "(unset)", so an absent value shows up as an unequal array entry
        ' instead of a null error.
        Return aNames.Select(Function(n) If(objRecord(n) Is Nothing, "(unset)", CStr(objRecord(n)))).ToArray()
    End Function

    ''' <summary>The stored Units of the employee's payment elements.</summary>
    Private Shared Function Units(strCompany As String) As Double()
        Dim objPayroll = JObject.Parse(File.ReadAllText(Path.Combine(strCompany, "payroll.json")))
        ' Units are read in the order of the employee's Payments list. Index 0 is the Basic Hours
        ' element and index 1 is Overtime.
        Return objPayroll("Employees")(0)("Payments").Select(Function(p) CDbl(p("Units"))).ToArray()
    End Function

    ''' <summary>A row from the defaults with fields replaced (Nothing drops the field).</summary>
    Private Shared Function Changed(dicRow As Dictionary(Of String, String), aPairs() As String) As Dictionary(Of String, String)
        ' Pairs are read two at a time as field then value, so the array must hold an even count.
        For i As Integer = 0 To aPairs.Length - 1 Step 2
            ' Nothing removes the field, letting a test reach the missing-column path. Any other
            ' value, including "", replaces or adds it.
            If aPairs(i + 1) Is Nothing Then dicRow.Remove(aPairs(i)) Else dicRow(aPairs(i)) = aPairs(i + 1)
        Next
        Return dicRow
    End Function

    ''' <summary>
    ''' The defaults make a valid sale: Value 120 with TaxValue 20 gives net 100. Jobs 32 and 34
    ''' both build on this customer row.
    ''' </summary>
    Private Shared Function SaleRow(ParamArray aPairs() As String) As Dictionary(Of String, String)
        Return Changed(Row("InvoiceName", "1001", "Customer", "Acme Pty", "InvoiceDate", "15/03/2024", "LineType", "W1",
                           "ItemName", "Widget", "Quantity", "2", "Value", "120", "TaxValue", "20"), aPairs)
    End Function

    Private Shared Function OrderRow(ParamArray aPairs() As String) As Dictionary(Of String, String)
        ' The supplier name is padded with spaces. The lookup trims it, so it still resolves to
        ' account SUPP01.
        Return Changed(Row("InvoiceName", "2001", "Supplier", " Widget Co ", "InvoiceDate", "15/03/2024", "LineType", "W1",
                           "ItemName", "Widget", "Quantity", "3", "Value", "240", "TaxValue", "40"), aPairs)
    End Function

    Private Shared Function TimesheetRow(ParamArray aPairs() As String) As Dictionary(Of String, String)
        ' First and last names carry stray spaces and odd case, and the payroll lookup still
        ' matches the seeded employee despite both.
        Return Changed(Row("ID", "T1", "FirstName", " jane", "LastName", "DOE ", "PayrollCategory", "Overtime", "Minutes", "90"), aPairs)
    End Function

    <Fact>
    Public Sub SalesInvoice_Job32_StoresHeaderAndEveryRowAsALine()
        Dim strCompany = SeedCompany()
        WriteSageSettings(strCompany)
        Dim objResult = RunJob(32,
            SaleRow("InvoiceName", " 10 01 ", "DueDate", "14/04/2024", "CustomerReference", "PO9", "CustomerBillingAddressLine1", "1 Main St",
                    "ItemDescription", "", "UnitPrice", "50", "DiscountValue", "5"),
            SaleRow("DueDate", "1/1/2000", "CustomerReference", "", "CustomerBillingAddressLine1", "",
                    "LineType", "W2", "ItemDescription", "Gadget", "UnitPrice", "10", "Quantity", "1", "Value", "11", "TaxValue", "1", "DiscountValue", "0"))
        Assert.Equal("", objResult.StdErr)
        Dim objDoc = ReadPosted(strCompany, "SalesInvoice-1001")
        ' Header fields come from the first row only. Its number " 10 01 " loses its spaces and
        ' becomes 1001, and its due date, order number and address are kept although the second
        ' row differs. Dates are stored as ISO text with a midnight time.
        Assert.Equal({"1001", "ACME01", "Acme Pty", "2024-03-15T00:00:00", "2024-04-14T00:00:00", "PO9", "1 Main St"},
                     Values(objDoc("Header"), "INVOICE_NUMBER", "ACCOUNT_REF", "NAME", "INVOICE_DATE", "PAYMENT_DUE_DATE", "CUST_ORDER_NUMBER", "ADDRESS_1"))
        Dim aLine = {"STOCK_CODE", "DESCRIPTION", "QTY_ORDER", "TAX_AMOUNT", "TAX_FLAG", "UNIT_PRICE", "DISCOUNT_AMOUNT", "NET_AMOUNT"}
        ' Each row becomes one line. An empty ItemDescription falls back to ItemName. NET_AMOUNT
        ' is Value less TaxValue (120 − 20 = 100), and TAX_FLAG is 1.
        Assert.Equal({"W1", "Widget", "2", "20", "1", "50", "5", "100"}, Values(objDoc("Items")(0), aLine))
        ' The second row gives Value 11 less TaxValue 1, so NET_AMOUNT is 10, with its own
        ' description, unit price and zero discount.
        Assert.Equal({"W2", "Gadget", "1", "1", "1", "10", "0", "10"}, Values(objDoc("Items")(1), aLine))
    End Sub

    <Fact>
    Public Sub PurchaseOrder_Job33_StoresOrderForTheTrimmedSupplier()
        Dim strCompany = SeedCompany()
        WriteSageSettings(strCompany)
        Dim objResult = RunJob(33, OrderRow("SupplierReference", "S9", "DiscountValue", "10", "Contract", "J1"))
        Assert.Equal("", objResult.StdErr)
        Dim objDoc = ReadPosted(strCompany, "PurchaseOrder-2001")
        ' InvoiceName fills both the invoice and order numbers. With no DueDate column, the due
        ' date equals the order date.
        Assert.Equal({"2001", "2001", "SUPP01", "Widget Co", "2024-03-15T00:00:00", "2024-03-15T00:00:00", "S9"},
                     Values(objDoc("Header"), "INVOICE_NUMBER", "ORDER_NUMBER", "ACCOUNT_REF", "NAME", "ORDER_DATE", "DUE_DATE", "SUPP_ORDER_NUMBER"))
        ' DiscountValue is stored as the line's DISCOUNT_RATE and Contract as JOB_REFERENCE. Net
        ' 200 is Value 240 less TaxValue 40.
        Assert.Equal({"W1", "3", "40", "10", "200", "J1"},
                     Values(objDoc("Items")(0), "STOCK_CODE", "QTY_ORDER", "TAX_AMOUNT", "DISCOUNT_RATE", "NET_AMOUNT", "JOB_REFERENCE"))
    End Sub

    ''' <summary>
    ''' Built from the sale row, so the account comes from the Customer column and resolves to
    ''' ACME01, not to a supplier.
    ''' </summary>
    <Fact>
    Public Sub PurchaseInvoice_Job34_StoresInvoiceOnTheCustomerAccount()
        Dim strCompany = SeedCompany()
        WriteSageSettings(strCompany)
        Dim objResult = RunJob(34, SaleRow("InvoiceName", "3001", "CustomerReference", "PO7"))
        Assert.Equal("", objResult.StdErr)
        Dim objDoc = ReadPosted(strCompany, "PurchaseInvoice-3001")
        Assert.Equal({"3001", "ACME01", "Acme Pty", "2024-03-15T00:00:00", "PO7"},
                     Values(objDoc("Header"), "INVOICE_NUMBER", "ACCOUNT_REF", "NAME", "INVOICE_DATE", "CUST_ORDER_NUMBER"))
        Assert.Equal({"W1", "2", "100"}, Values(objDoc("Items")(0), "STOCK_CODE", "QTY_ORDER", "NET_AMOUNT"))
    End Sub

    <Fact>
    Public Sub PayrollTimesheet_Job36_StoresHoursOnEachRowsPaymentElement()
        Dim strCompany = SeedCompany()
        WriteSageSettings(strCompany)
        ' Rows of one element add up: 90 + 30 minutes of overtime give 2 hours.
        Dim objResult = RunJob(36, TimesheetRow("PayrollCategory", " basic hours ", "Minutes", "120"), TimesheetRow(), TimesheetRow("Minutes", "30"))
        Assert.Equal("", objResult.StdErr)
        ' The first row's " basic hours " matches its element after trimming and ignoring case,
        ' and its 120 minutes give 2 hours. The other two rows give the same total on Overtime.
        Assert.Equal({2.0, 2.0}, Units(strCompany))
    End Sub

    ''' <summary>
    ''' Each case changes one field of its job's row. The number must be all digits, at most 7,
    ''' after spaces are dropped, so "12345678" and "1 234 5678" both fail with 8 digits. Customer
    ''' and supplier names must match case exactly and are not found in each other's lists. Messages
    ''' echo the raw input, spaces included.
    ''' </summary>
    <Theory>
    <InlineData(32, "InvoiceName", "12345678", "Invalid Sale Invoice Number. It must be numeric number and less than or equal 7 digits.")>
    <InlineData(33, "InvoiceName", "12a", "Invalid Sale Invoice Number. It must be numeric number and less than or equal 7 digits.")>
    <InlineData(34, "InvoiceName", "1 234 5678", "Invalid Sale Invoice Number. It must be numeric number and less than or equal 7 digits.")>
    <InlineData(32, "Customer", "acme pty", "Customer 'acme pty' does not exist in Sage 50 Accounts")>
    <InlineData(34, "Customer", "Widget Co", "Customer 'Widget Co' does not exist in Sage 50 Accounts")>
    <InlineData(33, "Supplier", "Acme Pty", "Supplier 'Acme Pty' does not exist in Sage 50 Accounts")>
    <InlineData(32, "LineType", "ZZ", "Item Code 'ZZ' does not exist in Sage 50 Accounts")>
    <InlineData(33, "LineType", "W", "Item Code 'W' does not exist in Sage 50 Accounts")>
    <InlineData(34, "LineType", "W3", "Item Code 'W3' does not exist in Sage 50 Accounts")>
    <InlineData(36, "FirstName", "John", "There is no employee 'John DOE ' in Sage 50 Payroll")>
    <InlineData(36, "PayrollCategory", "Holiday", "There is no Payment Element 'Holiday' assigned to Employee  jane DOE  in Sage 50 Payroll")>
    <InlineData(36, "PayrollCategory", Nothing, "Timesheet ID 'T1' - There is no Payroll Category for this timesheet in BrivoRix.")>
    Public Sub Job_WithBadInput_PrintsTheErrorAndStoresNothing(intType As Integer, strField As String, strValue As String, strExpected As String)
        Dim strCompany = SeedCompany()
        WriteSageSettings(strCompany)
        ' Job 36 uses the timesheet row, 33 the order row, and 32 and 34 the sale row. A Nothing
        ' value removes the field.
        Dim dicRow = If(intType = 36, TimesheetRow(strField, strValue), If(intType = 33, OrderRow(strField, strValue), SaleRow(strField, strValue)))
        Assert.Equal(strExpected, RunJob(intType, dicRow).StdErr)
        ' SeedCompany creates no posted folder, so its absence shows no document was stored.
        Assert.False(Directory.Exists(Path.Combine(strCompany, "posted")))
        ' Payroll units stay at the seeded zeros, so a failed timesheet job added no hours.
        Assert.Equal({0.0, 0.0}, Units(strCompany))
    End Sub

    <Fact>
    Public Sub SalesInvoice_RefusedByUpdate_PrintsFailedToCreate()
        Dim strCompany = SeedCompany()
        WriteSageSettings(strCompany)
        ' The first run posts invoice 1001. The second reuses that number with a different value.
        Assert.Equal("", RunJob(32, SaleRow()).StdErr)
        ' The company refuses a second invoice 1001: Update returns False.
        Assert.Equal("Failed to create Invoice 1001", RunJob(32, SaleRow("Value", "999")).StdErr)
        ' The stored line still has NET_AMOUNT 100 from the first run (120 − 20), so the refused
        ' invoice did not overwrite it.
        Assert.Equal({"100"}, Values(ReadPosted(strCompany, "SalesInvoice-1001")("Items")(0), "NET_AMOUNT"))
    End Sub

    <Fact>
    Public Sub Jobs_WithWrongPassword_FailToConnectAndStoreNothing()
        Dim strCompany = SeedCompany()
        WriteSageSettings(strCompany, "wrong")
        ' The accounts failure text is only checked to be non-empty.
        Assert.NotEqual("", RunJob(32, SaleRow()).StdErr)
        Assert.False(Directory.Exists(Path.Combine(strCompany, "posted")))
        ' The payroll job reports its failure to open with this fixed prefix.
        Assert.StartsWith("Payroll Open Failed: ", RunJob(36, TimesheetRow()).StdErr)
        Assert.Equal({0.0, 0.0}, Units(strCompany))
    End Sub

    ''' <summary>
    ''' Messages from the clicks are concatenated in click order, so the final array checks both
    ''' their texts and their order.
    ''' </summary>
    <Fact>
    Public Sub SettingsTab_AccountsSelectCompanyFillsLabels_AndTestConnectionReports()
        Dim strCompany = SeedCompany()
        WriteSettings(Row("BrivoRixSQLConnectionTimeOut", "30"))
        Using frm As New frmSettings()
            frm.Show()
            frm.tabControlMain.SelectedTab = frm.tabSage50
            ' Clicked before any company is chosen, which gives the "select a valid company"
            ' message.
            Dim lstEmpty = CollectMessageBoxes(Sub() frm.btnSage50AccTestConnection.PerformClick())
            ' The folder button's dialog only fills this text box.
            frm.txtSage50AccFolderPath.Text = Path.GetDirectoryName(strCompany)
            frm.txtSage50AccUsername.Text = "MANAGER"
            frm.txtSage50AccPass.Text = "pw"
            ' A successful select raises no message box and fills the name and path labels from
            ' accounts.json in the found folder.
            Assert.Empty(CollectMessageBoxes(Sub() frm.btnSage50AccSelectCompany.PerformClick()))
            Assert.Equal("Demo Ltd", frm.lblSage50AccCompanyName.Text)
            Assert.Equal(strCompany, frm.lblSage50AccCompanyFilePath.Text)
            Dim lstGood = CollectMessageBoxes(Sub() frm.btnSage50AccTestConnection.PerformClick())
            frm.txtSage50AccPass.Text = "nope"
            Dim lstBad = CollectMessageBoxes(Sub() frm.btnSage50AccTestConnection.PerformClick())
            ' Each of the three clicks gives one message: with no company, with the right
            ' password, then with the changed password.
            Assert.Equal({"Please select a valid company", "Tested Successfully!", "Tested Failed!"}, lstEmpty.Concat(lstGood).Concat(lstBad).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SettingsTab_PayrollSelectCompanyFillsLabels()
        Dim strCompany = SeedCompany()
        WriteSettings(Row("BrivoRixSQLConnectionTimeOut", "30"))
        Using frm As New frmSettings()
            frm.Show()
            frm.tabControlMain.SelectedTab = frm.tabSage50
            frm.txtSage50PayrollFolderPath.Text = Path.GetDirectoryName(strCompany)
            frm.txtSage50PayrollUsername.Text = "MANAGER"
            frm.txtSage50PayrollPass.Text = "pp"
            ' The payroll select reads payroll.json and checks its own password, "pp".
            Assert.Empty(CollectMessageBoxes(Sub() frm.btnSage50PayrollSelectCompany.PerformClick()))
            Assert.Equal("Demo Payroll", frm.lblSage50PayrollCompanyName.Text)
            Assert.Equal(strCompany, frm.lblSage50PayrollCompanyFilePath.Text)
        End Using
    End Sub

End Class
