' Writes changes to one row of the SalesInvoice table through five shared Update overloads, each
' building a parameterised UPDATE whose WHERE clause matches SalesInvoiceID alone. Three overloads
' set every column: two read the values from a clsDrSMSalesInvoice row, with or without a
' transaction, and one takes each column as its own argument and turns Nothing into SQL NULL. The
' other two write only the columns named by SqlParameter objects the caller builds. None of them
' opens or closes the connection, so the caller must pass an open SqlConnection and, where one is
' given, a transaction on that same connection. Every failure except a thread abort comes back as
' an ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSalesInvoice

#Region "Methods - Instance"

    ''' <summary>
    ''' Writes every column of the row through a command with no transaction, so it is meant for a
    ''' connection that has no pending local transaction. The row's SalesInvoiceID picks the record.
    ''' The affected-row count from ExecuteNonQuery is discarded, so an ID that matches nothing ends
    ''' quietly with no change and no error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal drRow As clsDrSMSalesInvoice)
        Dim strSQL As String
        Try
            ' The SET list covers every column except the key, and the WHERE clause tests only
            ' SalesInvoiceID. Version is therefore written with whatever value is supplied and is
            ' not compared against the stored one.
            strSQL = "UPDATE [SalesInvoice] " +
            "SET [Name] = @Name, " +
            "[Description] = @Description, " +
            "[SalesInvoiceTypeID] = @SalesInvoiceTypeID, " +
            "[InvoiceDate] = @InvoiceDate, " +
            "[StatusID] = @StatusID, " +
            "[CustomerID] = @CustomerID, " +
            "[CustomerBillingAddressID] = @CustomerBillingAddressID, " +
            "[CustomerReference] = @CustomerReference, " +
            "[OrderCategory] = @OrderCategory, " +
            "[CurrencyID] = @CurrencyID, " +
            "[ExchangeRateDate] = @ExchangeRateDate, " +
            "[ExchangeRate] = @ExchangeRate, " +
            "[PaymentTermsID] = @PaymentTermsID, " +
            "[PaymentDueBy] = @PaymentDueBy, " +
            "[TaxCodeID] = @TaxCodeID, " +
            "[ContractID] = @ContractID, " +
            "[Notes] = @Notes, " +
            "[Exported] = @Exported, " +
            "[ExportedBy] = @ExportedBy, " +
            "[ExportedOn] = @ExportedOn, " +
            "[CreatedBy] = @CreatedBy, " +
            "[CreatedOn] = @CreatedOn, " +
            "[UpdatedBy] = @UpdatedBy, " +
            "[UpdatedOn] = @UpdatedOn, " +
            "[Version] = @Version, " +
            "[PaymentReceived] = @PaymentReceived, " +
            "[PaymentReceivedBy] = @PaymentReceivedBy, " +
            "[PaymentReceivedOn] = @PaymentReceivedOn " +
            "WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' The Using block disposes the command even when ExecuteNonQuery throws. The
            ' connection itself stays open and remains the caller's to close.
            Using scCmd As SqlCommand = New SqlCommand(strSQL, scConnection)
                ' Each value is taken from drRow.Item unchanged, with no Nothing-to-DBNull step
                ' like the one in the overload with separate arguments, so the row must already
                ' hold DBNull.Value for empty columns. SqlClient binds parameters by name, so the
                ' order of the Add calls does not need to match the SQL text.
                scCmd.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = drRow.Item("SalesInvoiceID")
                ' No size is given for NVarChar parameters, so SqlClient sizes each one from the
                ' value it is sent.
                scCmd.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow.Item("Name")
                scCmd.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow.Item("Description")
                scCmd.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow.Item("SalesInvoiceTypeID")
                ' SqlDbType.DateTime covers only SQL Server's datetime range. A Date below its
                ' lower bound, such as the default Date value, fails when the statement runs and
                ' surfaces as the wrapped exception.
                scCmd.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow.Item("InvoiceDate")
                scCmd.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow.Item("StatusID")
                scCmd.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow.Item("CustomerID")
                scCmd.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow.Item("CustomerBillingAddressID")
                scCmd.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow.Item("CustomerReference")
                scCmd.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow.Item("OrderCategory")
                scCmd.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow.Item("CurrencyID")
                scCmd.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow.Item("ExchangeRateDate")
                ' SqlDbType.Float corresponds to a .NET Double, so the row's ExchangeRate value is
                ' sent as a Double or as DBNull.
                scCmd.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow.Item("ExchangeRate")
                scCmd.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow.Item("PaymentTermsID")
                scCmd.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow.Item("PaymentDueBy")
                scCmd.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow.Item("TaxCodeID")
                scCmd.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow.Item("ContractID")
                scCmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow.Item("Notes")
                scCmd.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow.Item("Exported")
                scCmd.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow.Item("ExportedBy")
                scCmd.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow.Item("ExportedOn")
                scCmd.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow.Item("CreatedBy")
                scCmd.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow.Item("CreatedOn")
                scCmd.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow.Item("UpdatedBy")
                scCmd.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow.Item("UpdatedOn")
                scCmd.Parameters.Add("@Version", SqlDbType.Int).Value = drRow.Item("Version")
                scCmd.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow.Item("PaymentReceived")
                scCmd.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow.Item("PaymentReceivedBy")
                scCmd.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow.Item("PaymentReceivedOn")

                ' ExecuteNonQuery requires scConnection to be open. On a closed connection it
                ' throws InvalidOperationException, which the general catch below wraps.
                scCmd.ExecuteNonQuery()
            End Using
        Catch tae As Threading.ThreadAbortException
            ' A thread abort is rethrown untouched so it is never turned into an
            ' ApplicationException. This catch must stay ahead of the Exception catch, because
            ' that broader handler would otherwise take it first.
            Throw
        Catch e As Exception
            ' Every other failure, such as a closed connection, a bad value or a SQL error, is
            ' rewrapped with the method and table named in the message. The original is kept as
            ' InnerException, so a caller can catch ApplicationException and still inspect the
            ' underlying SqlException.
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " + e.Message, e)
        End Try
    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal intSalesInvoiceID As Integer,
                             ByVal ParamArray aspParams() As SqlParameter)
        Dim strSQL As String
        ' Collects one SET fragment per parameter; the fragments are joined into the statement
        ' after the loop.
        Dim clsParts As New List(Of String)
        Try
            ' Builds one column-equals-parameter fragment per argument, in the order given. For
            ' example, parameters @StatusID and @Notes yield the fragments [StatusID] = @StatusID
            ' and [Notes] = @Notes.
            For Each par As SqlParameter In aspParams
                If par.ParameterName.StartsWith("@") Then
                    clsParts.Add("[" + par.ParameterName.TrimStart("@"c) + "] = " + par.ParameterName)
                Else
                    ' This throw happens inside the Try, so the general catch wraps it again. The
                    ' caller sees the Update error message with this text appended and this
                    ' exception as InnerException. No SQL is sent when any name lacks '@'.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + par.ParameterName)
                End If
            Next

            ' Joins the fragments with commas. For the example above the text becomes UPDATE
            ' [SalesInvoice] SET [StatusID] = @StatusID, [Notes] = @Notes WHERE [SalesInvoiceID] =
            ' @SalesInvoiceID. With no parameters the SET list is empty, the server rejects the
            ' statement, and the error comes back wrapped.
            strSQL = "UPDATE [SalesInvoice] SET " +
                     String.Join(", ", clsParts.ToArray) + " WHERE [SalesInvoiceID] = @SalesInvoiceID"

            Using clsCmd As New SqlCommand(strSQL, scConnection)
                ' The key is added here under the fixed name @SalesInvoiceID. If aspParams also
                ' held a parameter of that name, the same name would appear twice in the command.
                clsCmd.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                ' The caller's SqlParameter objects are attached as they are and keep their own
                ' type, size and value. A SqlParameter can belong to only one
                ' SqlParameterCollection at a time.
                clsCmd.Parameters.AddRange(aspParams)
                clsCmd.ExecuteNonQuery()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch e As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " + e.Message, e)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every column from separate arguments inside the given transaction, for callers that do
    ''' not hold a clsDrSMSalesInvoice row. Arguments of plain value types (type, invoice date,
    ''' status, customer, both flags, version) are always written as values, so those columns cannot
    ''' be set to NULL through this overload. Strings and Nullable arguments are tested one by one
    ''' and sent as DBNull.Value when empty.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal stTransaction As SqlTransaction,
                             ByVal intSalesInvoiceID As Integer,
                             ByVal strName As String,
                             ByVal strDescription As String,
                             ByVal intSalesInvoiceTypeID As Integer,
                             ByVal dtInvoiceDate As Date,
                             ByVal intStatusID As Integer,
                             ByVal intCustomerID As Integer,
                             ByVal intCustomerBillingAddressID As System.Nullable(Of Integer),
                             ByVal strCustomerReference As String,
                             ByVal intOrderCategory As System.Nullable(Of Integer),
                             ByVal intCurrencyID As System.Nullable(Of Integer),
                             ByVal dtExchangeRateDate As System.Nullable(Of Date),
                             ByVal dblExchangeRate As System.Nullable(Of Double),
                             ByVal intPaymentTermsID As System.Nullable(Of Integer),
                             ByVal dtPaymentDueBy As System.Nullable(Of Date),
                             ByVal intTaxCodeID As System.Nullable(Of Integer),
                             ByVal intContractID As System.Nullable(Of Integer),
                             ByVal strNotes As String,
                             ByVal blnExported As Boolean,
                             ByVal strExportedBy As String,
                             ByVal dtExportedOn As System.Nullable(Of Date),
                             ByVal strCreatedBy As String,
                             ByVal dtCreatedOn As System.Nullable(Of Date),
                             ByVal strUpdatedBy As String,
                             ByVal dtUpdatedOn As System.Nullable(Of Date),
                             ByVal intVersion As Integer,
                             ByVal blnPaymentReceived As Boolean,
                             ByVal strPaymentReceivedBy As String,
                             ByVal dtPaymentReceivedOn As System.Nullable(Of Date))
        Dim strSQL As String
        Try
            ' The column list is the same as in the row-based statements, so a column added to the
            ' table must be added to all three full-row statements and to their parameters.
            strSQL = "UPDATE [SalesInvoice] " +
            "SET [Name] = @Name, " +
            "[Description] = @Description, " +
            "[SalesInvoiceTypeID] = @SalesInvoiceTypeID, " +
            "[InvoiceDate] = @InvoiceDate, " +
            "[StatusID] = @StatusID, " +
            "[CustomerID] = @CustomerID, " +
            "[CustomerBillingAddressID] = @CustomerBillingAddressID, " +
            "[CustomerReference] = @CustomerReference, " +
            "[OrderCategory] = @OrderCategory, " +
            "[CurrencyID] = @CurrencyID, " +
            "[ExchangeRateDate] = @ExchangeRateDate, " +
            "[ExchangeRate] = @ExchangeRate, " +
            "[PaymentTermsID] = @PaymentTermsID, " +
            "[PaymentDueBy] = @PaymentDueBy, " +
            "[TaxCodeID] = @TaxCodeID, " +
            "[ContractID] = @ContractID, " +
            "[Notes] = @Notes, " +
            "[Exported] = @Exported, " +
            "[ExportedBy] = @ExportedBy, " +
            "[ExportedOn] = @ExportedOn, " +
            "[CreatedBy] = @CreatedBy, " +
            "[CreatedOn] = @CreatedOn, " +
            "[UpdatedBy] = @UpdatedBy, " +
            "[UpdatedOn] = @UpdatedOn, " +
            "[Version] = @Version, " +
            "[PaymentReceived] = @PaymentReceived, " +
            "[PaymentReceivedBy] = @PaymentReceivedBy, " +
            "[PaymentReceivedOn] = @PaymentReceivedOn " +
            "WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' Passing the transaction puts the command in the caller's transaction, so the update
            ' commits or rolls back with it. The transaction must belong to scConnection.
            Using scCmd As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCmd.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                ' Name is assigned without the Nothing test the other strings get. SqlClient
                ' treats a parameter whose Value is Nothing as not supplied, so the caller must
                ' pass a string here.
                scCmd.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                ' A Nothing string is sent as DBNull.Value so the column becomes SQL NULL. An
                ' empty string is not Nothing and is stored as an empty string.
                If strDescription Is Nothing Then
                    scCmd.Parameters.Add("@Description", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@Description", SqlDbType.NVarChar).Value = strDescription
                End If
                scCmd.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = intSalesInvoiceTypeID
                scCmd.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = dtInvoiceDate
                scCmd.Parameters.Add("@StatusID", SqlDbType.Int).Value = intStatusID
                scCmd.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                ' Is Nothing on a Nullable(Of Integer) is True only when it has no value.
                ' Otherwise the underlying Integer is assigned, so a value of 0 is written as 0,
                ' not as NULL.
                If intCustomerBillingAddressID Is Nothing Then
                    scCmd.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = intCustomerBillingAddressID
                End If
                If strCustomerReference Is Nothing Then
                    scCmd.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = strCustomerReference
                End If
                If intOrderCategory Is Nothing Then
                    scCmd.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = intOrderCategory
                End If
                If intCurrencyID Is Nothing Then
                    scCmd.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                End If
                ' Nullable(Of Date) follows the same rule. A date that is present must still fit
                ' the datetime range.
                If dtExchangeRateDate Is Nothing Then
                    scCmd.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = dtExchangeRateDate
                End If
                ' A missing Double becomes NULL, while 0.0 is stored as the number 0.
                If dblExchangeRate Is Nothing Then
                    scCmd.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = dblExchangeRate
                End If
                If intPaymentTermsID Is Nothing Then
                    scCmd.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                End If
                If dtPaymentDueBy Is Nothing Then
                    scCmd.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = dtPaymentDueBy
                End If
                If intTaxCodeID Is Nothing Then
                    scCmd.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                End If
                If intContractID Is Nothing Then
                    scCmd.Parameters.Add("@ContractID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@ContractID", SqlDbType.Int).Value = intContractID
                End If
                If strNotes Is Nothing Then
                    scCmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                End If
                ' Exported is a plain Boolean, so the column is always written as 1 or 0.
                scCmd.Parameters.Add("@Exported", SqlDbType.Bit).Value = blnExported
                If strExportedBy Is Nothing Then
                    scCmd.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = strExportedBy
                End If
                If dtExportedOn Is Nothing Then
                    scCmd.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = dtExportedOn
                End If
                If strCreatedBy Is Nothing Then
                    scCmd.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                End If
                If dtCreatedOn Is Nothing Then
                    scCmd.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                End If
                If strUpdatedBy Is Nothing Then
                    scCmd.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                End If
                If dtUpdatedOn Is Nothing Then
                    scCmd.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                End If
                ' Version is written exactly as passed; this method does not increment it.
                scCmd.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                scCmd.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = blnPaymentReceived
                If strPaymentReceivedBy Is Nothing Then
                    scCmd.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = strPaymentReceivedBy
                End If
                If dtPaymentReceivedOn Is Nothing Then
                    scCmd.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCmd.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = dtPaymentReceivedOn
                End If

                ' The command runs inside stTransaction. Committing or rolling back, including
                ' after a failure here, stays with the caller.
                scCmd.ExecuteNonQuery()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch e As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " + e.Message, e)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same column list and row reading as the first overload. The command joins
    ''' stTransaction, so the write commits or rolls back together with the caller's other work on
    ''' scConnection.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal stTransaction As SqlTransaction,
                             ByVal drRow As clsDrSMSalesInvoice)
        Dim strSQL As String
        Try
            strSQL = "UPDATE [SalesInvoice] " +
            "SET [Name] = @Name, " +
            "[Description] = @Description, " +
            "[SalesInvoiceTypeID] = @SalesInvoiceTypeID, " +
            "[InvoiceDate] = @InvoiceDate, " +
            "[StatusID] = @StatusID, " +
            "[CustomerID] = @CustomerID, " +
            "[CustomerBillingAddressID] = @CustomerBillingAddressID, " +
            "[CustomerReference] = @CustomerReference, " +
            "[OrderCategory] = @OrderCategory, " +
            "[CurrencyID] = @CurrencyID, " +
            "[ExchangeRateDate] = @ExchangeRateDate, " +
            "[ExchangeRate] = @ExchangeRate, " +
            "[PaymentTermsID] = @PaymentTermsID, " +
            "[PaymentDueBy] = @PaymentDueBy, " +
            "[TaxCodeID] = @TaxCodeID, " +
            "[ContractID] = @ContractID, " +
            "[Notes] = @Notes, " +
            "[Exported] = @Exported, " +
            "[ExportedBy] = @ExportedBy, " +
            "[ExportedOn] = @ExportedOn, " +
            "[CreatedBy] = @CreatedBy, " +
            "[CreatedOn] = @CreatedOn, " +
            "[UpdatedBy] = @UpdatedBy, " +
            "[UpdatedOn] = @UpdatedOn, " +
            "[Version] = @Version, " +
            "[PaymentReceived] = @PaymentReceived, " +
            "[PaymentReceivedBy] = @PaymentReceivedBy, " +
            "[PaymentReceivedOn] = @PaymentReceivedOn " +
            "WHERE [SalesInvoiceID] = @SalesInvoiceID"

            Using scCmd As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' As in the overload without a transaction, row values pass through unconverted.
                ' NULL columns therefore depend on the row holding DBNull.Value.
                scCmd.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = drRow.Item("SalesInvoiceID")
                scCmd.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow.Item("Name")
                scCmd.Parameters.Add("@Description", SqlDbType.NVarChar).Value = drRow.Item("Description")
                scCmd.Parameters.Add("@SalesInvoiceTypeID", SqlDbType.Int).Value = drRow.Item("SalesInvoiceTypeID")
                scCmd.Parameters.Add("@InvoiceDate", SqlDbType.DateTime).Value = drRow.Item("InvoiceDate")
                scCmd.Parameters.Add("@StatusID", SqlDbType.Int).Value = drRow.Item("StatusID")
                scCmd.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow.Item("CustomerID")
                scCmd.Parameters.Add("@CustomerBillingAddressID", SqlDbType.Int).Value = drRow.Item("CustomerBillingAddressID")
                scCmd.Parameters.Add("@CustomerReference", SqlDbType.NVarChar).Value = drRow.Item("CustomerReference")
                scCmd.Parameters.Add("@OrderCategory", SqlDbType.Int).Value = drRow.Item("OrderCategory")
                scCmd.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow.Item("CurrencyID")
                scCmd.Parameters.Add("@ExchangeRateDate", SqlDbType.DateTime).Value = drRow.Item("ExchangeRateDate")
                scCmd.Parameters.Add("@ExchangeRate", SqlDbType.Float).Value = drRow.Item("ExchangeRate")
                scCmd.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow.Item("PaymentTermsID")
                scCmd.Parameters.Add("@PaymentDueBy", SqlDbType.DateTime).Value = drRow.Item("PaymentDueBy")
                scCmd.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow.Item("TaxCodeID")
                scCmd.Parameters.Add("@ContractID", SqlDbType.Int).Value = drRow.Item("ContractID")
                scCmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow.Item("Notes")
                scCmd.Parameters.Add("@Exported", SqlDbType.Bit).Value = drRow.Item("Exported")
                scCmd.Parameters.Add("@ExportedBy", SqlDbType.NVarChar).Value = drRow.Item("ExportedBy")
                scCmd.Parameters.Add("@ExportedOn", SqlDbType.DateTime).Value = drRow.Item("ExportedOn")
                scCmd.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow.Item("CreatedBy")
                scCmd.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow.Item("CreatedOn")
                scCmd.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow.Item("UpdatedBy")
                scCmd.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow.Item("UpdatedOn")
                scCmd.Parameters.Add("@Version", SqlDbType.Int).Value = drRow.Item("Version")
                scCmd.Parameters.Add("@PaymentReceived", SqlDbType.Bit).Value = drRow.Item("PaymentReceived")
                scCmd.Parameters.Add("@PaymentReceivedBy", SqlDbType.NVarChar).Value = drRow.Item("PaymentReceivedBy")
                scCmd.Parameters.Add("@PaymentReceivedOn", SqlDbType.DateTime).Value = drRow.Item("PaymentReceivedOn")

                scCmd.ExecuteNonQuery()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch e As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " + e.Message, e)
        End Try
    End Sub

    ''' <summary>
    ''' Transactional form of the partial update. It uses the same name-to-column rule and SET-list
    ''' building, and attaches the command to stTransaction, so only the listed columns change, and
    ''' only inside the caller's transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal stTransaction As SqlTransaction,
                             ByVal intSalesInvoiceID As Integer,
                             ByVal ParamArray aspParams() As SqlParameter)
        Dim strSQL As String
        Dim clsParts As New List(Of String)
        Try
            For Each par As SqlParameter In aspParams
                If par.ParameterName.StartsWith("@") Then
                    ' TrimStart removes the '@' to form the column name, and the full name stays
                    ' as the placeholder, so @TaxCodeID yields [TaxCodeID] = @TaxCodeID.
                    clsParts.Add("[" + par.ParameterName.TrimStart("@"c) + "] = " + par.ParameterName)
                Else
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + par.ParameterName)
                End If
            Next

            strSQL = "UPDATE [SalesInvoice] SET " +
                     String.Join(", ", clsParts.ToArray) + " WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' The transaction has to be attached when scConnection has an open local transaction,
            ' because SqlClient refuses to run a command on such a connection without it.
            Using clsCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                clsCmd.Parameters.Add("@SalesInvoiceID", SqlDbType.Int).Value = intSalesInvoiceID
                ' Parameter values and types are not checked here. A name that matches no column,
                ' or a value the column cannot take, fails only when the server runs the
                ' statement, and that failure is wrapped below.
                clsCmd.Parameters.AddRange(aspParams)
                clsCmd.ExecuteNonQuery()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch e As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Update: Error updating record in table ""SalesInvoice"": " + e.Message, e)
        End Try
    End Sub

#End Region

End Class
