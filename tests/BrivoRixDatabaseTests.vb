Imports System.Data
Imports System.Data.SqlClient
Imports BrivoRix.MYOBLiveInterface

''' <summary>
''' Seeds the BrivoRix database stand-in (started by run-tests.sh on 127.0.0.1,$BRIVORIX_SQL_PORT,
''' user sa / password x) with SqlClient and parameters.
''' </summary>
Public Module BrivoRixDb

    Public ReadOnly Property Port As String
        Get
            Dim strPort As String = Environment.GetEnvironmentVariable("BRIVORIX_SQL_PORT")
            Return If(String.IsNullOrEmpty(strPort), "14330", strPort)
        End Get
    End Property

    ''' <summary>The settings that point the program at the stand-in, plus any others given.</summary>
    Public Function DbSettings(ParamArray aPairs() As String) As Dictionary(Of String, String)
        Dim dic = Row("BrivoRixSQLServerName", "127.0.0.1," & Port, "BrivoRixSQLDBName", "BrivoRix", "BrivoRixSQLUseWindowAuth", "false",
                      "BrivoRixSQLUserName", "sa", "BrivoRixSQLUserPass", "x", "BrivoRixSQLConnectionTimeOut", "30")
        For Each kv In Row(aPairs)
            dic(kv.Key) = kv.Value
        Next
        Return dic
    End Function

    Private ReadOnly Property ConnectionString As String
        Get
            Return "Data Source=127.0.0.1," & Port & "; Initial Catalog=BrivoRix; User ID=sa; Password=x"
        End Get
    End Property

    ''' <summary>Runs one statement with @p0, @p1... bound to the values; returns SELECT's first value.</summary>
    Public Function Exec(strSql As String, ParamArray aValues() As Object) As Object
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(strSql, cn)
                For i As Integer = 0 To aValues.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(aValues(i), DBNull.Value))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function Query(strSql As String, ParamArray aValues() As Object) As DataTable
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(strSql, cn)
                For i As Integer = 0 To aValues.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(aValues(i), DBNull.Value))
                Next
                Dim dt As New DataTable
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function

    Public Sub ClearTables()
        For Each strTable In {"Contact", "Address", "SalesInvoice", "Customer", "Supplier"}
            Exec("DELETE FROM [" & strTable & "]")
        Next
    End Sub

    ''' <summary>A customer (intSourceType 2) or supplier (3) row; returns its key.</summary>
    Public Function AddParty(intSourceType As Integer, strName As String) As Integer
        If intSourceType = 2 Then
            Return CInt(Exec("INSERT INTO [Customer] ([Name], [Version], [CurrencyID]) VALUES (@p0, 1, 1); SELECT @@Identity", strName))
        End If
        Return CInt(Exec("INSERT INTO [Supplier] ([Name], [CurrencyID], [System], [SystemKey], [Version], [IsMill], [IsTransport]) VALUES (@p0, 1, 0, 0, 1, 0, 0); SELECT @@Identity", strName))
    End Function

    ''' <summary>An address of the party with a contact (primary or not) on it; returns the AddressID.</summary>
    Public Function AddContact(intSourceType As Integer, intKey As Integer, blnPrimary As Boolean, strFirst As String, strSurname As String, strLine1 As String) As Integer
        Dim intAddressID = CInt(Exec("INSERT INTO [Address] ([SourceKey], [AddressSourceTypeID], [Line1], [Line2], [Postcode], [Country]) VALUES (@p0, @p1, @p2, 'Level 2', '3000', 'Australia'); SELECT @@Identity",
                                     intKey, intSourceType, strLine1))
        Exec("INSERT INTO [Contact] ([AddressID], [PrimaryContact], [FirstName], [Surname], [CompanyNumber], [HomeNumber], [MobileNumber], [Fax], [Email1]) VALUES (@p0, @p1, @p2, @p3, '03 9000 0001', '03 9000 0002', '0400 000 003', '03 9000 0004', @p4)",
             intAddressID, blnPrimary, strFirst, strSurname, strFirst.ToLower() & "@example.com")
        Return intAddressID
    End Function

    ''' <summary>An invoice; returns its key.</summary>
    Public Function AddInvoice(strName As String, intStatusID As Integer, blnPaid As Boolean) As Integer
        Return CInt(Exec("INSERT INTO [SalesInvoice] ([Name], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [Exported], [Version], [PaymentReceived]) VALUES (@p0, 1, @p1, @p2, 1, 0, 1, @p3); SELECT @@Identity",
                         strName, New Date(2024, 3, 1), intStatusID, blnPaid))
    End Function

    ''' <summary>Two customers and two suppliers, one of each with an address and its primary contact
    ''' (the customer's address also holds a second, non-primary contact).</summary>
    Public Sub SeedParties()
        ClearTables()
        Dim intAcme = AddParty(2, "Acme Pty Ltd")
        Dim intAddress = AddContact(2, intAcme, True, "Ann", "Lee", "1 Main St")
        Exec("INSERT INTO [Contact] ([AddressID], [PrimaryContact], [FirstName]) VALUES (@p0, 0, 'Old')", intAddress)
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
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(v Is DBNull.Value, "-", v.ToString())))).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub GetCustomersAndSuppliers_GiveEachWithItsPrimaryContactAndAddress()
        SeedParties()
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
        Dim intOpen = AddInvoice("INV-1", 1, False)
        Dim intOther = AddInvoice("INV-2", 2, False)
        AddInvoice("INV-3", 3, False)
        AddInvoice("INV-4", 1, True)
        Assert.Equal({intOpen & "|INV-1", intOther & "|INV-2"}, Rows(clsDbSMSalesInvoice.GetUnPaidSaleInvoices()))

        clsDbSMSalesInvoice.Update(intOpen, New SqlParameter("@PaymentReceived", True), New SqlParameter("@PaymentReceivedOn", New Date(2024, 3, 5, 10, 30, 0)))
        Assert.Equal({intOther & "|INV-2"}, Rows(clsDbSMSalesInvoice.GetUnPaidSaleInvoices()))
        Dim dt = Query("SELECT [SalesInvoiceID], [PaymentReceived], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [Name] IN ('INV-1', 'INV-2') ORDER BY [Name]")
        Assert.Equal(True, dt.Rows(0)("PaymentReceived"))
        Assert.Equal(New Date(2024, 3, 5, 10, 30, 0), dt.Rows(0)("PaymentReceivedOn"))
        Assert.Equal(False, dt.Rows(1)("PaymentReceived"))
        Assert.Equal(DBNull.Value, dt.Rows(1)("PaymentReceivedOn"))

        Dim ex = Assert.Throws(Of ApplicationException)(Sub() clsDbSMSalesInvoice.Update(intOther, New SqlParameter("PaymentReceived", True)))
        Assert.Equal("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": Parameter name missing leading '@'. Parameter: PaymentReceived", ex.Message)
    End Sub

    <Fact>
    Public Sub CustomerInsert_ReturnsTheNewKeyFromIdentity()
        ClearTables()
        AddParty(2, "First")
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
        If Not blnListening Then
            Dim objFree As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            objFree.Start()
            strPort = CType(objFree.LocalEndpoint, Net.IPEndPoint).Port.ToString()
            objFree.Stop()
        End If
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
        Assert.Contains("<BrivoRixSQLServerName>127.0.0.1," & strPort & "</BrivoRixSQLServerName>", File.ReadAllText(Path.Combine(ProgramDir, "settings.xml")))
    End Sub

End Class
