' Inserts one row into the SalesInvoice table on a connection and transaction the caller supplies,
' in three ways. Insert takes every column as a separate argument and turns Nothing strings and
' empty nullable values into SQL NULL. InsertAutoKeys and InsertManualKeys read the values from a
' clsDrSMSalesInvoice row instead: the first leaves SalesInvoiceID to the database and writes the
' generated value back into the row, and the second sends the row's own SalesInvoiceID. Every
' command joins the caller's transaction, so commit and rollback belong to the caller, and the
' connection must already be open. Any failure except ThreadAbortException is rethrown as an
' ApplicationException that keeps the original error as its inner exception.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Partial Friend NotInheritable Class clsDbSMSalesInvoice

    ' Purpose : Insert a record on the "SalesInvoice" table
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSalesInvoiceID As Integer, ByVal strName As String, ByVal strDescription As String, ByVal intSalesInvoiceTypeID As Integer, ByVal dtInvoiceDate As Date, ByVal intStatusID As Integer, ByVal intCustomerID As Integer, ByVal intCustomerBillingAddressID As Integer?, ByVal strCustomerReference As String, ByVal intOrderCategory As Integer?, ByVal intCurrencyID As Integer?, ByVal dtExchangeRateDate As Date?, ByVal dblExchangeRate As Double?, ByVal intPaymentTermsID As Integer?, ByVal dtPaymentDueBy As Date?, ByVal intTaxCodeID As Integer?, ByVal intContractID As Integer?, ByVal strNotes As String, ByVal blnExported As Boolean, ByVal strExportedBy As String, ByVal dtExportedOn As Date?, ByVal strCreatedBy As String, ByVal dtCreatedOn As Date?, ByVal strUpdatedBy As String, ByVal dtUpdatedOn As Date?, ByVal intVersion As Integer, ByVal blnPaymentReceived As Boolean, ByVal strPaymentReceivedBy As String, ByVal dtPaymentReceivedOn As Date?)

        ' The Try covers building the command as well as running it, so a failed parameter
        ' conversion and a SQL error such as a key or constraint violation both reach the wrapping
        ' Catch below.
        Try
            ' Columns and placeholders pair by position in the text, but parameters bind by name.
            ' Adding a column therefore takes an entry in both lists plus a matching
            ' Parameters.Add below. SalesInvoiceID is in the list here, so the caller chooses the
            ' key value.
            Const strSQL As String = "INSERT INTO [SalesInvoice] ([SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]) VALUES (@SalesInvoiceID, @Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"

            ' The command is given stTransaction because SqlClient refuses to run a command on a
            ' connection with an open local transaction unless the command is enlisted in it. The
            ' Using block disposes the command even when execution throws.
            Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Add the parameters.
                cmdTemp.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                ' Name has no Nothing check, unlike the optional text columns that follow. Callers
                ' must pass a real string, because ADO.NET treats a parameter whose Value is
                ' Nothing as not supplied. No size is given for NVarChar, so SqlClient sizes it
                ' from the value.
                cmdTemp.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                ' Mapping Nothing to DBNull.Value makes the server store NULL. An empty string is
                ' not Nothing, so "" is stored as an empty string, not as NULL.
                If strDescription Is Nothing Then
                    cmdTemp.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
                End If
                cmdTemp.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID
                ' InvoiceDate is a plain Date and is always sent. SQL DateTime starts at the year
                ' 1753, so a Date left at its default value fails when the command runs and comes
                ' back wrapped as an ApplicationException.
                cmdTemp.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate
                cmdTemp.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID
                cmdTemp.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                ' This is the pattern for each nullable argument. For example,
                ' intCustomerBillingAddressID = Nothing has HasValue False and is sent as NULL,
                ' while intCustomerBillingAddressID = 42 takes the Else branch and sends 42.
                If intCustomerBillingAddressID.HasValue = False Then
                    cmdTemp.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value
                Else
                    ' Assigning an Integer? that has a value to the Object-typed Value boxes the
                    ' underlying Integer, so the parameter holds 42 and not a Nullable wrapper.
                    cmdTemp.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID
                End If
                If strCustomerReference Is Nothing Then
                    cmdTemp.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
                End If
                If intOrderCategory.HasValue = False Then
                    cmdTemp.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory
                End If
                If intCurrencyID.HasValue = False Then
                    cmdTemp.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                End If
                If dtExchangeRateDate.HasValue = False Then
                    cmdTemp.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate
                End If
                ' Float is the 8-byte SQL floating type, so a Double rate such as 1.2345 keeps its
                ' full precision.
                If dblExchangeRate.HasValue = False Then
                    cmdTemp.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate
                End If
                If intPaymentTermsID.HasValue = False Then
                    cmdTemp.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                End If
                If dtPaymentDueBy.HasValue = False Then
                    cmdTemp.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy
                End If
                If intTaxCodeID.HasValue = False Then
                    cmdTemp.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                End If
                If intContractID.HasValue = False Then
                    cmdTemp.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID
                End If
                If strNotes Is Nothing Then
                    cmdTemp.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                End If
                ' Exported is a non-nullable Boolean, so the column always gets 0 or 1 here and
                ' never NULL.
                cmdTemp.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported
                If strExportedBy Is Nothing Then
                    cmdTemp.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
                End If
                If dtExportedOn.HasValue = False Then
                    cmdTemp.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn
                End If
                ' The audit fields come only from the arguments, and this method sets no user name
                ' or timestamp of its own. A caller that passes Nothing for CreatedBy or CreatedOn
                ' stores NULL in those columns.
                If strCreatedBy Is Nothing Then
                    cmdTemp.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                End If
                If dtCreatedOn.HasValue = False Then
                    cmdTemp.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                End If
                If strUpdatedBy Is Nothing Then
                    cmdTemp.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                End If
                If dtUpdatedOn.HasValue = False Then
                    cmdTemp.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                End If
                ' Version is written exactly as passed. Any incrementing or checking of it happens
                ' outside this method.
                cmdTemp.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                cmdTemp.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived
                If strPaymentReceivedBy Is Nothing Then
                    cmdTemp.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
                End If
                ' Parameters are added in column order only for readability. SqlClient matches
                ' them to placeholders by name, so a misspelled name fails with an undeclared
                ' variable or missing parameter error rather than a silent shift.
                If dtPaymentReceivedOn.HasValue = False Then
                    cmdTemp.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn
                End If

                ' Execute insert command.
                cmdTemp.ExecuteNonQuery()
            End Using
        Catch exThreadAbort As Threading.ThreadAbortException

            ' A bare Throw lets ThreadAbortException pass through with its stack intact. Because
            ' this Catch comes before the general one, that exception is never wrapped as an
            ' ApplicationException.
            Throw

        Catch ex As Exception

            ' The message is prefixed with the method and table names, and the original exception
            ' is kept as InnerException so callers can still inspect the SqlException details.
            Throw New ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & ex.Message, ex)

        End Try

    End Sub
    ' Purpose : Insert a record on the "SalesInvoice" table
    ' Notes   : Keys that have an auto increment property are not inserted but are written back to the row after insertion.
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSMSalesInvoice)
        ' Values come from drRow by column name, so the row must contain every column listed
        ' below, or the indexer fails before anything is sent.
        Try
            ' SalesInvoiceID is left out of both lists so the database generates it. This form
            ' expects that column to be an identity column.
            Const strSQL As String = "INSERT INTO [SalesInvoice] ([Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]) VALUES (@Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"
            ' Each row value is copied to its parameter unchanged, with no Nothing check. Whatever
            ' the row holds for an empty column, normally DBNull.Value, goes straight to the
            ' server.
            Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)

                ' Add the parameters.
                cmdTemp.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
                ' The SqlDbType fixes how each value is sent. A row value that cannot convert,
                ' such as text in an Int column, fails only when the command runs and is then
                ' wrapped below.
                cmdTemp.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow("Description")
                cmdTemp.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow("SalesInvoiceTypeID")
                cmdTemp.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow("InvoiceDate")
                cmdTemp.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow("StatusID")
                cmdTemp.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
                cmdTemp.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow("CustomerBillingAddressID")
                cmdTemp.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow("CustomerReference")
                cmdTemp.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow("OrderCategory")
                cmdTemp.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
                cmdTemp.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow("ExchangeRateDate")
                cmdTemp.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow("ExchangeRate")
                cmdTemp.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
                cmdTemp.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow("PaymentDueBy")
                cmdTemp.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
                cmdTemp.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow("ContractID")
                cmdTemp.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow("Notes")
                ' A Boolean in the row is sent as 0 or 1, and a DBNull is sent as NULL, which the
                ' column must then allow.
                cmdTemp.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow("Exported")
                cmdTemp.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow("ExportedBy")
                cmdTemp.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow("ExportedOn")
                cmdTemp.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
                cmdTemp.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
                cmdTemp.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
                cmdTemp.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
                cmdTemp.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
                cmdTemp.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow("PaymentReceived")
                cmdTemp.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow("PaymentReceivedBy")
                cmdTemp.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow("PaymentReceivedOn")

                ' Execute insert command.
                cmdTemp.ExecuteNonQuery()
            End Using

            ' Get new SalesInvoiceID value of the inserted record.
            Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                ' @@Identity returns the last identity value generated on this connection. It runs
                ' straight after the insert, on the same connection and in the same transaction,
                ' so no other statement from this code comes in between. The value is SQL numeric,
                ' so ExecuteScalar returns a boxed Decimal, which is put into the row's
                ' SalesInvoiceID. If the insert throws, this step is skipped and the row keeps its
                ' old key.
                drRow("SalesInvoiceID") = cmdIdentity.ExecuteScalar()
            End Using
        Catch exThreadAbort As Threading.ThreadAbortException

            ' ThreadAbortException is rethrown as it is, for the same reason as in Insert.
            Throw

        Catch ex As Exception

            ' The row's key has not been written back when this is reached, so a caller that
            ' retries can reuse the same row.
            Throw New ApplicationException("clsDbSMSalesInvoice.InsertAutoKeys: Error inserting record to table ""SalesInvoice"": " & ex.Message, ex)

        End Try

    End Sub
    ' Purpose : Insert a record on the "SalesInvoice" table
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSMSalesInvoice)
        ' This form differs from InsertAutoKeys only in sending the row's own SalesInvoiceID and
        ' reading nothing back afterward.
        Try
            ' Because SalesInvoiceID is in the column list, the row must hold the intended key
            ' before the call. A duplicate key makes the insert fail, and that error comes back
            ' wrapped.
            Const strSQL As String = "INSERT INTO [SalesInvoice] ([SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]) VALUES (@SalesInvoiceID, @Name, @Description, @SalesInvoiceTypeID, @InvoiceDate, @StatusID, @CustomerID, @CustomerBillingAddressID, @CustomerReference, @OrderCategory, @CurrencyID, @ExchangeRateDate, @ExchangeRate, @PaymentTermsID, @PaymentDueBy, @TaxCodeID, @ContractID, @Notes, @Exported, @ExportedBy, @ExportedOn, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @Version, @PaymentReceived, @PaymentReceivedBy, @PaymentReceivedOn)"
            ' The command runs on the caller's transaction, as in the other two methods, and
            ' nothing is committed here.
            Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)

                ' Add the parameters.
                cmdTemp.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = drRow("SalesInvoiceID")
                ' The remaining values follow the same straight copy as in InsertAutoKeys, so
                ' NULLs must already be DBNull.Value in the row.
                cmdTemp.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
                cmdTemp.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow("Description")
                cmdTemp.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow("SalesInvoiceTypeID")
                cmdTemp.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow("InvoiceDate")
                cmdTemp.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow("StatusID")
                cmdTemp.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
                cmdTemp.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow("CustomerBillingAddressID")
                cmdTemp.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow("CustomerReference")
                cmdTemp.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow("OrderCategory")
                cmdTemp.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
                cmdTemp.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow("ExchangeRateDate")
                cmdTemp.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow("ExchangeRate")
                cmdTemp.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
                cmdTemp.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow("PaymentDueBy")
                cmdTemp.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
                cmdTemp.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow("ContractID")
                cmdTemp.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow("Notes")
                cmdTemp.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow("Exported")
                cmdTemp.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow("ExportedBy")
                cmdTemp.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow("ExportedOn")
                cmdTemp.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
                cmdTemp.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
                cmdTemp.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
                cmdTemp.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
                cmdTemp.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
                cmdTemp.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow("PaymentReceived")
                cmdTemp.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow("PaymentReceivedBy")
                ' This is the last placeholder in the statement. Every name added here must also
                ' appear in strSQL, or execution fails.
                cmdTemp.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow("PaymentReceivedOn")

                ' Execute insert command.
                cmdTemp.ExecuteNonQuery()
            End Using
        Catch exThreadAbort As Threading.ThreadAbortException

            ' ThreadAbortException is rethrown without wrapping, as in the other two methods.
            Throw

        Catch ex As Exception

            ' The message prefix reads clsDbSMSalesInvoice.Insert, the same text that Insert
            ' produces. To tell which method failed, use the stack trace, not the message.
            Throw New ApplicationException("clsDbSMSalesInvoice.Insert: Error inserting record to table ""SalesInvoice"": " & ex.Message, ex)

        End Try

    End Sub
End Class
