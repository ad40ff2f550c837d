Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Friend NotInheritable Class clsDbSMSalesInvoice
    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by a single primary key value.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="intSalesInvoiceID">The SalesInvoiceID of the SalesInvoice to fill. Optional.</param>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intSalesInvoiceID As System.Int32)
        ' Opens and closes its own connection from mdlDeclaration.g_strConnectionStringBrivoRix,
        ' so no SqlTransaction held by the caller applies to this read. An ID with no matching row
        ' adds nothing and raises no error. The ThreadAbortException handler comes before the
        ' general one so that an abort is rethrown unwrapped; reversing their order would wrap it.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strGetQuery As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"
            Using scConnection As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using scCommand As New SqlCommand(strGetQuery, scConnection)
                    '++If you want to add filtering to this Fill procedure,
                    '++make sure the record retrieval criteria always
                    '++includes filtering by PrimaryKey.
                    scCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Rows load into the table named "SalesInvoice", which the adapter creates
                        ' if the DataSet lacks it. A table created this way gets no primary key
                        ' under the default MissingSchemaAction. A later fill into it therefore
                        ' appends duplicate rows instead of updating them; the merge described in
                        ' the summary applies only once the table has a key.
                        sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                    End Using
                End Using
                ' If Fill throws, this line is skipped, and the Using block still closes the
                ' connection when it disposes it.
                scConnection.Close()
            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            ' Every method in this class uses the same "Fill" prefix, so the stack trace, not this
            ' text, shows which overload failed. The original error stays in InnerException.
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub

    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values, ordered by provided fields.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="intSalesInvoiceID">The SalesInvoiceID of the SalesInvoice to fill. Optional.</param>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intSalesInvoiceID As System.Int32)
        ' Same as Fill by ID, plus an ORDER BY. strOrderBy goes through CheckSalesInvoiceOrderBy
        ' before it becomes part of the SQL text, and it must hold at least one column.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strGetQuery As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID ORDER BY " & CheckSalesInvoiceOrderBy(strOrderBy)
            Using scConnection As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using scCommand As New SqlCommand(strGetQuery, scConnection)
                    '++If you want to add filtering to this Fill procedure,
                    '++make sure the record retrieval criteria always
                    '++includes filtering by PrimaryKey.
                    scCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Rows are added to the DataTable in the order the server returns them, so
                        ' the sort applies only to rows added by this call.
                        sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub
    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by a single primary key value.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        ' Loads every row with no filter. The connection may be open or closed: the adapter opens
        ' a closed connection for the fill and closes it afterwards, and leaves an open one open.
        ' If the connection has an active local transaction, this command has none attached and
        ' SqlClient refuses to run it; use the transaction overload then.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strGetQuery As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
            Using scCommand As New SqlCommand(strGetQuery, scConnection)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    ' Same table rule as in Fill by ID: without a primary key on "SalesInvoice",
                    ' repeat calls append every row again.
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using

            End Using


        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub

    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values, ordered by provided fields.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        ' Loads the whole table in the order given. The connection is handled as in the unsorted
        ' overload: the adapter opens it if it is closed and restores that state afterwards.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strGetQuery As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] ORDER BY " & CheckSalesInvoiceOrderBy(strOrderBy)
            Using scCommand As New SqlCommand(strGetQuery, scConnection)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using

            End Using


        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub
    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="aspParams">The parameters to use in the fill query.</param>
    ''' <remarks>Fill must be called before use of C(Column)Match-type methods.</remarks>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Each parameter becomes an equality test on the column of the same name; the loop writes
        ' no other operator. The connection follows the adapter's open-if-closed rule.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strFillQuery As String
            Dim lstCriteria As New List(Of String)

            strFillQuery = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Sample Criteria:
            ' UnitPrice BETWEEN @UnitPrice1 AND @UnitPrice2
            ' ShipVia IN (@ShipVia, @ShipVia2, @ShipVia3)

            For Each spParam As SqlParameter In aspParams
                ' The name is used as it stands as the SQL variable, and SQL Server requires
                ' variables to begin with '@'. Checking here reports a missing prefix by the
                ' parameter's name instead of as a server syntax error.
                If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                ' The column comes from the parameter name with '@' trimmed from both ends, so
                ' "@CustomerID" gives "[CustomerID] = @CustomerID". Every parameter name must
                ' therefore match a SalesInvoice column exactly. The leading '@' test above is the
                ' only check made on the name before it goes into the SQL text.
                lstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' When no parameters are passed, the ParamArray is an empty array. The loop then adds
            ' nothing and no WHERE is written, so every SalesInvoice row is loaded.
            If lstCriteria.Count > 0 Then
                ' The criteria are joined with AND, so each parameter narrows the result. A
                ' parameter whose Value is DBNull gives "= NULL", which matches no row under SQL
                ' Server's default ANSI_NULLS setting.
                strFillQuery &= " WHERE " & Strings.Join(lstCriteria.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strFillQuery, scConnection)

                ' The SQL text names exactly the parameters in this array. Two parameters with the
                ' same name give duplicate criteria, and the server refuses the repeated variable
                ' declaration. A SqlParameter already held by another command's collection makes
                ' AddRange throw, so give each call its own parameter objects.
                scCommand.Parameters.AddRange(aspParams)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using
            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub

    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values, ordered by provided fields.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="aspParams">The parameters to use in the fill query.</param>
    ''' <remarks>Fill must be called before use of C(Column)Match-type methods.</remarks>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Same criteria building as Fill, followed by an ORDER BY.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strFillQuery As String
            Dim lstCriteria As New List(Of String)

            strFillQuery = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Sample Criteria:
            ' UnitPrice BETWEEN @UnitPrice1 AND @UnitPrice2
            ' ShipVia IN (@ShipVia, @ShipVia2, @ShipVia3)

            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                ' Same mapping as in Fill: the parameter name without '@' must be an exact
                ' SalesInvoice column.
                lstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            If lstCriteria.Count > 0 Then
                strFillQuery &= " WHERE " & Strings.Join(lstCriteria.ToArray, " AND ")
            End If

            ' T-SQL requires ORDER BY after WHERE, so the sort is appended only once the criteria
            ' have been joined.
            strFillQuery &= " ORDER BY " & CheckSalesInvoiceOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strFillQuery, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using
            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub
    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values using LIKE criteria for string parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="aspParams">The parameters to use in the fill query.</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Like Fill with parameters, except that string values are matched with LIKE. No
        ' parameters means no WHERE and the whole table.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strFillQuery As String
            Dim lstCriteria As New List(Of String)

            strFillQuery = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Sample Criteria:
            ' ProductName LIKE @ProductName    (use when passing in a string intended as a starts-with or contains match)
            ' ProductID = @ProductID           (use when passing in a numeric value, or an exact-match string)

            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then _
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                ' The operator depends on the runtime type of Value. A System.String gets LIKE;
                ' DBNull, numbers, dates and SqlString values get "=". Wildcards must be inside
                ' the value itself: "ACME%" matches names starting with ACME. The characters %, _
                ' and [ in a string value act as pattern characters.
                If TypeOf spParam.Value Is String Then
                    lstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    ' Non-string values, including DBNull, get the same "=" test as in Fill, with
                    ' the same result for NULL.
                    lstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next

            If lstCriteria.Count > 0 Then
                strFillQuery &= " WHERE " & Strings.Join(lstCriteria.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strFillQuery, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using
            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub

    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values using LIKE criteria for string parameters, ordered by provided fields.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="aspParams">The parameters to use in the fill query.</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' FillLike followed by an ORDER BY, which is appended after the WHERE clause as T-SQL
        ' requires.
        Try

            Dim strFillQuery As String
            Dim lstCriteria As New List(Of String)

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            strFillQuery = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Sample Criteria:
            ' ProductName LIKE @ProductName    (use when passing in a string intended as a starts-with or contains match)
            ' ProductID = @ProductID           (use when passing in a numeric value, or an exact-match string)

            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then _
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                ' Same operator choice as FillLike: only a System.String Value gets LIKE, so put
                ' %, _ or [ in the value for a partial match.
                If TypeOf spParam.Value Is String Then
                    lstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next

            If lstCriteria.Count > 0 Then
                strFillQuery &= " WHERE " & Strings.Join(lstCriteria.ToArray, " AND ")
            End If

            ' This must stay after the WHERE clause is added; the reverse order gives invalid SQL.
            strFillQuery &= " ORDER BY " & CheckSalesInvoiceOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strFillQuery, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using
            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub
    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by a single primary key value.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="intSalesInvoiceID">The SalesInvoiceID of the SalesInvoice to fill. Optional.</param>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intSalesInvoiceID As System.Int32)
        ' Reads one invoice by ID on the caller's connection. It adds no rows if the ID is not
        ' found. An open connection stays open; a closed one is opened and closed again by the
        ' adapter.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strGetQuery As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"
            Using scCommand As New SqlCommand(strGetQuery, scConnection)

                '++If you want to add filtering to this Fill procedure,
                '++make sure the record retrieval criteria always
                '++includes filtering by PrimaryKey.
                scCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using
            End Using


        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub

    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values, ordered by provided fields.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="intSalesInvoiceID">The SalesInvoiceID of the SalesInvoice to fill. Optional.</param>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intSalesInvoiceID As System.Int32)
        ' The sorted form of the previous overload. The ID filter stays in place, and strOrderBy
        ' is checked before use.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strGetQuery As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID ORDER BY " & CheckSalesInvoiceOrderBy(strOrderBy)
            Using scCommand As New SqlCommand(strGetQuery, scConnection)

                '++If you want to add filtering to this Fill procedure,
                '++make sure the record retrieval criteria always
                '++includes filtering by PrimaryKey.
                scCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using
            End Using


        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub
    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by a single primary key value.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="stTransaction">The SqlTransaction to associate with the DataSet fill. Optional.</param>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' stTransaction must be the transaction active on scConnection; SqlClient rejects a
        ' command whose transaction belongs to another connection. Rows read here include changes
        ' the same transaction has not yet committed.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strGetQuery As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
            ' Attaching the transaction is required whenever the connection has a pending local
            ' transaction; without it, SqlClient refuses to execute the command.
            Using scCommand As New SqlCommand(strGetQuery, scConnection, stTransaction)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using

            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub

    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values, ordered by provided fields.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="stTransaction">The SqlTransaction to associate with the DataSet fill. Optional.</param>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Sorted whole-table read inside the caller's transaction. The transaction rule is the
        ' same as for the unsorted overload.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strGetQuery As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] ORDER BY " & CheckSalesInvoiceOrderBy(strOrderBy)
            Using scCommand As New SqlCommand(strGetQuery, scConnection, stTransaction)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using

            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub
    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="stTransaction">The SqlTransaction to associate with the DataSet fill. Optional.</param>
    ''' <param name="aspParams">The parameters to use in the fill query.</param>
    ''' <remarks>Fill must be called before use of C(Column)Match-type methods.</remarks>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Parameter-filtered read inside the caller's transaction. Criteria are built exactly as
        ' in Fill with a connection only.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strFillQuery As String
            Dim lstCriteria As New List(Of String)

            strFillQuery = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Sample Criteria:
            ' UnitPrice BETWEEN @UnitPrice1 AND @UnitPrice2
            ' ShipVia IN (@ShipVia, @ShipVia2, @ShipVia3)

            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                lstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            If lstCriteria.Count > 0 Then
                strFillQuery &= " WHERE " & Strings.Join(lstCriteria.ToArray, " AND ")
            End If

            ' The transaction must be attached before the adapter runs the command, or a
            ' connection with a pending transaction refuses it.
            Using scCommand As New SqlCommand(strFillQuery, scConnection, stTransaction)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using
            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub

    ''' <summary>
    ''' Retrieves a DataSet of all records for the (generated) DataAdapter, optionally constrained by one or more values, ordered by provided fields.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill. New records are merged into the DataSet with 
    ''' their primary key values match, existing records in the DataSet are updated.</param>
    ''' <param name="scConnection">The SqlConnection to associate with the DataSet fill. Optional.</param>
    ''' <param name="stTransaction">The SqlTransaction to associate with the DataSet fill. Optional.</param>
    ''' <param name="aspParams">The parameters to use in the fill query.</param>
    ''' <remarks>Fill must be called before use of C(Column)Match-type methods.</remarks>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Filtered and sorted read inside the caller's transaction. WHERE is built first, then
        ' ORDER BY.
        Try

            '++Check the following query for correctness:
            '++ - any text values/search strings should be enclosed in single-quote characters ('''').
            '++ - if searching string fields for a value, consider adding N to indicate unicode (e.g. N'searchtext')
            '++ - datetime and datetimeoffset constants should be enclosed in single-quotes and ISO8601 formatted ('YYYY-MM-DDTHH:MM:SS[.nnn]').

            Dim strFillQuery As String
            Dim lstCriteria As New List(Of String)

            strFillQuery = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Sample Criteria:
            ' UnitPrice BETWEEN @UnitPrice1 AND @UnitPrice2
            ' ShipVia IN (@ShipVia, @ShipVia2, @ShipVia3)

            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                lstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            If lstCriteria.Count > 0 Then
                strFillQuery &= " WHERE " & Strings.Join(lstCriteria.ToArray, " AND ")
            End If

            ' The ORDER BY comes last, after the optional WHERE; with no parameters it follows
            ' FROM directly.
            strFillQuery &= " ORDER BY " & CheckSalesInvoiceOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strFillQuery, scConnection, stTransaction)

                ' Same parameter rules as Fill: every name must be unique and must not belong to
                ' another command's collection.
                scCommand.Parameters.AddRange(aspParams)

                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using
            End Using

        Catch Exp As System.Threading.ThreadAbortException
            '++Do nothing
            Throw

        Catch Exp As Exception
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & Exp.Message, Exp)

        End Try

    End Sub

    ''' <summary>
    ''' Accepts an ORDER BY list made only of column names, brackets, dots, commas and spaces.
    ''' </summary>
    Private Shared Function CheckSalesInvoiceOrderBy(ByVal strOrderBy As String) As String
        ' The pattern admits column names, plain or in square brackets and joined by dots, each
        ' optionally followed by ASC or DESC, separated by commas. "[InvoiceDate] DESC, [Name]"
        ' passes, while any quote, semicolon, hyphen, parenthesis or further word is rejected.
        ' A Nothing argument skips the test.
        If strOrderBy IsNot Nothing AndAlso Not IsColumnList(strOrderBy) Then
            ' This is thrown inside the caller's Try, so the caller's general Catch wraps it in a
            ' second ApplicationException whose text repeats this message.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' Every caller appends this result directly after "ORDER BY ", so an empty string or
        ' Nothing gives a valid ORDER BY that leaves the row order undefined.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        Return strOrderBy
    End Function

    ''' <summary>
    ''' True when the sort text is a list of column names, plain or in square brackets and joined by
    ''' dots, each optionally followed by ASC or DESC (in any case), separated by commas. An empty
    ''' text is a list of none.
    ''' </summary>
    Private Shared Function IsColumnList(ByVal strOrderBy As String) As Boolean
        Return Regex.IsMatch(strOrderBy, "^\s*((\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?(\s*,\s*(\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?)*)?\s*$", RegexOptions.IgnoreCase)
    End Function
End Class
