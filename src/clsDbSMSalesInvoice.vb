' Writes new rows into the SalesInvoice table of a SQL Server database through ADO.NET in three
' ways: from separate arguments with the key left to the server and returned, from separate
' arguments with the key supplied by the caller, and from a row object whose generated key is
' written back into it. Each routine builds one fixed parameterised INSERT, opens its own
' connection from the shared connection string g_strConnectionStringBrivoRix, binds one parameter
' per column and executes. The two key-generating routines then query @@Identity on that same
' still-open connection. Any failure other than a thread abort is rethrown as an
' ApplicationException that names the routine and wraps the original error.
Option Explicit On
Option Strict On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Partial Friend NotInheritable Class clsDbSMSalesInvoice
#Region "Insert Records"


    ''' <summary>
    ''' Inserts one invoice from the given values, lets the database assign SalesInvoiceID and
    ''' returns that new key. String and Nullable(Of T) arguments that are Nothing become SQL NULL.
    ''' strName and the Integer, Boolean and InvoiceDate arguments are bound as given, so strName
    ''' needs a value, because a parameter whose Value is Nothing is not sent as SQL NULL. For
    ''' example, intCustomerBillingAddressID = Nothing with intCurrencyID = 3 stores NULL and 3 in
    ''' those columns.
    ''' </summary>
    Friend Shared Function Insert(ByVal strName As String _
        , ByVal strDescription As String _
        , ByVal intSalesInvoiceTypeID As Integer _
        , ByVal dtInvoiceDate As DateTime _
        , ByVal intStatusID As Integer _
        , ByVal intCustomerID As Integer _
        , ByVal intCustomerBillingAddressID As Nullable(Of Integer) _
        , ByVal strCustomerReference As String _
        , ByVal intOrderCategory As Nullable(Of Integer) _
        , ByVal intCurrencyID As Nullable(Of Integer) _
        , ByVal dtExchangeRateDate As Nullable(Of DateTime) _
        , ByVal dblExchangeRate As Nullable(Of Double) _
        , ByVal intPaymentTermsID As Nullable(Of Integer) _
        , ByVal dtPaymentDueBy As Nullable(Of DateTime) _
        , ByVal intTaxCodeID As Nullable(Of Integer) _
        , ByVal intContractID As Nullable(Of Integer) _
        , ByVal strNotes As String _
        , ByVal blnExported As Boolean _
        , ByVal strExportedBy As String _
        , ByVal dtExportedOn As Nullable(Of DateTime) _
        , ByVal strCreatedBy As String _
        , ByVal dtCreatedOn As Nullable(Of DateTime) _
        , ByVal strUpdatedBy As String _
        , ByVal dtUpdatedOn As Nullable(Of DateTime) _
        , ByVal intVersion As Integer _
        , ByVal blnPaymentReceived As Boolean _
        , ByVal strPaymentReceivedBy As String _
        , ByVal dtPaymentReceivedOn As Nullable(Of DateTime) _
        ) As Integer
        ' Every error raised below, from opening the connection to reading the new key, ends up in
        ' the Catch clauses at the end.
        Try
            Dim strSQL As String
            ' The column list and the VALUES list are paired by position, while the parameters
            ' bound below match the @names by name. Adding a column means adding it to both lists
            ' here and adding one Parameters.Add for it, or the server reports a parameter that
            ' was not declared.
            strSQL = "INSERT INTO [SalesInvoice] ([Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]) VALUES (@Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"

            ' A new connection is opened for each call, and this Using block disposes it even when
            ' an exception escapes, so nothing stays open between calls.
            Using cnDb As SqlConnection = New SqlConnection(g_strConnectionStringBrivoRix)
                cnDb.Open()
                ' The INSERT runs as its own statement with no explicit transaction, so it is
                ' committed as soon as ExecuteNonQuery returns.
                Using cmdDb As SqlCommand = New SqlCommand(strSQL, cnDb)
                    ' strName is bound directly with no Nothing check, unlike the optional strings
                    ' below.
                    cmdDb.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    ' Each optional value follows the same pattern: Nothing is replaced by
                    ' DBNull.Value, which ADO.NET sends as SQL NULL, and otherwise the value
                    ' itself is bound.
                    If strDescription Is Nothing Then
                        cmdDb.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
                    End If
                    cmdDb.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID
                    ' InvoiceDate is bound as SQL datetime, whose range starts in the year 1753,
                    ' so the server rejects a DateTime left at its default value and the error
                    ' surfaces as an ApplicationException.
                    cmdDb.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate
                    cmdDb.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID
                    cmdDb.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                    ' For a Nullable(Of Integer), Is Nothing is true exactly when HasValue is
                    ' False. In the Else branch, boxing the Nullable stores the plain Integer, so
                    ' the parameter receives, for example, 42 rather than a wrapper.
                    If intCustomerBillingAddressID Is Nothing Then
                        cmdDb.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID
                    End If
                    If strCustomerReference Is Nothing Then
                        cmdDb.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
                    End If
                    If intOrderCategory Is Nothing Then
                        cmdDb.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory
                    End If
                    If intCurrencyID Is Nothing Then
                        cmdDb.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                    End If
                    If dtExchangeRateDate Is Nothing Then
                        cmdDb.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate
                    End If
                    ' ExchangeRate is bound as SQL float, the server type that holds a Double
                    ' without loss.
                    If dblExchangeRate Is Nothing Then
                        cmdDb.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate
                    End If
                    If intPaymentTermsID Is Nothing Then
                        cmdDb.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                    End If
                    If dtPaymentDueBy Is Nothing Then
                        cmdDb.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy
                    End If
                    If intTaxCodeID Is Nothing Then
                        cmdDb.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                    End If
                    If intContractID Is Nothing Then
                        cmdDb.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID
                    End If
                    If strNotes Is Nothing Then
                        cmdDb.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                    End If
                    ' Boolean columns have no NULL case here: False is stored as bit 0 and True as
                    ' 1.
                    cmdDb.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported
                    If strExportedBy Is Nothing Then
                        cmdDb.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
                    End If
                    If dtExportedOn Is Nothing Then
                        cmdDb.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn
                    End If
                    ' CreatedBy, CreatedOn, UpdatedBy and UpdatedOn are stored exactly as passed.
                    ' Nothing in this routine fills in the current user or time, so a Nothing date
                    ' here becomes NULL.
                    If strCreatedBy Is Nothing Then
                        cmdDb.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                    End If
                    If dtCreatedOn Is Nothing Then
                        cmdDb.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                    End If
                    If strUpdatedBy Is Nothing Then
                        cmdDb.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                    End If
                    If dtUpdatedOn Is Nothing Then
                        cmdDb.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                    End If
                    ' Version is always written from the argument; this routine neither computes
                    ' nor increments it.
                    cmdDb.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                    cmdDb.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived
                    If strPaymentReceivedBy Is Nothing Then
                        cmdDb.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
                    End If
                    If dtPaymentReceivedOn Is Nothing Then
                        cmdDb.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn
                    End If
                    ' ExecuteNonQuery either inserts the single row or throws; the row count it
                    ' returns is not used.
                    cmdDb.ExecuteNonQuery()
                End Using
                ' SELECT @@Identity returns the last identity value produced in this connection's
                ' session. It must therefore run on cnDb after the INSERT and before the
                ' connection closes; on a fresh connection it would return NULL.
                Using cmdDb As SqlCommand = New SqlCommand("SELECT @@Identity", cnDb)
                    ' ExecuteScalar returns an Object, here a Decimal because @@Identity is
                    ' numeric, and Option Strict requires the explicit CType to Integer: a key of
                    ' 42 comes back as 42D and is returned as 42. A NULL result arrives as DBNull,
                    ' which CType cannot convert, and the Catch below wraps that cast error.
                    Insert = CType(cmdDb.ExecuteScalar, Integer)
                End Using
                ' Close runs only on success; on an exception the enclosing Using still disposes
                ' the connection.
                cnDb.Close()
            End Using

        Catch Ex As System.Threading.ThreadAbortException
            ' ThreadAbortException is rethrown unchanged, so an aborting thread is not reported as
            ' a database error. This clause must stay before the general Exception clause, which
            ' would otherwise catch it.
            Throw
        Catch Ex As Exception
            ' Every other failure, whether from the connection, the SQL or a conversion, becomes
            ' an ApplicationException. Its message names this routine and the table, followed by
            ' the original message, and the original is kept as InnerException for the caller.
            Throw (New ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & Ex.Message, Ex))
        End Try
    End Function
    ''' <summary>
    ''' Inserts one invoice whose SalesInvoiceID the caller chooses, and returns nothing because the
    ''' key is already known. Arguments are handled as in the key-generating Insert: optional values
    ''' that are Nothing are stored as SQL NULL. No check is made for an existing row with the same
    ''' ID, so whatever the table's constraints or identity settings do with an explicit or repeated
    ''' key comes back from the server as an error wrapped in an ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal intSalesInvoiceID As Integer _
        , ByVal strName As String _
        , ByVal strDescription As String _
        , ByVal intSalesInvoiceTypeID As Integer _
        , ByVal dtInvoiceDate As DateTime _
        , ByVal intStatusID As Integer _
        , ByVal intCustomerID As Integer _
        , ByVal intCustomerBillingAddressID As Nullable(Of Integer) _
        , ByVal strCustomerReference As String _
        , ByVal intOrderCategory As Nullable(Of Integer) _
        , ByVal intCurrencyID As Nullable(Of Integer) _
        , ByVal dtExchangeRateDate As Nullable(Of DateTime) _
        , ByVal dblExchangeRate As Nullable(Of Double) _
        , ByVal intPaymentTermsID As Nullable(Of Integer) _
        , ByVal dtPaymentDueBy As Nullable(Of DateTime) _
        , ByVal intTaxCodeID As Nullable(Of Integer) _
        , ByVal intContractID As Nullable(Of Integer) _
        , ByVal strNotes As String _
        , ByVal blnExported As Boolean _
        , ByVal strExportedBy As String _
        , ByVal dtExportedOn As Nullable(Of DateTime) _
        , ByVal strCreatedBy As String _
        , ByVal dtCreatedOn As Nullable(Of DateTime) _
        , ByVal strUpdatedBy As String _
        , ByVal dtUpdatedOn As Nullable(Of DateTime) _
        , ByVal intVersion As Integer _
        , ByVal blnPaymentReceived As Boolean _
        , ByVal strPaymentReceivedBy As String _
        , ByVal dtPaymentReceivedOn As Nullable(Of DateTime) _
        )
        Try
            Dim strSQL As String
            ' Same statement as the key-generating Insert, with SalesInvoiceID added at the front
            ' of both lists. The three routines' column lists must be kept in step whenever the
            ' table changes.
            strSQL = "INSERT INTO [SalesInvoice] ([SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]) VALUES (@SalesInvoiceID, @Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"

            Using cnDb As SqlConnection = New SqlConnection(g_strConnectionStringBrivoRix)
                cnDb.Open()
                Using cmdDb As SqlCommand = New SqlCommand(strSQL, cnDb)
                    ' The caller's key is bound as Int with no range or existence check.
                    cmdDb.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                    cmdDb.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    ' The Nothing-to-DBNull mapping mirrors the first overload parameter for
                    ' parameter, so a change to how one column is handled must be made in both.
                    If strDescription Is Nothing Then
                        cmdDb.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
                    End If
                    cmdDb.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID
                    cmdDb.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate
                    cmdDb.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID
                    cmdDb.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                    If intCustomerBillingAddressID Is Nothing Then
                        cmdDb.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID
                    End If
                    If strCustomerReference Is Nothing Then
                        cmdDb.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
                    End If
                    If intOrderCategory Is Nothing Then
                        cmdDb.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory
                    End If
                    If intCurrencyID Is Nothing Then
                        cmdDb.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                    End If
                    If dtExchangeRateDate Is Nothing Then
                        cmdDb.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate
                    End If
                    If dblExchangeRate Is Nothing Then
                        cmdDb.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate
                    End If
                    If intPaymentTermsID Is Nothing Then
                        cmdDb.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                    End If
                    If dtPaymentDueBy Is Nothing Then
                        cmdDb.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy
                    End If
                    If intTaxCodeID Is Nothing Then
                        cmdDb.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                    End If
                    If intContractID Is Nothing Then
                        cmdDb.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID
                    End If
                    If strNotes Is Nothing Then
                        cmdDb.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                    End If
                    cmdDb.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported
                    If strExportedBy Is Nothing Then
                        cmdDb.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
                    End If
                    If dtExportedOn Is Nothing Then
                        cmdDb.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn
                    End If
                    If strCreatedBy Is Nothing Then
                        cmdDb.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                    End If
                    If dtCreatedOn Is Nothing Then
                        cmdDb.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                    End If
                    If strUpdatedBy Is Nothing Then
                        cmdDb.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                    End If
                    If dtUpdatedOn Is Nothing Then
                        cmdDb.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                    End If
                    cmdDb.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                    cmdDb.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived
                    If strPaymentReceivedBy Is Nothing Then
                        cmdDb.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
                    End If
                    If dtPaymentReceivedOn Is Nothing Then
                        cmdDb.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn
                    End If
                    ' No identity query follows this statement, so there is no result to read.
                    cmdDb.ExecuteNonQuery()
                End Using
                ' Reached only on success; otherwise the Using block disposes the connection.
                cnDb.Close()
            End Using

        Catch Ex As System.Threading.ThreadAbortException
            Throw
        Catch Ex As Exception
            ' The message uses the same routine name as the other overload, so the text alone does
            ' not tell the two Insert versions apart; the outer exception's stack trace shows
            ' which one was called.
            Throw (New ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & Ex.Message, Ex))
        End Try
    End Sub
    ''' <summary>
    ''' Inserts the values held in drRow, then writes the database-assigned SalesInvoiceID back into
    ''' the same row, so the caller's object carries its new key afterwards. Values are read by
    ''' column name and bound as they are, with no Nothing check. A DBNull in the row goes through
    ''' as SQL NULL, and every column name read here must exist in the row.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbSMSalesInvoice.clsDrSMSalesInvoice)
        Try
            Dim strSQL As String
            ' The column list is identical to the key-generating Insert; SalesInvoiceID is left
            ' out so the server assigns it.
            strSQL = "INSERT INTO [SalesInvoice] ([Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]) VALUES (@Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"

            Using cnDb As SqlConnection = New SqlConnection(g_strConnectionStringBrivoRix)
                cnDb.Open()
                Using cmdDb As SqlCommand = New SqlCommand(strSQL, cnDb)
                    ' Each value is passed through as an Object, so ADO.NET converts it to the
                    ' declared SqlDbType when the command runs. A value that can't be converted
                    ' surfaces as an error from ExecuteNonQuery.
                    cmdDb.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
                    cmdDb.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow("Description")
                    cmdDb.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow("SalesInvoiceTypeID")
                    cmdDb.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow("InvoiceDate")
                    cmdDb.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow("StatusID")
                    cmdDb.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
                    cmdDb.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow("CustomerBillingAddressID")
                    cmdDb.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow("CustomerReference")
                    cmdDb.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow("OrderCategory")
                    cmdDb.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
                    cmdDb.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow("ExchangeRateDate")
                    cmdDb.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow("ExchangeRate")
                    cmdDb.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
                    cmdDb.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow("PaymentDueBy")
                    cmdDb.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
                    cmdDb.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow("ContractID")
                    cmdDb.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow("Notes")
                    ' Exported and PaymentReceived take whatever the row holds, including DBNull,
                    ' unlike the Boolean arguments of the Insert overloads.
                    cmdDb.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow("Exported")
                    cmdDb.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow("ExportedBy")
                    cmdDb.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow("ExportedOn")
                    cmdDb.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
                    cmdDb.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
                    cmdDb.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
                    cmdDb.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
                    cmdDb.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
                    cmdDb.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow("PaymentReceived")
                    cmdDb.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow("PaymentReceivedBy")
                    cmdDb.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow("PaymentReceivedOn")
                    ' The row is committed here. If reading the key below then fails, the inserted
                    ' row stays in the table but drRow keeps its previous SalesInvoiceID.
                    cmdDb.ExecuteNonQuery()
                End Using
                ' The same session rule as in Insert applies: @@Identity must be read on cnDb
                ' right after the INSERT.
                Using cmdDb As SqlCommand = New SqlCommand("SELECT @@Identity", cnDb)
                    ' The raw Object from ExecuteScalar is stored without CType, so any conversion
                    ' to the row's column type is left to drRow. A NULL identity would be stored
                    ' as DBNull.
                    drRow("SalesInvoiceID") = cmdDb.ExecuteScalar()
                End Using
                ' Reached only on success; otherwise the Using block disposes the connection.
                cnDb.Close()
            End Using

        Catch Ex As System.Threading.ThreadAbortException
            ' Rethrown unchanged for the same reason as in Insert, and it must likewise stay ahead
            ' of the general clause.
            Throw
        Catch Ex As Exception
            ' Wrapped the same way as in Insert, with this routine's name in the message so
            ' failures here can be told apart from those of the two Insert overloads.
            Throw (New ApplicationException("clsDbSMSalesInvoice.InsertAutoKeys: Error inserting record to table ""SalesInvoice"": " & Ex.Message, Ex))
        End Try
    End Sub

#End Region

End Class
