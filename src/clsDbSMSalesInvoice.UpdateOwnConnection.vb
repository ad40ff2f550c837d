' Writes changes to one row of the SalesInvoice table, keyed by SalesInvoiceID, through four
' Update overloads of a partial class. Two overloads take every column as a separate argument.
' They differ only in whether they open their own connection from g_strConnectionStringBrivoRix or
' run on an open connection the caller passes in. A third copies every column from a row object,
' and the fourth builds its SET list from whatever SqlParameter objects the caller supplies. Each
' sends one parameterized UPDATE through SqlClient with ExecuteNonQuery and ignores the
' affected-row count. Every failure except a thread abort comes back as an ApplicationException
' naming the table, with the original exception as InnerException.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSalesInvoice

#Region "Update Methods"

#Region "Update 1 - Individual Parameters"

    ''' <summary>
    ''' Update a SMSalesInvoice record within the database, using individual parameters for each field. All fields will be updated.
    ''' </summary>
    ''' <param name="intSalesInvoiceID">SalesInvoiceID - Int32 value</param>
    ''' <param name="strName">Name - String value</param>
    ''' <param name="strDescription">Description - String value</param>
    ''' <param name="intSalesInvoiceTypeID">SalesInvoiceTypeID - Int32 value</param>
    ''' <param name="dtInvoiceDate">InvoiceDate - DateTime value</param>
    ''' <param name="intStatusID">StatusID - Int32 value</param>
    ''' <param name="intCustomerID">CustomerID - Int32 value</param>
    ''' <param name="intCustomerBillingAddressID">CustomerBillingAddressID - Nullable Int32 value</param>
    ''' <param name="strCustomerReference">CustomerReference - String value</param>
    ''' <param name="intOrderCategory">OrderCategory - Nullable Int32 value</param>
    ''' <param name="intCurrencyID">CurrencyID - Nullable Int32 value</param>
    ''' <param name="dtExchangeRateDate">ExchangeRateDate - Nullable DateTime value</param>
    ''' <param name="dblExchangeRate">ExchangeRate - Nullable Double value</param>
    ''' <param name="intPaymentTermsID">PaymentTermsID - Nullable Int32 value</param>
    ''' <param name="dtPaymentDueBy">PaymentDueBy - Nullable DateTime value</param>
    ''' <param name="intTaxCodeID">TaxCodeID - Nullable Int32 value</param>
    ''' <param name="intContractID">ContractID - Nullable Int32 value</param>
    ''' <param name="strNotes">Notes - String value</param>
    ''' <param name="blnExported">Exported - Boolean value</param>
    ''' <param name="strExportedBy">ExportedBy - String value</param>
    ''' <param name="dtExportedOn">ExportedOn - Nullable DateTime value</param>
    ''' <param name="strCreatedBy">CreatedBy - String value</param>
    ''' <param name="dtCreatedOn">CreatedOn - Nullable DateTime value</param>
    ''' <param name="strUpdatedBy">UpdatedBy - String value</param>
    ''' <param name="dtUpdatedOn">UpdatedOn - Nullable DateTime value</param>
    ''' <param name="intVersion">Version - Int32 value</param>
    ''' <param name="blnPaymentReceived">PaymentReceived - Boolean value</param>
    ''' <param name="strPaymentReceivedBy">PaymentReceivedBy - String value</param>
    ''' <param name="dtPaymentReceivedOn">PaymentReceivedOn - Nullable DateTime value</param>
    Friend Shared Sub Update(intSalesInvoiceID As Int32, strName As String, strDescription As String, intSalesInvoiceTypeID As Int32, dtInvoiceDate As DateTime, intStatusID As Int32, intCustomerID As Int32, intCustomerBillingAddressID As Int32?, strCustomerReference As String, intOrderCategory As Int32?, intCurrencyID As Int32?, dtExchangeRateDate As DateTime?, dblExchangeRate As Double?, intPaymentTermsID As Int32?, dtPaymentDueBy As DateTime?, intTaxCodeID As Int32?, intContractID As Int32?, strNotes As String, blnExported As Boolean, strExportedBy As String, dtExportedOn As DateTime?, strCreatedBy As String, dtCreatedOn As DateTime?, strUpdatedBy As String, dtUpdatedOn As DateTime?, intVersion As Int32, blnPaymentReceived As Boolean, strPaymentReceivedBy As String, dtPaymentReceivedOn As DateTime?)

        ' Building the statement, opening the connection and executing all sit inside this Try.
        ' Any failure therefore leaves the method either as an unchanged ThreadAbortException or
        ' as the wrapped ApplicationException from the second Catch.
        Try

            ' The SET clause lists every column except SalesInvoiceID, and each placeholder must
            ' match a parameter added below by name. A placeholder with no matching parameter
            ' makes the server reject the whole statement. SalesInvoiceID appears only in the
            ' WHERE clause, so this overload never changes the key itself.
            Dim strSQLCmd As String = "UPDATE [SalesInvoice]" &
                                      " SET [Name] = @Name," &
                                      " [Description] = @Description," &
                                      " [SalesInvoiceTypeID] = @SalesInvoiceTypeID," &
                                      " [InvoiceDate] = @InvoiceDate," &
                                      " [StatusID] = @StatusID," &
                                      " [CustomerID] = @CustomerID," &
                                      " [CustomerBillingAddressID] = @CustomerBillingAddressID," &
                                      " [CustomerReference] = @CustomerReference," &
                                      " [OrderCategory] = @OrderCategory," &
                                      " [CurrencyID] = @CurrencyID," &
                                      " [ExchangeRateDate] = @ExchangeRateDate," &
                                      " [ExchangeRate] = @ExchangeRate," &
                                      " [PaymentTermsID] = @PaymentTermsID," &
                                      " [PaymentDueBy] = @PaymentDueBy," &
                                      " [TaxCodeID] = @TaxCodeID," &
                                      " [ContractID] = @ContractID," &
                                      " [Notes] = @Notes," &
                                      " [Exported] = @Exported," &
                                      " [ExportedBy] = @ExportedBy," &
                                      " [ExportedOn] = @ExportedOn," &
                                      " [CreatedBy] = @CreatedBy," &
                                      " [CreatedOn] = @CreatedOn," &
                                      " [UpdatedBy] = @UpdatedBy," &
                                      " [UpdatedOn] = @UpdatedOn," &
                                      " [Version] = @Version," &
                                      " [PaymentReceived] = @PaymentReceived," &
                                      " [PaymentReceivedBy] = @PaymentReceivedBy," &
                                      " [PaymentReceivedOn] = @PaymentReceivedOn" &
                                      " WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' A new connection is created from the shared connection string on each call. The
            ' Using block disposes it even when ExecuteNonQuery throws, so a failed call does not
            ' leave this connection open.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionStringBrivoRix)

                ' The connection has to be open before ExecuteNonQuery runs, because SqlCommand
                ' does not open it by itself.
                scConnection.Open()

                ' Parameters are bound by name, so the order of the Add calls below does not have
                ' to follow the order of the placeholders in the SET clause.
                Using scCommand As SqlCommand = New SqlCommand(strSQLCmd, scConnection)
                    ' The key is sent as a plain Int32. If it matches no row, the UPDATE changes
                    ' nothing, and because the affected-row count is never read, the call still
                    ' returns normally.
                    scCommand.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                    ' Name has no Nothing branch, unlike the optional text columns below, so
                    ' callers are expected to pass an actual string for it.
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    ' Each optional string maps Nothing to DBNull.Value because ADO.NET treats a
                    ' Nothing parameter value as not supplied rather than as SQL NULL. An empty
                    ' string, by contrast, is sent and stored as an empty NVarChar, not as NULL.
                    If strDescription Is Nothing Then
                        scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
                    End If
                    scCommand.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID
                    ' InvoiceDate is required and typed SqlDbType.DateTime, whose range is
                    ' narrower than the .NET DateTime range. An unset DateTime.MinValue passed
                    ' here would be rejected at execution and reach the caller as the wrapped
                    ' ApplicationException.
                    scCommand.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate
                    scCommand.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID
                    scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                    ' Each nullable argument uses HasValue to choose between DBNull.Value and the
                    ' value itself. For example, a CustomerBillingAddressID of Nothing sets the
                    ' column to NULL, while 42 writes 42.
                    If Not intCustomerBillingAddressID.HasValue Then
                        scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' HasValue is already known to be True here, so assigning the Nullable
                        ' boxes its inner Int32 and the parameter receives an ordinary integer.
                        scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID
                    End If
                    If strCustomerReference Is Nothing Then
                        scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
                    End If
                    If Not intOrderCategory.HasValue Then
                        scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory
                    End If
                    If Not intCurrencyID.HasValue Then
                        scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                    End If
                    If Not dtExchangeRateDate.HasValue Then
                        scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate
                    End If
                    If Not dblExchangeRate.HasValue Then
                        scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value
                    Else
                        ' SqlDbType.Float is the eight-byte SQL Server float, which has the same
                        ' precision as Double, so the exchange rate is not narrowed to a smaller
                        ' type on the way in.
                        scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate
                    End If
                    If Not intPaymentTermsID.HasValue Then
                        scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                    End If
                    If Not dtPaymentDueBy.HasValue Then
                        scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy
                    End If
                    If Not intTaxCodeID.HasValue Then
                        scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                    End If
                    If Not intContractID.HasValue Then
                        scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID
                    End If
                    If strNotes Is Nothing Then
                        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                    End If
                    ' Boolean flags are sent as Bit, so True is stored as 1 and False as 0. These
                    ' flags have no NULL branch and always overwrite the stored value.
                    scCommand.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported
                    If strExportedBy Is Nothing Then
                        scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
                    End If
                    If Not dtExportedOn.HasValue Then
                        scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn
                    End If
                    If strCreatedBy Is Nothing Then
                        scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                    End If
                    If Not dtCreatedOn.HasValue Then
                        scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                    End If
                    If strUpdatedBy Is Nothing Then
                        scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                    End If
                    If Not dtUpdatedOn.HasValue Then
                        scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                    End If
                    ' Version is written like any other column. Because the WHERE clause matches
                    ' on SalesInvoiceID alone, the stored Version is replaced by the caller's
                    ' value rather than compared against it.
                    scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                    scCommand.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived
                    If strPaymentReceivedBy Is Nothing Then
                        scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
                    End If
                    If Not dtPaymentReceivedOn.HasValue Then
                        scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn
                    End If

                    ' The statement runs in a single round trip. The returned row count is
                    ' discarded, so updating zero rows looks the same to the caller as updating
                    ' one.
                    scCommand.ExecuteNonQuery()
                End Using ' scCommand

                ' If an exception skips this line, the enclosing Using still closes the connection
                ' when it disposes it.
                scConnection.Close()
            End Using ' scConnection

        Catch eEx As System.Threading.ThreadAbortException
            ' This Catch comes before the general handler so that a thread abort passes upward
            ' unchanged instead of being wrapped into an ApplicationException.
            Throw
        Catch eEx As Exception
            ' Connection, conversion and constraint failures are all rethrown with the table named
            ' in the message and the original exception kept as InnerException. Callers can
            ' therefore catch ApplicationException and still inspect the underlying SqlException.
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " & eEx.Message, eEx)
        End Try

    End Sub ' Update

#End Region ' Update 1 - Individual Parameters

#Region "Update 2 - DataRow"

    ''' <summary>
    ''' Update a SMSalesInvoice record within the database, using supplied DataRow values. All fields will be updated.
    ''' </summary>
    ''' <param name="drRow">DataRow</param>
    Friend Shared Sub Update(drRow As clsDbSMSalesInvoice.clsDrSMSalesInvoice)

        ' This overload uses the same statement and the same error handling as the
        ' individual-parameter overload; only the source of the values differs.
        Try
            ' Update everything based upon SalesInvoiceID
            Dim strSQLCmd As String = "UPDATE [SalesInvoice]" &
                                      " SET [Name] = @Name," &
                                      " [Description] = @Description," &
                                      " [SalesInvoiceTypeID] = @SalesInvoiceTypeID," &
                                      " [InvoiceDate] = @InvoiceDate," &
                                      " [StatusID] = @StatusID," &
                                      " [CustomerID] = @CustomerID," &
                                      " [CustomerBillingAddressID] = @CustomerBillingAddressID," &
                                      " [CustomerReference] = @CustomerReference," &
                                      " [OrderCategory] = @OrderCategory," &
                                      " [CurrencyID] = @CurrencyID," &
                                      " [ExchangeRateDate] = @ExchangeRateDate," &
                                      " [ExchangeRate] = @ExchangeRate," &
                                      " [PaymentTermsID] = @PaymentTermsID," &
                                      " [PaymentDueBy] = @PaymentDueBy," &
                                      " [TaxCodeID] = @TaxCodeID," &
                                      " [ContractID] = @ContractID," &
                                      " [Notes] = @Notes," &
                                      " [Exported] = @Exported," &
                                      " [ExportedBy] = @ExportedBy," &
                                      " [ExportedOn] = @ExportedOn," &
                                      " [CreatedBy] = @CreatedBy," &
                                      " [CreatedOn] = @CreatedOn," &
                                      " [UpdatedBy] = @UpdatedBy," &
                                      " [UpdatedOn] = @UpdatedOn," &
                                      " [Version] = @Version," &
                                      " [PaymentReceived] = @PaymentReceived," &
                                      " [PaymentReceivedBy] = @PaymentReceivedBy," &
                                      " [PaymentReceivedOn] = @PaymentReceivedOn" &
                                      " WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' Like the first overload, this one opens and disposes its own connection, separate
            ' from any connection the caller may already hold.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using scCommand As SqlCommand = New SqlCommand(strSQLCmd, scConnection)
                    ' Every value is read from the row by column name and assigned unchanged. All
                    ' 29 names read here, the key plus the 28 SET columns, must be available from
                    ' the row.
                    scCommand.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = drRow("SalesInvoiceID")
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
                    ' This overload has no Nothing checks. A null column must already arrive as
                    ' DBNull.Value, which is how DataRow fields hold it, for the statement to
                    ' write NULL.
                    scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow("Description")
                    scCommand.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow("SalesInvoiceTypeID")
                    scCommand.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow("InvoiceDate")
                    scCommand.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow("StatusID")
                    scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
                    scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow("CustomerBillingAddressID")
                    scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow("CustomerReference")
                    scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow("OrderCategory")
                    scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
                    scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow("ExchangeRateDate")
                    scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow("ExchangeRate")
                    scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
                    scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow("PaymentDueBy")
                    scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
                    scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow("ContractID")
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow("Notes")
                    ' The row value arrives as Object, and SqlClient converts it to Bit only when
                    ' the command executes. A value of an unsuitable type therefore fails at
                    ' ExecuteNonQuery, inside the wrapped ApplicationException.
                    scCommand.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow("Exported")
                    scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow("ExportedBy")
                    scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow("ExportedOn")
                    scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
                    scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
                    scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
                    scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
                    scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
                    scCommand.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow("PaymentReceived")
                    scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow("PaymentReceivedBy")
                    scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow("PaymentReceivedOn")

                    ' As in the first overload, the affected-row count is not read, so a
                    ' SalesInvoiceID that matches no row completes without an error.
                    scCommand.ExecuteNonQuery()
                End Using ' scCommand

                scConnection.Close()
            End Using ' scConnection

        Catch eEx As System.Threading.ThreadAbortException
            ' A thread abort escapes without being wrapped, for the same reason as in the
            ' individual-parameter overload.
            Throw
        Catch eEx As Exception
            ' All four overloads use the same message text, so the stack trace, not the message,
            ' shows which overload failed.
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " & eEx.Message, eEx)
        End Try

    End Sub ' Update

#End Region ' Update 2 - DataRow

#Region "Update 3 - Specific Fields"

    ''' <summary>
    ''' Update SMSalesInvoice record in database, setting only the fields given as SqlParameter values.
    ''' </summary>
    ''' <param name="intSalesInvoiceID">Primary Key</param>
    ''' <param name="aspParams">Array of SQL Parameters for Update Command, one per field to be updated. Each parameter name must be the field name with a leading '@'.</param>
    Friend Shared Sub Update(intSalesInvoiceID As Int32, ParamArray aspParams() As SqlParameter)

        ' This string is assembled from the caller's parameters and names only the columns
        ' actually being set.
        Dim strSQLCmd As String
        ' Collects one "[Column] = @Column" fragment for each supplied parameter, in the order the
        ' caller passed them.
        Dim alstrParams As New List(Of String)

        ' The name check below throws inside this Try as well. A missing '@' therefore reaches the
        ' caller wrapped a second time, with the table prefix added in front of the original
        ' message.
        Try

            For Each spParam As SqlParameter In aspParams
                ' Only the first character is checked here. The rest of the name is not compared
                ' with the table's columns, so an unknown column name fails at the server instead.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                Else
                    ' TrimStart removes every leading '@' character, so "@Notes" becomes "[Notes]
                    ' = @Notes", and a name such as "@@Notes" would become "[Notes] = @@Notes".
                    alstrParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                End If
            Next spParam

            ' For parameters @Name and @Notes the result is "UPDATE [SalesInvoice] SET [Name] =
            ' @Name, [Notes] = @Notes WHERE [SalesInvoiceID] = @SalesInvoiceID". With no
            ' parameters the SET list is empty and the statement does not parse, so the server's
            ' error comes back as the wrapped ApplicationException.
            strSQLCmd = "UPDATE [SalesInvoice] SET " & String.Join(", ", alstrParams.ToArray) & " WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' Like the first two overloads, this one opens its own connection per call and
            ' disposes it on exit.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionStringBrivoRix)

                scConnection.Open()

                Using scCommand As SqlCommand = New SqlCommand(strSQLCmd, scConnection)
                    ' The key is added separately from the caller's parameters, so the WHERE
                    ' clause never depends on what the caller supplies.
                    scCommand.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                    ' The caller's SqlParameter objects are attached as they are, so their own
                    ' SqlDbType, size and Value decide how each column is sent. A field meant to
                    ' become NULL needs its Value set to DBNull.Value. SqlClient rejects a
                    ' parameter that already belongs to another command's collection.
                    scCommand.Parameters.AddRange(aspParams)
                    ' Here too the affected-row count is discarded, so a key that matches no row
                    ' is not reported.
                    scCommand.ExecuteNonQuery()
                End Using ' scCommand

                scConnection.Close()
            End Using ' scConnection

        Catch eEx As System.Threading.ThreadAbortException
            ' Thread aborts are let through unchanged, as in the other overloads.
            Throw
        Catch eEx As Exception
            ' The inner exception keeps the SqlException from the server, or the
            ' ApplicationException from the name check, for callers that need the detail.
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " & eEx.Message, eEx)
        End Try

    End Sub ' Update

#End Region ' Update 3 - Specific Fields

#Region "Update 4 - Using existing connection, with individual parameters"

    ''' <summary>
    ''' Update a SMSalesInvoice record within the database, using individual parameters for each field. All fields will be updated.
    ''' </summary>
    ''' <param name="scConnection">SQL Server Connection</param>
    ''' <param name="intSalesInvoiceID">SalesInvoiceID - Int32 value</param>
    ''' <param name="strName">Name - String value</param>
    ''' <param name="strDescription">Description - String value</param>
    ''' <param name="intSalesInvoiceTypeID">SalesInvoiceTypeID - Int32 value</param>
    ''' <param name="dtInvoiceDate">InvoiceDate - DateTime value</param>
    ''' <param name="intStatusID">StatusID - Int32 value</param>
    ''' <param name="intCustomerID">CustomerID - Int32 value</param>
    ''' <param name="intCustomerBillingAddressID">CustomerBillingAddressID - Nullable Int32 value</param>
    ''' <param name="strCustomerReference">CustomerReference - String value</param>
    ''' <param name="intOrderCategory">OrderCategory - Nullable Int32 value</param>
    ''' <param name="intCurrencyID">CurrencyID - Nullable Int32 value</param>
    ''' <param name="dtExchangeRateDate">ExchangeRateDate - Nullable DateTime value</param>
    ''' <param name="dblExchangeRate">ExchangeRate - Nullable Double value</param>
    ''' <param name="intPaymentTermsID">PaymentTermsID - Nullable Int32 value</param>
    ''' <param name="dtPaymentDueBy">PaymentDueBy - Nullable DateTime value</param>
    ''' <param name="intTaxCodeID">TaxCodeID - Nullable Int32 value</param>
    ''' <param name="intContractID">ContractID - Nullable Int32 value</param>
    ''' <param name="strNotes">Notes - String value</param>
    ''' <param name="blnExported">Exported - Boolean value</param>
    ''' <param name="strExportedBy">ExportedBy - String value</param>
    ''' <param name="dtExportedOn">ExportedOn - Nullable DateTime value</param>
    ''' <param name="strCreatedBy">CreatedBy - String value</param>
    ''' <param name="dtCreatedOn">CreatedOn - Nullable DateTime value</param>
    ''' <param name="strUpdatedBy">UpdatedBy - String value</param>
    ''' <param name="dtUpdatedOn">UpdatedOn - Nullable DateTime value</param>
    ''' <param name="intVersion">Version - Int32 value</param>
    ''' <param name="blnPaymentReceived">PaymentReceived - Boolean value</param>
    ''' <param name="strPaymentReceivedBy">PaymentReceivedBy - String value</param>
    ''' <param name="dtPaymentReceivedOn">PaymentReceivedOn - Nullable DateTime value</param>
    Friend Shared Sub Update(scConnection As SqlConnection, intSalesInvoiceID As Int32, strName As String, strDescription As String, intSalesInvoiceTypeID As Int32, dtInvoiceDate As DateTime, intStatusID As Int32, intCustomerID As Int32, intCustomerBillingAddressID As Int32?, strCustomerReference As String, intOrderCategory As Int32?, intCurrencyID As Int32?, dtExchangeRateDate As DateTime?, dblExchangeRate As Double?, intPaymentTermsID As Int32?, dtPaymentDueBy As DateTime?, intTaxCodeID As Int32?, intContractID As Int32?, strNotes As String, blnExported As Boolean, strExportedBy As String, dtExportedOn As DateTime?, strCreatedBy As String, dtCreatedOn As DateTime?, strUpdatedBy As String, dtUpdatedOn As DateTime?, intVersion As Int32, blnPaymentReceived As Boolean, strPaymentReceivedBy As String, dtPaymentReceivedOn As DateTime?)

        ' This overload neither opens nor closes a connection. The caller must pass one that is
        ' already open and keeps ownership of it, and it stays open after this method returns or
        ' throws.
        Try

            ' This statement matches the SET lists of the other two full-column overloads. A
            ' column added to the table needs to be added to all three statements and to their
            ' parameter lists.
            Dim strSQLCmd As String = "UPDATE [SalesInvoice]" &
                                      " SET [Name] = @Name," &
                                      " [Description] = @Description," &
                                      " [SalesInvoiceTypeID] = @SalesInvoiceTypeID," &
                                      " [InvoiceDate] = @InvoiceDate," &
                                      " [StatusID] = @StatusID," &
                                      " [CustomerID] = @CustomerID," &
                                      " [CustomerBillingAddressID] = @CustomerBillingAddressID," &
                                      " [CustomerReference] = @CustomerReference," &
                                      " [OrderCategory] = @OrderCategory," &
                                      " [CurrencyID] = @CurrencyID," &
                                      " [ExchangeRateDate] = @ExchangeRateDate," &
                                      " [ExchangeRate] = @ExchangeRate," &
                                      " [PaymentTermsID] = @PaymentTermsID," &
                                      " [PaymentDueBy] = @PaymentDueBy," &
                                      " [TaxCodeID] = @TaxCodeID," &
                                      " [ContractID] = @ContractID," &
                                      " [Notes] = @Notes," &
                                      " [Exported] = @Exported," &
                                      " [ExportedBy] = @ExportedBy," &
                                      " [ExportedOn] = @ExportedOn," &
                                      " [CreatedBy] = @CreatedBy," &
                                      " [CreatedOn] = @CreatedOn," &
                                      " [UpdatedBy] = @UpdatedBy," &
                                      " [UpdatedOn] = @UpdatedOn," &
                                      " [Version] = @Version," &
                                      " [PaymentReceived] = @PaymentReceived," &
                                      " [PaymentReceivedBy] = @PaymentReceivedBy," &
                                      " [PaymentReceivedOn] = @PaymentReceivedOn" &
                                      " WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' Only the command is disposed here, which leaves the caller's connection untouched.
            ' The command is given no SqlTransaction, so the connection must not have a pending
            ' local transaction, because SqlClient refuses to run a command without a transaction
            ' on such a connection.
            Using scCommand As SqlCommand = New SqlCommand(strSQLCmd, scConnection)
                ' Parameter handling from here to ExecuteNonQuery mirrors the first overload line
                ' for line, including the mapping of Nothing to DBNull.Value. A change made to one
                ' copy needs the same change in the other.
                scCommand.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                ' As in the first overload, Name has no Nothing branch, so the caller must supply
                ' a string.
                scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                If strDescription Is Nothing Then
                    scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
                End If
                scCommand.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID
                scCommand.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate
                scCommand.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID
                scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                If Not intCustomerBillingAddressID.HasValue Then
                    scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID
                End If
                If strCustomerReference Is Nothing Then
                    scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
                End If
                If Not intOrderCategory.HasValue Then
                    scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory
                End If
                If Not intCurrencyID.HasValue Then
                    scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                End If
                If Not dtExchangeRateDate.HasValue Then
                    scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate
                End If
                If Not dblExchangeRate.HasValue Then
                    scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate
                End If
                If Not intPaymentTermsID.HasValue Then
                    scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                End If
                If Not dtPaymentDueBy.HasValue Then
                    scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy
                End If
                If Not intTaxCodeID.HasValue Then
                    scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                End If
                If Not intContractID.HasValue Then
                    scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID
                End If
                If strNotes Is Nothing Then
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                End If
                ' The Exported and PaymentReceived flags have no NULL branch, so each call
                ' overwrites both stored flags with the values passed.
                scCommand.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported
                If strExportedBy Is Nothing Then
                    scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
                End If
                If Not dtExportedOn.HasValue Then
                    scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn
                End If
                If strCreatedBy Is Nothing Then
                    scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                End If
                If Not dtCreatedOn.HasValue Then
                    scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                End If
                If strUpdatedBy Is Nothing Then
                    scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                End If
                If Not dtUpdatedOn.HasValue Then
                    scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                End If
                ' Version is overwritten with the caller's value here as well; the WHERE clause
                ' does not compare it.
                scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                scCommand.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived
                If strPaymentReceivedBy Is Nothing Then
                    scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
                End If
                If Not dtPaymentReceivedOn.HasValue Then
                    scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn
                End If

                ' The command runs on the caller's connection, so a sequence of calls can share
                ' one open connection instead of each opening its own. As in the other overloads,
                ' the row count is discarded.
                scCommand.ExecuteNonQuery()
            End Using ' scCommand

        Catch eEx As System.Threading.ThreadAbortException
            ' A thread abort passes through unwrapped. Because the connection is not owned here,
            ' nothing needs closing on this path.
            Throw
        Catch eEx As Exception
            ' On failure the caller's connection stays open, and any cleanup of it is left to the
            ' code that opened it.
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " & eEx.Message, eEx)
        End Try

    End Sub ' Update

#End Region ' Update 4 - Using existing connection, with individual parameters

#End Region ' Update Methods

End Class ' clsDbSMSalesInvoice
