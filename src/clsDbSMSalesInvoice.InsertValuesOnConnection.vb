' Writes one new invoice row into the SalesInvoice table by three routes that bind the same
' columns by name and wrap failures the same way. InsertManualKeys takes every value, the key
' included, from a row object and runs on a connection it opens and closes itself. The Insert
' function leaves SalesInvoiceID to the database and reads the generated key back with SELECT
' @@Identity on the caller's connection. The Insert sub writes a key the caller chooses, also on
' the caller's connection. In the two overloads an optional argument of Nothing becomes
' DBNull.Value, while InsertManualKeys passes the row's values through unchanged.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSalesInvoice

#Region "Create Insert Methods"

    ''' <summary>
    ''' Inserts the row held by drRow using the SalesInvoiceID already stored in it, so the caller
    ''' picks the key and nothing is read back or returned. Each of the 29 columns is read by name
    ''' through drRow.Item, so every one of those names must be readable from the row or the call
    ''' fails before any SQL runs.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(
          drRow As clsDrSMSalesInvoice)
        Try
            '------------------------------------------------------------------------------------------------------------------------------
            'Update the SalesInvoice table
            '------------------------------------------------------------------------------------------------------------------------------
            Dim strSQL As String
            ' The column list and the VALUES list must line up one for one (29 each). Parameters
            ' are matched by name, so the order of the Parameters.Add calls below is free, but a
            ' column added here needs both a placeholder and a matching parameter, or SQL Server
            ' reports the parameter as not supplied.
            strSQL = "INSERT INTO [SalesInvoice] " _
                          & "([SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], " _
                          & "[CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], " _
                          & "[ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], " _
                          & "[ExportedBy], [ExportedOn], [CreatedBy], " _
                          & "[CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
                          & "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" _
                          & ") " _
                          & "VALUES " _
                          & "(@SalesInvoiceID, @Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, " _
                          & "@CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, " _
                          & "@ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, " _
                          & "@Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, " _
                          & "@PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn" _
                          & ")"

            ' This method opens its own connection from g_strConnectionStringBrivoRix, unlike the
            ' two Insert overloads. It therefore cannot share a caller's connection or take part
            ' in work already open on one.
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionStringBrivoRix)
                ' The connection must be open before ExecuteNonQuery; executing a command on a
                ' closed SqlConnection throws InvalidOperationException.
                scConnection.Open()
                Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                    '------------------------------------------------------------------------------------------------------------------------------
                    'Set the parameters.
                    '------------------------------------------------------------------------------------------------------------------------------
                    cmdToExecute.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = drRow.Item("SalesInvoiceID")
                    ' Each value goes from drRow.Item into its parameter with no conversion. A
                    ' parameter whose Value is Nothing counts as not supplied and the whole INSERT
                    ' is rejected, so empty columns have to arrive as DBNull.Value; the two
                    ' overloads below do that mapping themselves instead.
                    cmdToExecute.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow.Item("Name")
                    cmdToExecute.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow.Item("Description")
                    cmdToExecute.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow.Item("SalesInvoiceTypeID")
                    ' SqlDbType.DateTime has a narrower range than a .NET Date and rounds to about
                    ' a 300th of a second; Date.MinValue, the value of an unset Date, is out of
                    ' range and fails at execution time, surfacing as the ApplicationException
                    ' below.
                    cmdToExecute.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow.Item("InvoiceDate")
                    cmdToExecute.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow.Item("StatusID")
                    cmdToExecute.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow.Item("CustomerID")
                    cmdToExecute.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow.Item("CustomerBillingAddressID")
                    cmdToExecute.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow.Item("CustomerReference")
                    cmdToExecute.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow.Item("OrderCategory")
                    cmdToExecute.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow.Item("CurrencyID")
                    cmdToExecute.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow.Item("ExchangeRateDate")
                    ' SqlDbType.Float is an 8-byte floating value, the same width as a .NET
                    ' Double, so an exchange rate such as 1.25 is stored as 1.25 with no
                    ' narrowing.
                    cmdToExecute.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow.Item("ExchangeRate")
                    cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow.Item("PaymentTermsID")
                    cmdToExecute.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow.Item("PaymentDueBy")
                    cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow.Item("TaxCodeID")
                    cmdToExecute.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow.Item("ContractID")
                    cmdToExecute.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow.Item("Notes")
                    ' A Boolean True is stored as bit 1 and False as bit 0.
                    cmdToExecute.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow.Item("Exported")
                    cmdToExecute.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow.Item("ExportedBy")
                    cmdToExecute.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow.Item("ExportedOn")
                    cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow.Item("CreatedBy")
                    cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow.Item("CreatedOn")
                    cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow.Item("UpdatedBy")
                    cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow.Item("UpdatedOn")
                    ' Version is written exactly as the row holds it; this insert neither sets nor
                    ' checks it.
                    cmdToExecute.Parameters.Add("@Version", SqlDbType.Int).Value = drRow.Item("Version")
                    cmdToExecute.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow.Item("PaymentReceived")
                    cmdToExecute.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow.Item("PaymentReceivedBy")
                    cmdToExecute.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow.Item("PaymentReceivedOn")

                    '------------------------------------------------------------------------------------------------------------------------------
                    'Execute the NonQuery.
                    '------------------------------------------------------------------------------------------------------------------------------
                    cmdToExecute.ExecuteNonQuery()
                End Using
                ' Dispose at End Using would also close the connection; Close on one that is
                ' already closed does nothing further.
                scConnection.Close()
            End Using

        Catch z As System.Threading.ThreadAbortException
            '------------------------------------------------------------------------------------------------
            'Do not log this thread abort error which occurs when the application closes
            '------------------------------------------------------------------------------------------------
            Throw

        Catch x As Exception
            ' The ThreadAbortException handler has to stay above this one, because Catch clauses
            ' are tried in order and ThreadAbortException is itself an Exception, so it would
            ' otherwise be wrapped here. Everything else is rethrown with the original kept as
            ' InnerException, so SqlException details stay reachable; the message prefix names
            ' Insert even here, so a log line alone does not tell which of the three methods
            ' failed.
            Throw New System.ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & x.Message, x)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new invoice whose SalesInvoiceID is generated by the database and returns that
    ''' key. scConnection belongs to the caller: it must already be open, and it is neither opened
    ''' nor closed here. Neither command sets a Transaction, and SqlClient refuses to run a command
    ''' without one on a connection that has a pending local SqlTransaction. String and Nullable
    ''' arguments may be Nothing and are stored as NULL; the plain Integer, Date and Boolean
    ''' arguments are always written as given.
    ''' </summary>
    Friend Shared Function Insert(
        scConnection As SqlConnection,
        strName As String,
        strDescription As String,
        intSalesInvoiceTypeID As Integer,
        dtInvoiceDate As Date,
        intStatusID As Integer,
        intCustomerID As Integer,
        intCustomerBillingAddressID As Integer?,
        strCustomerReference As String,
        intOrderCategory As Integer?,
        intCurrencyID As Integer?,
        dtExchangeRateDate As Date?,
        dblExchangeRate As Double?,
        intPaymentTermsID As Integer?,
        dtPaymentDueBy As Date?,
        intTaxCodeID As Integer?,
        intContractID As Integer?,
        strNotes As String,
        blnExported As Boolean,
        strExportedBy As String,
        dtExportedOn As Date?,
        strCreatedBy As String,
        dtCreatedOn As Date?,
        strUpdatedBy As String,
        dtUpdatedOn As Date?,
        intVersion As Integer,
        blnPaymentReceived As Boolean,
        strPaymentReceivedBy As String,
        dtPaymentReceivedOn As Date?) As Integer
        Try
            '------------------------------------------------------------------------------------------------------------------------------------------
            'Insert the record
            '------------------------------------------------------------------------------------------------------------------------------------------
            Dim strSQL As String
            ' Same columns as InsertManualKeys except SalesInvoiceID, 28 in all, so the key is
            ' left to the database; the VALUES list must match the column list one for one.
            strSQL = "INSERT INTO [SalesInvoice] " _
                & "([Name], [Description], [SalesInvoiceTypeID], " _
                & "[InvoiceDate], [StatusID], [CustomerID], " _
                & "[CustomerBillingAddressID], [CustomerReference], " _
                & "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], " _
                & "[TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], " _
                & "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
                & "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" _
                & ")" _
                & " VALUES " _
                & "(@Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, " _
                & "@CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, @ExchangeRateDate, @ExchangeRate, " _
                & "@PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported, @ExportedBy, @ExportedOn, " _
                & "@CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn" _
                & ")"

            '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
            'Insert the record.
            '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
            Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                ' strName is bound with no Nothing check, so a Name of Nothing leaves the
                ' parameter without a value and SQL Server rejects the INSERT; callers must pass a
                ' string, which may be empty.
                cmdToExecute.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                ' Every optional argument follows this pattern: Nothing becomes DBNull.Value,
                ' since a Value of Nothing would count as a missing parameter. The parameter is
                ' added in both branches, so each placeholder in strSQL gets exactly one
                ' parameter. An empty string is not Nothing and is stored as an empty string, not
                ' NULL.
                If strDescription Is Nothing Then
                    cmdToExecute.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    ' No size is given for NVarChar, so SqlClient takes the parameter length from
                    ' the string itself.
                    cmdToExecute.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
                End If
                cmdToExecute.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID
                ' dtInvoiceDate is a plain Date, so this method never writes a NULL InvoiceDate; a
                ' default Date (year 1) is outside the DateTime range and fails when executed.
                cmdToExecute.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate
                cmdToExecute.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID
                cmdToExecute.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                ' Assigning a Nullable(Of Integer) that has a value boxes its underlying Integer,
                ' so an argument of 42 is sent as int 42; without a value the If branch sends NULL
                ' instead.
                If intCustomerBillingAddressID Is Nothing Then
                    cmdToExecute.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID
                End If
                If strCustomerReference Is Nothing Then
                    cmdToExecute.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
                End If
                If intOrderCategory Is Nothing Then
                    cmdToExecute.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory
                End If
                If intCurrencyID Is Nothing Then
                    cmdToExecute.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                End If
                If dtExchangeRateDate Is Nothing Then
                    cmdToExecute.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate
                End If
                ' For example, dblExchangeRate = 1.5 is sent as float 1.5, while Nothing stores
                ' NULL rather than 0.
                If dblExchangeRate Is Nothing Then
                    cmdToExecute.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate
                End If
                If intPaymentTermsID Is Nothing Then
                    cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                End If
                If dtPaymentDueBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy
                End If
                If intTaxCodeID Is Nothing Then
                    cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                End If
                If intContractID Is Nothing Then
                    cmdToExecute.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID
                End If
                If strNotes Is Nothing Then
                    cmdToExecute.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                End If
                ' The Exported flag is always written, while ExportedBy and ExportedOn may be
                ' NULL; nothing here ties them together, so True with a NULL ExportedOn is stored
                ' exactly as passed.
                cmdToExecute.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported
                If strExportedBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
                End If
                If dtExportedOn Is Nothing Then
                    cmdToExecute.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn
                End If
                ' CreatedBy, CreatedOn, UpdatedBy and UpdatedOn are taken from the caller and not
                ' filled in here; passing Nothing stores NULL in each.
                If strCreatedBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                End If
                If dtCreatedOn Is Nothing Then
                    cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                End If
                If strUpdatedBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                End If
                If dtUpdatedOn Is Nothing Then
                    cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                End If
                ' Version is stored exactly as passed; this method does not start it at any
                ' particular value.
                cmdToExecute.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                ' PaymentReceived is always written as bit 1 or 0; its By and On columns follow
                ' the same Nothing-to-NULL rule as the others.
                cmdToExecute.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived
                If strPaymentReceivedBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
                End If
                If dtPaymentReceivedOn Is Nothing Then
                    cmdToExecute.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn
                End If
                ' The row count returned by ExecuteNonQuery is not used; a failed insert raises an
                ' exception instead, so the identity query below only runs after a successful
                ' insert.
                cmdToExecute.ExecuteNonQuery()
            End Using

            '------------------------------------------------------------------------------------------------------------------------------------------
            'Retrieve the autonumber primary key
            '------------------------------------------------------------------------------------------------------------------------------------------
            Using cmdToExecute As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                ' This has to run on the same connection, after the INSERT: @@IDENTITY belongs to
                ' the session and holds the last identity value generated there in any scope,
                ' including one created by a trigger. The result comes back as a numeric value
                ' that CInt narrows to Integer, so a key above Integer.MaxValue throws
                ' OverflowException, and a DBNull result makes CInt throw; either way the caller
                ' sees the ApplicationException below and gets no key.
                Insert = CInt(cmdToExecute.ExecuteScalar)
            End Using
        Catch z As System.Threading.ThreadAbortException
            '------------------------------------------------------------------------------------------------------------------------------------------
            'Do not log this thread abort error which occurs when the application closes
            '------------------------------------------------------------------------------------------------------------------------------------------
            Throw

        Catch x As Exception
            ' Same wrapping and message as the other two methods, so the failing overload cannot
            ' be told apart from the message text alone.
            Throw New System.ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & x.Message, x)
        End Try
    End Function

    ''' <summary>
    ''' Inserts an invoice with a SalesInvoiceID chosen by the caller, on the caller's already open
    ''' connection, and returns nothing. If SalesInvoiceID is an identity column, SQL Server accepts
    ''' an explicit value only while IDENTITY_INSERT is ON for this table in the session; this
    ''' method does not set it, so that is left to the caller's connection.
    ''' </summary>
    Friend Shared Sub Insert(
        scConnection As SqlConnection,
        intSalesInvoiceID As Integer,
        strName As String,
        strDescription As String,
        intSalesInvoiceTypeID As Integer,
        dtInvoiceDate As Date,
        intStatusID As Integer,
        intCustomerID As Integer,
        intCustomerBillingAddressID As Integer?,
        strCustomerReference As String,
        intOrderCategory As Integer?,
        intCurrencyID As Integer?,
        dtExchangeRateDate As Date?,
        dblExchangeRate As Double?,
        intPaymentTermsID As Integer?,
        dtPaymentDueBy As Date?,
        intTaxCodeID As Integer?,
        intContractID As Integer?,
        strNotes As String,
        blnExported As Boolean,
        strExportedBy As String,
        dtExportedOn As Date?,
        strCreatedBy As String,
        dtCreatedOn As Date?,
        strUpdatedBy As String,
        dtUpdatedOn As Date?,
        intVersion As Integer,
        blnPaymentReceived As Boolean,
        strPaymentReceivedBy As String,
        dtPaymentReceivedOn As Date?)
        Try
            '------------------------------------------------------------------------------------------------------------------------------------------
            'Insert the record
            '------------------------------------------------------------------------------------------------------------------------------------------
            Dim strSQL As String
            ' Identical 29-column list to InsertManualKeys; the key column and its placeholder are
            ' the only difference from the Insert function's statement.
            strSQL = "INSERT INTO [SalesInvoice] " _
                 & "([SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
                 & "[InvoiceDate], [StatusID], [CustomerID], " _
                 & "[CustomerBillingAddressID], [CustomerReference], " _
                 & "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], " _
                 & "[TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], " _
                 & "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
                 & "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" _
                  & ")" _
                & " VALUES " _
                & "(@SalesInvoiceID, @Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, " _
                  & "@CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, " _
                  & "@ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, " _
                  & "@Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, " _
                  & "@PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn" _
                  & ")"

            '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
            'Insert the record.
            '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
            Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                ' The key is written as given: 0 is inserted as 0, not NULL and not a generated
                ' value.
                cmdToExecute.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                cmdToExecute.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                ' From here the parameters are bound the same way as in the Insert function, so a
                ' column change needs matching edits in both overloads and in InsertManualKeys.
                If strDescription Is Nothing Then
                    cmdToExecute.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
                End If
                cmdToExecute.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID
                cmdToExecute.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate
                cmdToExecute.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID
                cmdToExecute.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                If intCustomerBillingAddressID Is Nothing Then
                    cmdToExecute.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID
                End If
                If strCustomerReference Is Nothing Then
                    cmdToExecute.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
                End If
                If intOrderCategory Is Nothing Then
                    cmdToExecute.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory
                End If
                If intCurrencyID Is Nothing Then
                    cmdToExecute.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                End If
                If dtExchangeRateDate Is Nothing Then
                    cmdToExecute.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate
                End If
                If dblExchangeRate Is Nothing Then
                    cmdToExecute.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate
                End If
                If intPaymentTermsID Is Nothing Then
                    cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                End If
                If dtPaymentDueBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy
                End If
                If intTaxCodeID Is Nothing Then
                    cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                End If
                If intContractID Is Nothing Then
                    cmdToExecute.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID
                End If
                If strNotes Is Nothing Then
                    cmdToExecute.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                End If
                ' As in the function above, Boolean arguments are never NULL: False is stored as
                ' bit 0.
                cmdToExecute.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported
                If strExportedBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
                End If
                If dtExportedOn Is Nothing Then
                    cmdToExecute.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn
                End If
                If strCreatedBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                End If
                If dtCreatedOn Is Nothing Then
                    cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                End If
                If strUpdatedBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                End If
                If dtUpdatedOn Is Nothing Then
                    cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                End If
                ' Version and PaymentReceived are plain values and always written; the remaining
                ' optional columns map Nothing to NULL.
                cmdToExecute.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                cmdToExecute.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived
                If strPaymentReceivedBy Is Nothing Then
                    cmdToExecute.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
                End If
                If dtPaymentReceivedOn Is Nothing Then
                    cmdToExecute.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdToExecute.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn
                End If
                ' No identity is read back here because the caller supplied the key; the
                ' connection stays open for the caller's later use.
                cmdToExecute.ExecuteNonQuery()
            End Using

        Catch z As System.Threading.ThreadAbortException
            '------------------------------------------------------------------------------------------------------------------------------------------
            'Do not log this thread abort error which occurs when the application closes
            '------------------------------------------------------------------------------------------------------------------------------------------
            Throw

        Catch x As Exception
            ' Errors are wrapped exactly as in the other two methods, with the original exception
            ' kept as InnerException.
            Throw New System.ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & x.Message, x)
        End Try
    End Sub

#End Region

End Class
