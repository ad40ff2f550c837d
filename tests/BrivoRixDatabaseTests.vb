Imports System.Data
Imports System.Data.SqlClient
Imports BrivoRix.MYOBLiveInterface

''' <summary>
''' Seeds the BrivoRix database stand-in (started by run-tests.sh on 127.0.0.1,$BRIVORIX_SQL_PORT,
''' user sa / password x) with SqlClient and parameters.
''' </summary>
Public Module BrivoRixDb

    ''' <summary>
    ''' When BRIVORIX_SQL_PORT is unset or empty, this falls back to 14330. DbSettings, the
    ''' connection string and the connection-test theory all read this one value, so they aim at the
    ''' same server.
    ''' </summary>
    Public ReadOnly Property Port As String
        Get
            Dim strPort As String = Environment.GetEnvironmentVariable("BRIVORIX_SQL_PORT")
            Return If(String.IsNullOrEmpty(strPort), "14330", strPort)
        End Get
    End Property

    ''' <summary>The settings that point the program at the stand-in, plus any others given.</summary>
    Public Function DbSettings(ParamArray aPairs() As String) As Dictionary(Of String, String)
        ' Each extra pair overwrites the default with the same key or adds a new key. For example,
        ' DbSettings("LoggingFolder", "x") keeps the six defaults and adds LoggingFolder. The
        ' server name uses the SqlClient "host,port" form, so a non-default port is reached
        ' without an instance name.
        Dim dic = Row("BrivoRixSQLServerName", "127.0.0.1," & Port, "BrivoRixSQLDBName", "BrivoRix", "BrivoRixSQLUseWindowAuth", "false",
                      "BrivoRixSQLUserName", "sa", "BrivoRixSQLUserPass", "x", "BrivoRixSQLConnectionTimeOut", "30")
        For Each kv In Row(aPairs)
            dic(kv.Key) = kv.Value
        Next
        Return dic
    End Function

    Private ReadOnly Property ConnectionString As String
        Get
            ' Uses the same server, port, database and SQL login that DbSettings hands the
            ' program, so rows seeded here are the rows the program reads.
            Return "Data Source=127.0.0.1," & Port & "; Initial Catalog=BrivoRix; User ID=sa; Password=x"
        End Get
    End Property

    ''' <summary>Runs one statement with @p0, @p1... bound to the values; returns SELECT's first value.</summary>
    Public Function Exec(strSql As String, ParamArray aValues() As Object) As Object
        ' A new connection is opened for each statement, so each call commits on its own and no
        ' transaction spans two calls.
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(strSql, cn)
                BindValues(cmd, aValues)
                ' ExecuteScalar gives the first column of the first row of the first result set.
                ' In "INSERT ...; SELECT @@Identity" the INSERT yields no result set, so the value
                ' returned is the new identity. A query that finds no rows gives Nothing.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Sub BindValues(cmd As SqlCommand, aValues() As Object)
        For i As Integer = 0 To aValues.Length - 1
            ' Parameters are named by position (@p0, @p1 ...), and a Nothing value is sent as
            ' DBNull so the column becomes NULL. AddWithValue infers the SQL type from the .NET
            ' value, for example Boolean as bit and Date as datetime.
            cmd.Parameters.AddWithValue("@p" & i, If(aValues(i), DBNull.Value))
        Next
    End Sub

    Public Function Query(strSql As String, ParamArray aValues() As Object) As DataTable
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(strSql, cn)
                BindValues(cmd, aValues)
                Dim dt As New DataTable
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function

    Public Sub ClearTables()
        ' Contact rows are deleted before the Address rows they point to through AddressID. DELETE
        ' does not reset identity seeds, so keys keep rising from test to test; tests compare
        ' against returned keys, never against fixed numbers.
        For Each strTable In {"Contact", "Address", "SalesInvoice", "Customer", "Supplier"}
            Exec("DELETE FROM [" & strTable & "]")
        Next
    End Sub

    ''' <summary>A customer (intSourceType 2) or supplier (3) row; returns its key.</summary>
    Public Function AddParty(intSourceType As Integer, strName As String) As Integer
        ' Any source type other than 2 falls through to the supplier insert.
        If intSourceType = 2 Then
            ' @@Identity comes back as a Decimal, and CInt turns it into the new CustomerID.
            Return CInt(Exec("INSERT INTO [Customer] ([Name], [Version], [CurrencyID]) VALUES (@p0, 1, 1); SELECT @@Identity", strName))
        End If
        Return CInt(Exec("INSERT INTO [Supplier] ([Name], [CurrencyID], [System], [SystemKey], [Version], [IsMill], [IsTransport]) VALUES (@p0, 1, 0, 0, 1, 0, 0); SELECT @@Identity", strName))
    End Function

    ''' <summary>An address of the party with a contact (primary or not) on it; returns the AddressID.</summary>
    Public Function AddContact(intSourceType As Integer, intKey As Integer, blnPrimary As Boolean, strFirst As String, strSurname As String, strLine1 As String) As Integer
        ' The address points back to its party through SourceKey plus AddressSourceTypeID (2 or 3,
        ' as in AddParty). Line2, postcode and country are fixed, and the expected rows in the
        ' tests repeat those values.
        Dim intAddressID = CInt(Exec("INSERT INTO [Address] ([SourceKey], [AddressSourceTypeID], [Line1], [Line2], [Postcode], [Country]) VALUES (@p0, @p1, @p2, 'Level 2', '3000', 'Australia'); SELECT @@Identity",
                                     intKey, intSourceType, strLine1))
        ' The four phone numbers are fixed, and the e-mail is built from the lower-cased first
        ' name. The expected contact rows and the synced Xero contact depend on both.
        Exec("INSERT INTO [Contact] ([AddressID], [PrimaryContact], [FirstName], [Surname], [CompanyNumber], [HomeNumber], [MobileNumber], [Fax], [Email1]) VALUES (@p0, @p1, @p2, @p3, '03 9000 0001', '03 9000 0002', '0400 000 003', '03 9000 0004', @p4)",
             intAddressID, blnPrimary, strFirst, strSurname, strFirst.ToLower() & "@example.com")
        Return intAddressID
    End Function

    ''' <summary>An invoice; returns its key.</summary>
    Public Function AddInvoice(strName As String, intStatusID As Integer, blnPaid As Boolean) As Integer
        ' Every invoice gets type 1, customer 1, the same invoice date and Exported 0. Only the
        ' name, status and paid flag vary from call to call.
        Return CInt(Exec("INSERT INTO [SalesInvoice] ([Name], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [Exported], [Version], [PaymentReceived]) VALUES (@p0, 1, @p1, @p2, 1, 0, 1, @p3); SELECT @@Identity",
                         strName, New Date(2024, 3, 1), intStatusID, blnPaid))
    End Function

    ''' <summary>Two customers and two suppliers, one of each with an address and its primary contact
    ''' (the customer's address also holds a second, non-primary contact).</summary>
    Public Sub SeedParties()
        ' Clearing first leaves exactly these four parties, and no earlier test's rows.
        ClearTables()
        Dim intAcme = AddParty(2, "Acme Pty Ltd")
        Dim intAddress = AddContact(2, intAcme, True, "Ann", "Lee", "1 Main St")
        ' A second, non-primary contact with only a first name, on the same address. The customer
        ' query test expects only the primary contact's row, so this row checks that non-primary
        ' contacts are left out.
        Exec("INSERT INTO [Contact] ([AddressID], [PrimaryContact], [FirstName]) VALUES (@p0, 0, 'Old')", intAddress)
        ' A party with no address or contact. It is expected to appear with every contact and
        ' address column NULL, which Rows shows as "-".
        AddParty(2, "Bare Customer")
        Dim intSteel = AddParty(3, "Steel Supplies")
        AddContact(3, intSteel, True, "Sam", "Ng", "9 Mill Rd")
        AddParty(3, "Plain Supplier")
    End Sub

End Module

''' <summary>The data layer against the database stand-in, and the settings window's connection test.</summary>
Public Class DatabaseTests

    Public Sub New()
        WriteSettings(DbSettings())
        Dim objService As New BrivoRixService()
        objService.LoadConfigurations()
    End Sub

    Private Shared Function Rows(dt As DataTable) As String()
        ' Turns each row into its values joined by "|", with "-" for NULL, then sorts the strings.
        ' This keeps assertions independent of the order the query returns rows in.
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(v Is DBNull.Value, "-", v.ToString())))).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub GetCustomersAndSuppliers_GiveEachWithItsPrimaryContactAndAddress()
        SeedParties()
        ' Expected columns: name, first name, surname, four phone numbers, e-mail, then Line1,
        ' Line2, two columns AddContact leaves NULL, postcode and country. The non-primary contact
        ' gives no row of its own.
        Dim strAnn = "Acme Pty Ltd|Ann|Lee|03 9000 0001|03 9000 0002|0400 000 003|03 9000 0004|ann@example.com|1 Main St|Level 2|-|-|3000|Australia"
        Assert.Equal({strAnn, "Bare Customer|-|-|-|-|-|-|-|-|-|-|-|-|-"}, Rows(clsDbSMCustomer.GetCustomers()))
        Dim dtSuppliers = clsDbSMSupplier.GetSuppliers()
        Assert.Equal("Supplier", dtSuppliers.TableName)
        Assert.Equal({"Plain Supplier|-|-|-|-|-|-|-|-|-|-|-|-|-",
                      "Steel Supplies|Sam|Ng|03 9000 0001|03 9000 0002|0400 000 003|03 9000 0004|sam@example.com|9 Mill Rd|Level 2|-|-|3000|Australia"},
                     Rows(dtSuppliers))
    End Sub

    <Fact>
    Public Sub UnpaidInvoices_ExcludePaidAndStatus3_AndUpdateMarksOnePaid()
        ClearTables()
        ' INV-1 is unpaid with status 1, INV-2 unpaid with status 2, INV-3 has status 3, and INV-4
        ' is paid. Only INV-1 and INV-2 are expected from the unpaid query, each with the key
        ' AddInvoice returned.
        Dim intOpen = AddInvoice("INV-1", 1, False)
        Dim intOther = AddInvoice("INV-2", 2, False)
        AddInvoice("INV-3", 3, False)
        AddInvoice("INV-4", 1, True)
        Assert.Equal({intOpen & "|INV-1", intOther & "|INV-2"}, Rows(clsDbSMSalesInvoice.GetUnPaidSaleInvoices()))

        ' Parameter names carry the leading '@' and name the columns to set. After the update
        ' INV-1 is paid, so the next unpaid query returns INV-2 alone.
        clsDbSMSalesInvoice.Update(intOpen, New SqlParameter("@PaymentReceived", True), New SqlParameter("@PaymentReceivedOn", New Date(2024, 3, 5, 10, 30, 0)))
        Assert.Equal({intOther & "|INV-2"}, Rows(clsDbSMSalesInvoice.GetUnPaidSaleInvoices()))
        ' Ordering by name makes row 0 INV-1 and row 1 INV-2. INV-2 must still be unpaid with a
        ' NULL paid-on date, which shows the update touched only the key it was given.
        Dim dt = Query("SELECT [SalesInvoiceID], [PaymentReceived], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [Name] IN ('INV-1', 'INV-2') ORDER BY [Name]")
        Assert.Equal(True, dt.Rows(0)("PaymentReceived"))
        Assert.Equal(New Date(2024, 3, 5, 10, 30, 0), dt.Rows(0)("PaymentReceivedOn"))
        Assert.Equal(False, dt.Rows(1)("PaymentReceived"))
        Assert.Equal(DBNull.Value, dt.Rows(1)("PaymentReceivedOn"))

        ' A parameter name without '@' must surface as an ApplicationException whose message names
        ' the class, the table and the parameter.
        Dim ex = Assert.Throws(Of ApplicationException)(Sub() clsDbSMSalesInvoice.Update(intOther, New SqlParameter("PaymentReceived", True)))
        Assert.Equal("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": Parameter name missing leading '@'. Parameter: PaymentReceived", ex.Message)
    End Sub

    <Fact>
    Public Sub CustomerInsert_ReturnsTheNewKeyFromIdentity()
        ClearTables()
        AddParty(2, "First")
        ' The "First" row exists so that a wrong key would be noticed. Because identities are not
        ' reset, the expected key is read back as MAX(CustomerID) rather than written as a number.
        Dim intID = clsDbSMCustomer.Insert("Second", Nothing, Nothing, Nothing, New Date(2024, 1, 2), "tester", 1, Nothing, "EXT-2", 1, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Assert.Equal(CInt(Exec("SELECT MAX([CustomerID]) FROM [Customer]")), intID)
        Dim drRow = clsDbSMCustomer.GetDataRow(intID)
        Assert.Equal("Second", drRow.Name)
        Assert.Equal("EXT-2", drRow.ExternalReference)
        Assert.Equal(New Date(2024, 1, 2), drRow.CreatedOn)
    End Sub

    <Theory>
    <InlineData(True, "Database Connection Successful!")>
    <InlineData(False, "Database Connection Failure!")>
    Public Sub TestDatabaseConnection_ReportsWhetherTheServerAnswers(blnListening As Boolean, strExpected As String)
        Dim strPort As String = Port
        ' For the failure case, the OS picks a free port when the listener binds to port 0. The
        ' listener is then stopped, so nothing answers on that port when the window tries to
        ' connect.
        If Not blnListening Then
            Dim objFree As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            objFree.Start()
            strPort = CType(objFree.LocalEndpoint, Net.IPEndPoint).Port.ToString()
            objFree.Stop()
        End If
        ' Only the timeout is written here. Server, database and login come from the window's
        ' fields filled in below.
        WriteSettings(Row("BrivoRixSQLConnectionTimeOut", "30"))
        Using frm As New frmSettings()
            frm.Show()
            frm.tabControlMain.SelectedTab = frm.tabBrivoRix
            frm.txtBrivoRixServerName.Text = "127.0.0.1," & strPort
            frm.txtBrivoRixDatabase.Text = "BrivoRix"
            frm.rdbBrivoRixUseSQLAuth.Checked = True
            frm.txtBrivoRixUserName.Text = "sa"
            frm.txtBrivoRixPassword.Text = "x"
            Dim lstMessages = CollectMessageBoxes(Sub() frm.btnBrivoRixTestDBConnection.PerformClick())
            Assert.Equal({strExpected}, lstMessages.ToArray())
        End Using
        ' In both cases, settings.xml must afterwards hold the server name typed into the window.
        Assert.Contains("<BrivoRixSQLServerName>127.0.0.1," & strPort & "</BrivoRixSQLServerName>", File.ReadAllText(Path.Combine(ProgramDir, "settings.xml")))
    End Sub

End Class

''' <summary>
''' The sync service (-srv under mono-service) and the settings window's "Manually Sync Data":
''' customers and suppliers from the database stand-in to the Xero OAuth 2.0 stand-in, payment
''' status back.
''' </summary>
Public Class SyncServiceTests

    Private Const TENANT As String = "5a1e0000-0000-4000-8000-00000000a001"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own Xero store and log
    ''' folder.
    ''' </summary>
    Private ReadOnly m_strXero As String = NewTempDir()
    Private ReadOnly m_strLogs As String = NewTempDir()

    ''' <summary>The database seed, an organisation whose invoices INV-1 (paid 5 Mar 2024), INV-2
    ''' (authorised) and INV-5 (paid 1 Apr 2024) Xero knows, INV"4 that its filter cannot read, and a held token in both stores.</summary>
    Public Sub New()
        SeedParties()
        For Each strInvoice In {"INV-1", "INV-2", "INV-3", "INV""4", "INV-5"}
            AddInvoice(strInvoice, 1, False)
        Next
        Dim strOrg As String = Path.Combine(m_strXero, "Demo")
        Directory.CreateDirectory(strOrg)
        File.WriteAllText(Path.Combine(strOrg, "Organisation.json"), "{""OrganisationID"":""" & TENANT & """,""Name"":""Demo Co""}")
        ' Xero knows INV-1 and INV-5 as PAID with FullyPaidOnDate set, and INV-2 as AUTHORISED.
        ' INV-3 is absent from Xero altogether.
        File.WriteAllText(Path.Combine(strOrg, "Invoices.json"), "[{""InvoiceNumber"":""INV-1"",""Status"":""PAID"",""FullyPaidOnDate"":""2024-03-05T00:00:00""}," &
                          "{""InvoiceNumber"":""INV-2"",""Status"":""AUTHORISED""},{""InvoiceNumber"":""INV-5"",""Status"":""PAID"",""FullyPaidOnDate"":""2024-04-01T00:00:00""}]")
        ' The existing contact's name differs from the seeded customer's only in case, and it is
        ' marked as not a customer. The scheduled sync test expects this contact to be updated,
        ' keeping its ContactID and becoming a customer.
        File.WriteAllText(Path.Combine(strOrg, "Contacts.json"), "[{""ContactID"":""c0000000-0000-4000-8000-000000000001"",""Name"":""ACME PTY LTD"",""IsCustomer"":false}]")
        Dim strExpiry As String = Date.UtcNow.AddDays(1).ToString("yyyy-MM-ddTHH:mm:ssZ")
        File.WriteAllText(Path.Combine(m_strXero, ".tokens.json"), "{""held-token"":""" & strExpiry & """}")
        File.WriteAllText(Path.Combine(ProgramDir, "XeroOAuth20Tokens.json"), "{""AccessToken"":""held-token"",""RefreshToken"":""r"",""ExpiresAtUtc"":""" & strExpiry & """}")
    End Sub

    Private Sub WriteSyncSettings(strScheduleTime As String, ParamArray aPairs() As String)
        ' These defaults set a one-second interval, the schedule time and OAuth 2.0 with the fixed
        ' tenant. Pairs given by the caller, such as BrivoRixLastSyncedData, overwrite them the
        ' same way DbSettings does.
        Dim dic = DbSettings("LoggingFolder", m_strLogs, "ScheduleIntervalInSecond", "1", "BrivoRixSyncScheduleTime", strScheduleTime,
                             "XeroUseOAuth10", "false", "XeroOAuth20ClientID", "id", "XeroOAuth20ClientSecret", "secret",
                             "XeroOAuth20RedirectURL", "http://localhost:5000/callback", "XeroOAuth20TenantID", TENANT)
        For Each kv In Row(aPairs)
            dic(kv.Key) = kv.Value
        Next
        WriteSettings(dic)
    End Sub

    ''' <summary>The current minute as the schedule, once at least 20 seconds of it are left.</summary>
    Private Shared Function CurrentMinute() As String
        ' After second 40, the function sleeps into the next minute. For example, at 10:15:45 it
        ' sleeps 61 − 45 = 16 s to 10:16:01 and returns "10:16 AM". Otherwise at least 19 seconds
        ' of the current minute remain.
        If Date.Now.Second > 40 Then Threading.Thread.Sleep((61 - Date.Now.Second) * 1000)
        Return Date.Now.ToString("hh:mm tt")
    End Function

    ''' <summary>Runs the service until its log passes bDone (then intAfterMs more), stops it with
    ''' SIGTERM and returns the log.</summary>
    Private Function RunService(bDone As Func(Of String, Boolean), intAfterMs As Integer, intTimeoutSeconds As Integer) As String
        Dim strLock As String = Path.Combine(m_strLogs, "svc.lock")
        ' --no-daemon keeps mono-service in the foreground, so the started process is the one
        ' later sent SIGTERM. -l puts the lock file in this test's log folder, -d runs it from
        ' ProgramDir, and -srv goes to the program.
        Dim psi As New Diagnostics.ProcessStartInfo("mono-service", String.Format("--no-daemon -l:""{0}"" -d:""{1}"" ""{2}"" -srv", strLock, ProgramDir, ProgramExe))
        psi.UseShellExecute = False
        psi.EnvironmentVariables("LANG") = "en_AU.UTF-8"
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("XERO_STANDIN_DIR") = m_strXero
        Using p = Diagnostics.Process.Start(psi)
            Dim dtEnd = Date.Now.AddSeconds(intTimeoutSeconds)
            ' Polls the log every 200 ms until bDone holds or the timeout passes. Reaching the
            ' timeout is not a failure in itself; the assertions on the returned log decide the
            ' result.
            While Not bDone(ReadLog()) AndAlso Date.Now < dtEnd
                Threading.Thread.Sleep(200)
            End While
            Threading.Thread.Sleep(intAfterMs)
            ' SIGTERM lets mono-service stop the service normally, so the log gains its stopped
            ' line. The process must exit within 30 seconds.
            RunProcess("kill", "-TERM " & p.Id)
            Assert.True(p.WaitForExit(30000))
        End Using
        Return ReadLog()
    End Function

    Private Function ReadLog() As String
        Dim astrFiles = Directory.GetFiles(m_strLogs, "BrivoRixSyncServiceLog*")
        ' Single() fails the test if the service writes more than one log file.
        Return If(astrFiles.Length = 0, "", File.ReadAllText(astrFiles.Single()))
    End Function

    ''' <summary>Each log line without its time stamp.</summary>
    Private Shared Function LogLines(strLog As String) As String()
        ' Drops the first three space-separated words of each line, which are the time stamp. For
        ' example, "a b c INFO Sync Data Finished" becomes "INFO Sync Data Finished".
        Return strLog.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) String.Join(" ", l.Trim().Split(" "c).Skip(3))).ToArray()
    End Function

    Private Function XeroContacts() As Newtonsoft.Json.Linq.JArray
        Return Newtonsoft.Json.Linq.JArray.Parse(File.ReadAllText(Path.Combine(m_strXero, "Demo", "Contacts.json")))
    End Function

    ''' <summary>Invoice name → "paid|paid-on date" ("-" for NULL).</summary>
    Private Shared Function InvoiceStates() As String()
        ' CStr of the bit column gives "True" or "False", and a non-NULL date is cut to
        ' yyyy-MM-dd, so each invoice reads like "name|True|yyyy-MM-dd".
        Return Query("SELECT [Name], [PaymentReceived], [PaymentReceivedOn] FROM [SalesInvoice] ORDER BY [Name]").Rows.Cast(Of DataRow).
            Select(Function(r) CStr(r("Name")) & "|" & CStr(r("PaymentReceived")) & "|" & If(r("PaymentReceivedOn") Is DBNull.Value, "-", CDate(r("PaymentReceivedOn")).ToString("yyyy-MM-dd"))).ToArray()
    End Function

    ''' <summary>
    ''' The expected end state: INV-1 and INV-5 paid on the dates Xero holds, while INV-2
    ''' (authorised), INV-3 (not in Xero) and INV"4 (filter error) stay unpaid with no date. The
    ''' database's name ordering puts INV"4 first.
    ''' </summary>
    Private Shared ReadOnly m_astrSynced As String() = {"INV""4|False|-", "INV-1|True|2024-03-05", "INV-2|False|-", "INV-3|False|-", "INV-5|True|2024-04-01"}

    <Fact>
    Public Sub Service_AtTheScheduledMinute_SyncsContactsAndPaymentStatus()
        ' With the schedule set a minute ahead, the service starts and idles before syncing, so
        ' this checks that it waits for the scheduled minute. The 100-second timeout covers that
        ' wait.
        WriteSyncSettings(Date.Now.AddMinutes(1).ToString("hh:mm tt"))
        Dim strLog = RunService(Function(s) s.Contains("Sync Data Finished"), 0, 100)

        Assert.Equal({"INFO BrivoRix Sync Service has been started.",
                      "INFO Sync Customer to Xero - Start", "INFO Sync Customer to Xero - Finished",
                      "INFO Sync Suppier to Xero - Start", "INFO Sync Suppier to Xero - Finished",
                      "INFO Sync Payment Status from Xero To BrivoRix - Start",
                      "ERROR Error in update payment status for invoice#: INV""4. Error:",
                      "INFO Sync Payment Status from Xero To BrivoRix - Finished", "INFO Sync Data Finished",
                      "INFO BrivoRix Sync Service has been stopped."}, LogLines(strLog).Select(Function(l) If(l.StartsWith("ERROR"), l.Substring(0, l.IndexOf("Error:") + 6), l)).ToArray())
        ' The Xero contact of the same name (other case) is updated, the others are created.
        Dim arrContacts = XeroContacts()
        ' The customer matched by name keeps the ContactID it already had in Xero. The other three
        ' are new contacts, whose generated IDs are not compared.
        Assert.Equal({"Acme Pty Ltd|c0000000-0000-4000-8000-000000000001|True|False", "Bare Customer||True|False",
                      "Plain Supplier||False|True", "Steel Supplies||False|True"},
                     arrContacts.Select(Function(c) c("Name").ToString() & "|" & If(c("Name").ToString() = "Acme Pty Ltd", c("ContactID").ToString(), "") & "|" & c("IsCustomer").ToString() & "|" & c("IsSupplier").ToString()).OrderBy(Function(s) s).ToArray())
        Dim objAcme = arrContacts.Single(Function(c) c("Name").ToString() = "Acme Pty Ltd")
        ' The expected phone mapping from the seeded columns is DEFAULT from CompanyNumber, MOBILE
        ' from MobileNumber, DDI from HomeNumber and FAX from Fax. Both POBOX and STREET addresses
        ' carry Line1 and the postcode.
        Assert.Equal("Ann|Lee|ann@example.com|DEFAULT=03 9000 0001,MOBILE=0400 000 003,DDI=03 9000 0002,FAX=03 9000 0004|POBOX=1 Main St 3000,STREET=1 Main St 3000",
                     String.Join("|", objAcme("FirstName"), objAcme("LastName"), objAcme("EmailAddress"),
                                 String.Join(",", objAcme("Phones").Select(Function(p) p("PhoneType").ToString() & "=" & p("PhoneNumber").ToString())),
                                 String.Join(",", objAcme("Addresses").Select(Function(a) a("AddressType").ToString() & "=" & a("AddressLine1").ToString() & " " & a("PostalCode").ToString()))))
        Assert.Equal(m_astrSynced, InvoiceStates())
        Dim strSynced As String = clsSettings.LoadSettings().BrivoRixLastSyncedData
        ' BrivoRixLastSyncedData must parse as a time less than three minutes ago.
        Assert.True((Date.Now - Date.Parse(strSynced)).TotalMinutes < 3, strSynced)
    End Sub

    ''' <summary>Only a tick in the scheduled minute runs, and only once a minute has passed since
    ''' the last sync (so later ticks of the same minute do not run again).</summary>
    <Theory>
    <InlineData(0, False, 1)>
    <InlineData(2, False, 0)>
    <InlineData(0, True, 0)>
    Public Sub Service_RunsOnlyInTheScheduledMinuteAndOnce(intMinutesAhead As Integer, blnJustSynced As Boolean, intRuns As Integer)
        Dim strSchedule As String = CurrentMinute()
        ' Case (0, not synced) runs once in the current minute. Case (2 minutes ahead) never
        ' reaches its minute within the 30-second timeout. Case (0, synced 5 s ago) falls within a
        ' minute of the last sync, so it does not run.
        strSchedule = Date.Parse(strSchedule).AddMinutes(intMinutesAhead).ToString("hh:mm tt")
        ' The last-synced value is written as day/month/year with a 12-hour clock. The old date
        ' makes a run due straight away.
        WriteSyncSettings(strSchedule, "BrivoRixLastSyncedData", If(blnJustSynced, Date.Now.AddSeconds(-5), New Date(2013, 10, 4)).ToString("dd/MM/yyyy hh:mm:ss tt"))
        ' With no run expected it waits for the started line; otherwise it waits for the finished
        ' line. It then keeps ticking for 4 s more, so a second run in the same minute would show
        ' in the counts.
        Dim strLog = RunService(Function(s) s.Contains(If(intRuns = 0, "started.", "Sync Data Finished")), 4000, 30)
        Assert.Contains("BrivoRix Sync Service has been started.", strLog)
        Assert.Equal(intRuns, LogLines(strLog).Count(Function(l) l = "INFO Sync Customer to Xero - Start"))
        Assert.Equal(intRuns, LogLines(strLog).Count(Function(l) l = "INFO Sync Data Finished"))
        ' Contacts.json holds four contacts only if a run happened. With no run it keeps the
        ' single seeded contact.
        Assert.Equal(intRuns = 1, File.Exists(Path.Combine(m_strXero, "Demo", "Contacts.json")) AndAlso XeroContacts().Count = 4)
    End Sub

    <Fact>
    Public Sub Service_FailingStep_LogsItsErrorAndTheLaterStepsRun()
        AddParty(2, "")
        WriteSyncSettings(CurrentMinute())
        Dim strLog = RunService(Function(s) s.Contains("Sync Data Finished"), 0, 30)
        Dim astrLines = LogLines(strLog)
        Assert.Contains("ERROR Sync Customer to Xero Error: A validation exception occurred: a new contact must have a Name.", astrLines)
        Assert.DoesNotContain("INFO Sync Customer to Xero - Finished", astrLines)
        Assert.Contains("INFO Sync Suppier to Xero - Finished", astrLines)
        ' No customer is written: the existing contact keeps its upper-case name, and neither the
        ' bare customer nor the empty one appears. Both suppliers are added.
        Assert.Equal({"ACME PTY LTD", "Plain Supplier", "Steel Supplies"}, XeroContacts().Select(Function(c) c("Name").ToString()).OrderBy(Function(s) s).ToArray())
        Assert.Equal(m_astrSynced, InvoiceStates())
    End Sub

    <Fact>
    Public Sub ManuallySyncData_RunsTheSameStepsAndShowsEachError()
        AddParty(2, "")
        WriteSyncSettings("11:00 PM")
        Environment.SetEnvironmentVariable("XERO_STANDIN_DIR", m_strXero)
        Using frm As New frmSettings()
            frm.Show()
            frm.tabControlMain.SelectedTab = frm.tabBrivoRix
            Dim lstMessages = CollectMessageBoxes(Sub() frm.btnBrivoRixManuallySycData.PerformClick())
            ' The test expects one message box for the failing customer step and one at the end.
            ' The status label must be left empty afterwards.
            Assert.Equal({"Sync Customer Error: A validation exception occurred: a new contact must have a Name.", "Synced Finished"}, lstMessages.ToArray())
            Assert.Equal("", frm.lblBrivoRixSyncDataStatus.Text)
        End Using
        Assert.Equal({"ACME PTY LTD", "Plain Supplier", "Steel Supplies"}, XeroContacts().Select(Function(c) c("Name").ToString()).OrderBy(Function(s) s).ToArray())
        Assert.Equal(m_astrSynced, InvoiceStates())
    End Sub

End Class
