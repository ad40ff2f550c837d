' Reads rows from the SalesInvoice table over a connection supplied by the caller and returns them
' as a single typed row, a typed table or a typed dataset. Every method selects the same fixed
' column list. The overloads differ in how they filter: by one integer id, by AND-joined clauses
' built from the caller's parameter names (equality, or LIKE for string values), or not at all.
' Some overloads also append caller-supplied ORDER BY text. Each call builds its own command and
' adapter, so no state is shared between calls. Any failure other than a thread abort is rethrown
' as an ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSalesInvoice


#Region "Data Retrieval Functions"

    '*******************************
    ' GetDataRow
    '*******************************
    ''' <summary>
    ''' Gets an clsDrSMSalesInvoice object filled with the data for a particular 
    ''' SalesInvoice row.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrSMSalesInvoice

        ' Stays Nothing unless the query returns at least one row, so a missing match reaches the
        ' caller as Nothing rather than as an exception.
        Dim dr As clsDrSMSalesInvoice = Nothing
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            ' Holds one condition per parameter, in the order the parameters were passed; the
            ' conditions are joined with AND below.
            Dim asClauses As New List(Of String)

            ' Starts with no WHERE clause; one is appended only if at least one parameter is
            ' supplied.
            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            For Each spParam In aspParams
                ' The column name is derived from the parameter name, so the leading '@' is
                ' required. A name such as "CustomerID" is rejected here, and that
                ' ApplicationException is then wrapped again by the outer Catch.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Trim removes '@' from both ends of the name, so "@CustomerID" yields
                ' "[CustomerID] = @CustomerID". The parameter name must therefore match a
                ' SalesInvoice column name, or the server rejects the statement.
                asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
            Next
            ' Two parameters @CustomerID and @StatusID make the query end in " WHERE [CustomerID]
            ' = @CustomerID AND [StatusID] = @StatusID". With no parameters nothing is appended,
            ' and the whole table is read.
            If asClauses.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asClauses.ToArray, " AND ")

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                ' The caller's own parameter objects are attached. A SqlParameter can belong to
                ' only one command's collection, so the same objects cannot be passed to a second
                ' call.
                cmCommand.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    ' The table lives only for this block; dr is taken from it before End Using
                    ' disposes it, and the returned row still refers to that table.
                    Using dt As New clsDtSMSalesInvoice
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards; a connection that is already open is left open.
                        daAdapter.Fill(dt)
                        ' Only the first row is kept. The query has no ORDER BY, so when several
                        ' rows match, which one comes first is not fixed. The assignment converts
                        ' the DataRow to clsDrSMSalesInvoice, which relies on the typed table
                        ' creating rows of that type.
                        If dt.Rows.Count > 0 Then dr = dt.Rows(0)
                    End Using
                End Using
            End Using

        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            ' Thread aborts were rethrown unchanged above. Every other error, including the
            ' missing '@' check, is wrapped with the table name and keeps the original as
            ' InnerException.
            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        ' Reached only when nothing was thrown; returns Nothing when the query produced no rows.
        Return dr

    End Function

    ''' <summary>
    ''' Gets an clsDrSMSalesInvoice object filled with the data for a particular 
    ''' SalesInvoice row.  Parameters are assumed to be like comparisons.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrSMSalesInvoice

        ' Nothing when no row matches, exactly as in the equality overload.
        Dim dr As clsDrSMSalesInvoice = Nothing
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim asClauses As New List(Of String)

            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Each parameter is validated and mapped to a column the same way as in GetDataRow;
            ' only the operator choice differs.
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Only a Value of type String gets LIKE. Numbers, dates, DBNull and Nothing all
                ' fall through to equality.
                If TypeOf spParam.Value Is String Then
                    ' No wildcards are added, so the pattern is exactly the caller's value.
                    ' "@Name" = "INV%" gives "[Name] LIKE @Name" and matches names starting with
                    ' INV; "INV1" with no % or _ matches only that text.
                    asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                Else
                    asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                End If
            Next
            ' Mixed parameters combine with AND. For example, @Name = "A%" and @StatusID = 2 give
            ' " WHERE [Name] LIKE @Name AND [StatusID] = @StatusID".
            If asClauses.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asClauses.ToArray, " AND ")

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    Using dt As New clsDtSMSalesInvoice
                        daAdapter.Fill(dt)
                        ' Only the first of possibly several matches is returned, and pattern
                        ' matches often return several rows.
                        If dt.Rows.Count > 0 Then dr = dt.Rows(0)
                    End Using
                End Using
            End Using

        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dr

    End Function

    ''' <summary>
    ''' Gets an clsDrSMSalesInvoice object filled with the data for a particular 
    ''' SalesInvoice row.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
            ByVal intSalesInvoiceID As Integer) As clsDrSMSalesInvoice

        Dim dr As clsDrSMSalesInvoice = Nothing
        Try

            ' The id filter is fixed in the SQL text, so unlike the ParamArray overloads no WHERE
            ' clause is built at run time and no '@' check is needed.
            Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                ' AddWithValue infers the parameter type from the Integer argument. An id of 42 is
                ' therefore sent as an int parameter value rather than being written into the SQL
                ' text.
                cmCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    Using dt As New clsDtSMSalesInvoice
                        daAdapter.Fill(dt)
                        ' An id with no row leaves dr as Nothing; if several rows carried this id,
                        ' only the first would be returned.
                        If dt.Rows.Count > 0 Then dr = dt.Rows(0)
                    End Using
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        ' Nothing here means the id was not found; errors never reach this line.
        Return dr

    End Function


    '*******************************
    ' GetDataTable
    '*******************************
    ''' <summary>
    ''' Gets an clsDtSMSalesInvoice object filled with the data for all SalesInvoice rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtSMSalesInvoice

        ' Assigned only inside the Try. Every path that skips the assignment ends in a throw, so
        ' Return never sees an unassigned table.
        Dim dt As clsDtSMSalesInvoice
        Try

            Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    ' The table is not in a Using block because it is handed to the caller, who
                    ' then owns it.
                    dt = New clsDtSMSalesInvoice
                    ' Loads every SalesInvoice row into memory in one pass. An empty SalesInvoice
                    ' table gives an empty table, not Nothing.
                    daAdapter.Fill(dt)
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Gets an clsDtSMSalesInvoice object filled with the data for all SalesInvoice rows, 
    ''' sorted by the specified order-by clause.
    ''' </summary>
    ''' <param name="strOrderBy">An order-by clause, not including ORDER BY itself</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection) As clsDtSMSalesInvoice

        Dim dt As clsDtSMSalesInvoice
        Try

            ' strOrderBy is appended verbatim after ORDER BY, so it must be valid T-SQL such as
            ' "[InvoiceDate] DESC, [SalesInvoiceID]". An empty or malformed string makes the
            ' server reject the statement, which surfaces as the wrapped ApplicationException.
            Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    dt = New clsDtSMSalesInvoice
                    ' The rows arrive in the server's sort order, and Fill appends them to the
                    ' table in that order.
                    daAdapter.Fill(dt)
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Gets an clsDtSMSalesInvoice object filled with any SalesInvoice table rows matching
    ''' the specified condition.
    ''' </summary>
    ''' <param name="aspParams">Array of SqlParameter objects containing SalesInvoice columns 
    ''' to be included in criteria</param>
    ''' <remarks>Each column is compared with "=". If multiple SqlParameters are specified, 
    ''' they are considered to be ANDed together.</remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtSMSalesInvoice

        ' Unlike GetDataRow, all matching rows are returned, and the table is not disposed here.
        Dim dt As clsDtSMSalesInvoice
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim asClauses As New List(Of String)

            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Builds the same equality clause as GetDataRow, e.g. "@ContractID" becomes
                ' "[ContractID] = @ContractID".
                asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
            Next
            ' With no parameters no WHERE is added, so this overload then returns the same rows as
            ' GetDataTable(scConnection).
            If asClauses.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asClauses.ToArray, " AND ")

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                ' The same ownership rule applies here: parameter objects already attached to an
                ' earlier command cannot be added again.
                cmCommand.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    dt = New clsDtSMSalesInvoice
                    ' No matches gives an empty table rather than Nothing.
                    daAdapter.Fill(dt)
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Gets an clsDtSMSalesInvoice object filled with any SalesInvoice table rows matching
    ''' the specified condition, sorted by the specified order-by clause.
    ''' </summary>
    ''' <param name="strOrderBy">An order-by clause, not including ORDER BY itself</param>
    ''' <param name="aspParams">Array of SqlParameter objects containing SalesInvoice columns 
    ''' to be included in criteria</param>
    ''' <remarks>Each column is compared with "=". If multiple SqlParameters are specified, 
    ''' they are considered to be ANDed together.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtSMSalesInvoice

        Dim dt As clsDtSMSalesInvoice
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim asClauses As New List(Of String)

            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Parameter names are checked and turned into column names exactly as in GetDataTable.
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
            Next
            ' The WHERE clause has to be in place before the sort text, because ORDER BY must
            ' follow WHERE in T-SQL.
            If asClauses.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asClauses.ToArray, " AND ")
            ' Appended whether or not a WHERE was added. For example, @StatusID with
            ' "[InvoiceDate]" yields "... WHERE [StatusID] = @StatusID ORDER BY [InvoiceDate]",
            ' and with no parameters the sort applies to the whole table.
            strSQL = strSQL & " ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    dt = New clsDtSMSalesInvoice
                    ' The rows keep the order the server returned them in.
                    daAdapter.Fill(dt)
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Gets an clsDtSMSalesInvoice object filled with any SalesInvoice table rows matching
    ''' the specified condition.  Parameters are assumed to be like comparisons.
    ''' </summary>
    ''' <param name="aspParams">Array of SqlParameter objects containing SalesInvoice columns 
    ''' to be included in criteria</param>
    ''' <remarks>In the case of string values, the "LIKE" operator is used, otherwise "=". 
    ''' If multiple SqlParameters are specified, they are considered to be ANDed together.</remarks>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtSMSalesInvoice

        Dim dt As clsDtSMSalesInvoice
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim asClauses As New List(Of String)

            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' String values become LIKE and every other value becomes "=", so a numeric id
                ' passed here is still matched exactly.
                If TypeOf spParam.Value Is String Then
                    asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                Else
                    asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                End If
            Next
            ' Conditions are AND-joined, so each pattern and equality must hold for a row to be
            ' returned.
            If asClauses.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asClauses.ToArray, " AND ")

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    dt = New clsDtSMSalesInvoice
                    ' All rows that satisfy the patterns are loaded, which for a broad pattern
                    ' such as "%" can be the whole table.
                    daAdapter.Fill(dt)
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Gets an clsDtSMSalesInvoice object filled with any SalesInvoice table rows matching
    ''' the specified condition sorted by the specified order-by clause.  Parameters are 
    ''' assumed to be like comparisons.
    ''' </summary>
    ''' <param name="strOrderBy">An order-by clause, not including ORDER BY itself</param>
    ''' <param name="aspParams">Array of SqlParameter objects containing SalesInvoice columns 
    ''' to be included in criteria</param>
    ''' <remarks>In the case of string values, the "LIKE" operator is used, otherwise "=". 
    ''' If multiple SqlParameters are specified, they are considered to be ANDed together.</remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtSMSalesInvoice

        Dim dt As clsDtSMSalesInvoice
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim asClauses As New List(Of String)

            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' The operator is chosen per parameter by the runtime type of its Value, as in
                ' GetDataTableLike.
                If TypeOf spParam.Value Is String Then
                    asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                Else
                    asClauses.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                End If
            Next
            ' Built before the sort text so that WHERE precedes ORDER BY in the final statement.
            If asClauses.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asClauses.ToArray, " AND ")
            ' For example, @Name = "A%" with "[Name]" gives "... WHERE [Name] LIKE @Name ORDER BY
            ' [Name]".
            strSQL = strSQL & " ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    dt = New clsDtSMSalesInvoice
                    daAdapter.Fill(dt)
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Gets an clsDtSMSalesInvoice object filled with the data for a particular SalesInvoice row.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
            ByVal intSalesInvoiceID As Integer) As clsDtSMSalesInvoice

        Dim dt As clsDtSMSalesInvoice
        Try

            ' Same fixed id filter as the single-row overload, but the result is a table.
            Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                ' The Integer overload of AddWithValue sends the id as an int parameter.
                cmCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    dt = New clsDtSMSalesInvoice
                    ' A missing id gives an empty table here, whereas GetDataRow returns Nothing
                    ' in that case.
                    daAdapter.Fill(dt)
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Gets an clsDtSMSalesInvoice object filled with the data for a particular SalesInvoice row, 
    ''' sorted by the specified order-by clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal intSalesInvoiceID As Integer) As clsDtSMSalesInvoice

        Dim dt As clsDtSMSalesInvoice
        Try

            ' The ORDER BY text follows the fixed id filter, so it only decides the order among
            ' rows that share this id.
            Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                ' Only the id is parameterised; the sort text is already part of the SQL string.
                cmCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    dt = New clsDtSMSalesInvoice
                    daAdapter.Fill(dt)
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return dt

    End Function


    '*******************************
    ' GetDataSet
    '*******************************
    ''' <summary>
    ''' Gets an clsDsSMSalesInvoice object filled with the data for all SalesInvoice rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsSMSalesInvoice

        ' Assigned only inside the Try, like the table overloads; a failure never reaches Return.
        Dim ds As clsDsSMSalesInvoice
        Try

            Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    ' A fresh dataset is created per call and handed to the caller to own.
                    ds = New clsDsSMSalesInvoice
                    ' The rows go into the dataset table named "SalesInvoice". If the typed
                    ' dataset already defines a table with that name, Fill fills it; otherwise
                    ' Fill creates one. Typed access therefore sees the rows only when this name
                    ' matches the dataset's own table.
                    daAdapter.Fill(ds, "SalesInvoice")
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        Return ds

    End Function

    ''' <summary>
    ''' Gets an clsDsSMSalesInvoice object filled with the data for all SalesInvoice rows, 
    ''' sorted by the specified order-by clause.
    ''' </summary>
    ''' <param name="strOrderBy">An order-by clause, not including ORDER BY itself</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection) As clsDsSMSalesInvoice

        Dim ds As clsDsSMSalesInvoice
        Try

            ' As in GetDataTableSort, strOrderBy is appended verbatim and must be valid ORDER BY
            ' text without the keywords themselves.
            Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    ds = New clsDsSMSalesInvoice
                    ' Loads the sorted rows into the same "SalesInvoice" table name as GetDataSet,
                    ' so both methods return datasets of the same shape.
                    daAdapter.Fill(ds, "SalesInvoice")
                End Using
            End Using
        Catch xThreadAbort As Threading.ThreadAbortException

            'ignore thread aborting error
            Throw

        Catch X As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error " & _
                      "retrieving data from table ""SalesInvoice"": " & X.Message, X)

        End Try
        ' Reached only after a successful Fill; an empty SalesInvoice table still yields a dataset
        ' whose table has no rows.
        Return ds

    End Function

#End Region

End Class
