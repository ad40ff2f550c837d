' Reads rows of the Supplier table into the typed clsDtSMSupplier table or clsDsSMSupplier
' dataset, using a connection and transaction the caller owns. Every method starts from the same
' explicit column list. Depending on the variant, it then adds a WHERE clause built from the
' caller's parameters, with each parameter name doubling as the column name and the conditions
' joined with AND. Sort variants then append an ORDER BY built from CheckOrderByClause. The SQL is
' run through a SqlDataAdapter, and a thread abort is rethrown as is while any other failure comes
' back wrapped in an ApplicationException. The methods share no state, so they can be called in
' any order.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Friend NotInheritable Class clsDbSMSupplier
#Region " Methods "

#Region " Retrieve A DataTable "

    ' "Retrieve A DataTable" Methods

    '	Purpose:	Retrieves values from the database.
    '	Inputs:		Connection object, Transaction object, optional criteria to select by.
    '	Returns:	clsDtSMSupplier data table. If select criteria are supplied then the 
    '              table will contain the subset passing the criteria, else the entire table.

    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtSMSupplier

        ' Everything below runs inside this Try, including the missing-'@' check. That exception
        ' is caught by the general handler at the end, so the caller receives it wrapped in a
        ' second ApplicationException, with the first one as InnerException.
        Try
            'Create Where clause based on any params.
            Dim strWhere As List(Of String) = New List(Of String)
            ' Each method in this file repeats this exact column list. A change to the Supplier
            ' columns has to be made in every copy, or the methods will return different shapes.
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            ' Each parameter's name selects the column to filter on, so the caller picks filter
            ' columns simply by naming parameters. For example, New SqlParameter("@CurrencyID", 3)
            ' filters on [CurrencyID]. An empty ParamArray skips the loop and leaves the query
            ' unfiltered, which returns the whole table.
            For Each spParam As SqlParameter In aspParams
                ' Without this check, a name such as "Name" would yield "[Name] = Name". That
                ' compares the column with itself and matches rows regardless of the value, so
                ' such a name is rejected before any SQL runs.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Trim removes '@' from both ends, so "@TaxCodeID" becomes "[TaxCodeID] =
                ' @TaxCodeID". The column name is placed in the SQL text and only the value is
                ' bound. Every parameter name must therefore be a real Supplier column; any other
                ' name fails at execution and surfaces as the wrapped ApplicationException.
                strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' With @SupplierTypeID and @IsMill, the clause becomes "WHERE [SupplierTypeID] =
            ' @SupplierTypeID AND [IsMill] = @IsMill". Rows must satisfy every condition, and no
            ' OR can be expressed through these parameters.
            If strWhere.Count > 0 Then
                ' The leading space is needed because the FROM text ends without one.
                strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
            End If
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' The caller's own SqlParameter objects are attached to the command.
                ' SqlParameterCollection refuses a parameter that already belongs to another
                ' collection, so fresh parameter instances are needed for each call. Under the
                ' default ANSI_NULLS setting, a Value of DBNull makes "= @Col" match no rows, so
                ' NULL columns cannot be selected this way.
                scmSelect.Parameters.AddRange(aspParams)
                ' The adapter is given only this SELECT command and is used only to read.
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'get the data
                    Dim dtSMSupplier As clsDtSMSupplier = New clsDtSMSupplier()
                    ' Fill opens scConnection if it is closed and closes it again afterwards, and
                    ' it leaves an already open connection open. stTransaction must belong to
                    ' scConnection. When that connection has a pending transaction, SqlClient
                    ' rejects a command that is not enlisted in it.
                    sdaSMSupplier.Fill(dtSMSupplier)
                    ' Returning inside the Using blocks disposes the adapter and command only
                    ' after the table has been handed back. The DataTable is disconnected and
                    ' stays usable. A query that matches nothing gives an empty table, not
                    ' Nothing.
                    Return dtSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            ' A thread abort is passed on unchanged instead of being wrapped like the errors
            ' below.
            Throw
        Catch ex As Exception
            ' Any other failure, such as an unknown column, a SQL error or a transaction mismatch,
            ' becomes an ApplicationException. Its message embeds the original text, and its
            ' InnerException keeps the original exception.
            Throw New ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Builds the same filtered query as the ParamArray GetDataTable, then appends an ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtSMSupplier

        Try
            'Create Where clause based on any params.
            Dim strWhere As List(Of String) = New List(Of String)
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            ' Name validation and WHERE building are identical to GetDataTable, so both must
            ' change together.
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
            End If
            ' SQL requires ORDER BY to follow WHERE, so this append comes after the filter is
            ' built. The text CheckOrderByClause returns is spliced into the SQL unparameterised
            ' and must be a valid sort list over the Supplier columns, for example "[Name],
            ' [SupplierID]".
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' Both the placeholders in the text and this collection come from the same array,
                ' so every placeholder has exactly one matching parameter.
                scmSelect.Parameters.AddRange(aspParams)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'get the data
                    Dim dtSMSupplier As clsDtSMSupplier = New clsDtSMSupplier()
                    sdaSMSupplier.Fill(dtSMSupplier)
                    Return dtSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try

    End Function

    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtSMSupplier

        Try
            'Create Where clause based on any params.
            Dim strWhere As List(Of String) = New List(Of String)
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' The choice is made from the runtime type of Value, not from SqlDbType. An
                ' NVarChar parameter whose Value is DBNull takes the "=" branch. With @Name "Ab%"
                ' and @IsMill True, the clause is "[Name] LIKE @Name AND [IsMill] = @IsMill".
                If TypeOf spParam.Value Is String Then
                    ' In T-SQL, LIKE treats %, _ and [ in the value as pattern characters. A
                    ' literal value containing them has to be escaped by the caller, for example
                    ' "50[%]".
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    ' Integer IDs, Boolean flags and other non-string values keep exact equality.
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next spParam
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
            End If
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scmSelect.Parameters.AddRange(aspParams)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'get the data
                    Dim dtSMSupplier As clsDtSMSupplier = New clsDtSMSupplier()
                    sdaSMSupplier.Fill(dtSMSupplier)
                    Return dtSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Combines the LIKE handling of GetDataTableLike with the ORDER BY of GetDataTableSort.
    ''' strOrderBy comes first because a ParamArray must be the last parameter.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtSMSupplier

        Try
            'Create Where clause based on any params.
            Dim strWhere As List(Of String) = New List(Of String)
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' The same string test as GetDataTableLike, so equal inputs give equal WHERE text.
                If TypeOf spParam.Value Is String Then
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next spParam
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
            End If
            ' The ORDER BY is appended only after the mixed LIKE/equality clause is complete.
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scmSelect.Parameters.AddRange(aspParams)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'get the data
                    Dim dtSMSupplier As clsDtSMSupplier = New clsDtSMSupplier()
                    sdaSMSupplier.Fill(dtSMSupplier)
                    Return dtSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' A single Integer argument binds to this overload rather than the ParamArray one, so the
    ''' lookup is by SupplierID alone. The parameter name is fixed, so no '@' check is needed.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, intSupplierID As Integer) As clsDtSMSupplier

        Try
            ' The WHERE text is fixed, so there is no loop. An ID that matches no row gives an
            ' empty table.
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier] " &
                  "WHERE [SupplierID] = @SupplierID"
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' AddWithValue infers SqlDbType.Int from the Integer argument. Its name must equal
                ' the @SupplierID placeholder above, or the command fails with an undeclared
                ' variable.
                scmSelect.Parameters.AddWithValue("@SupplierID", intSupplierID)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'get the data
                    Dim dtSMSupplier As clsDtSMSupplier = New clsDtSMSupplier()
                    sdaSMSupplier.Fill(dtSMSupplier)
                    Return dtSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' The single-ID lookup of the overload above, with an ORDER BY appended.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, intSupplierID As Integer) As clsDtSMSupplier

        Try
            ' CheckOrderByClause is evaluated while this string is built, before the command
            ' exists. Any exception it throws is therefore wrapped by the handler below like a
            ' query failure.
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier] " &
                  "WHERE [SupplierID] = @SupplierID " &
                  "ORDER BY " & CheckOrderByClause(strOrderBy)
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' The SQL is complete at this point, so the only parameter added is the one the
                ' fixed WHERE text names.
                scmSelect.Parameters.AddWithValue("@SupplierID", intSupplierID)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'get the data
                    Dim dtSMSupplier As clsDtSMSupplier = New clsDtSMSupplier()
                    sdaSMSupplier.Fill(dtSMSupplier)
                    Return dtSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try

    End Function

#End Region


#Region " Retrieve A DataSet "

    ' "Retrieve A DataSet" Methods

    '	Purpose:	Retrieves values from the database.
    '	Inputs:		Connection object, Transaction object, optional criteria to select by.
    '	Returns:	clsDsSMSupplier dataset. If select criteria are supplied then the 
    '              table will contain the subset passing the criteria, else the entire table.

    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsSMSupplier
        ' This is the unfiltered overload: no WHERE clause and no parameters, so every Supplier
        ' row is read.
        Try
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' Fill with the source table name "Supplier" loads the rows into the dataset's
                ' DataTable of that name, and adds such a table if the dataset lacks one.
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'Create DataSet
                    Dim dsSMSupplier As clsDsSMSupplier = New clsDsSMSupplier
                    'get the data
                    sdaSMSupplier.Fill(dsSMSupplier, "Supplier")
                    ' The returned dataset is disconnected, so later use or closing of
                    ' scConnection does not affect it.
                    Return dsSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            ' A thread abort passes through unwrapped, as in the table methods.
            Throw
        Catch ex As Exception
            ' The message names GetDataSet and keeps the original error as InnerException.
            Throw New ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads every Supplier row in the order given by CheckOrderByClause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsSMSupplier
        Try
            ' With no filter, ORDER BY follows FROM directly.
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier] " &
                  "ORDER BY " & CheckOrderByClause(strOrderBy)
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'Create DataSet
                    Dim dsSMSupplier As clsDsSMSupplier = New clsDsSMSupplier
                    'get the data
                    sdaSMSupplier.Fill(dsSMSupplier, "Supplier")
                    Return dsSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' A call with only a connection and transaction binds to the parameterless GetDataSet above.
    ''' This overload runs when parameters or an explicit array are passed.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsSMSupplier
        Try
            'Create Where clause based on any params.
            Dim strWhere As List(Of String) = New List(Of String)
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            ' The same validation and equality conditions as the ParamArray GetDataTable.
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
            End If
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' Each parameter instance can be in only one command's collection, so the same
                ' SqlParameter objects cannot be reused in a second call.
                scmSelect.Parameters.AddRange(aspParams)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'Create DataSet
                    Dim dsSMSupplier As clsDsSMSupplier = New clsDsSMSupplier
                    'get the data
                    sdaSMSupplier.Fill(dsSMSupplier, "Supplier")
                    Return dsSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' The filtered dataset query with an ORDER BY, built in the same order as GetDataTableSort:
    ''' columns, then WHERE, then ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsSMSupplier
        Try
            'Create Where clause based on any params.
            Dim strWhere As List(Of String) = New List(Of String)
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
            End If
            ' The sort text is appended only after the WHERE clause, so the clause order stays
            ' valid even when no parameters are given.
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scmSelect.Parameters.AddRange(aspParams)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'Create DataSet
                    Dim dsSMSupplier As clsDsSMSupplier = New clsDsSMSupplier
                    'get the data
                    sdaSMSupplier.Fill(dsSMSupplier, "Supplier")
                    Return dsSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' The dataset form of GetDataTableLike: string values use LIKE and other values use "=".
    ''' </summary>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsSMSupplier
        Try
            'Create Where clause based on any params.
            Dim strWhere As List(Of String) = New List(Of String)
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' The branch depends on the runtime type of Value. An Integer @FacilityID gives
                ' "=" and a String @EDIReference gives LIKE.
                If TypeOf spParam.Value Is String Then
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next spParam
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
            End If
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scmSelect.Parameters.AddRange(aspParams)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'Create DataSet
                    Dim dsSMSupplier As clsDsSMSupplier = New clsDsSMSupplier
                    'get the data
                    sdaSMSupplier.Fill(dsSMSupplier, "Supplier")
                    Return dsSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Combines LIKE filtering with sorting and returns the rows inside a clsDsSMSupplier under the
    ''' Supplier table name.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsSMSupplier
        Try
            'Create Where clause based on any params.
            Dim strWhere As List(Of String) = New List(Of String)
            Dim strSQL As String =
                  "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], " &
                        "[CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], " &
                        "[PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], " &
                        "[EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " &
                        "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " &
                  "FROM [Supplier]"
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' As in GetDataSetLike, a Value of Nothing or DBNull is not a String and falls to
                ' the equality branch.
                If TypeOf spParam.Value Is String Then
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next spParam
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
            End If
            ' ORDER BY is the last clause, so it is appended after every condition.
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)
            ' Create Commands
            Using scmSelect As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scmSelect.Parameters.AddRange(aspParams)
                Using sdaSMSupplier As SqlDataAdapter = New SqlDataAdapter(scmSelect)
                    'Create DataSet
                    Dim dsSMSupplier As clsDsSMSupplier = New clsDsSMSupplier
                    'get the data
                    sdaSMSupplier.Fill(dsSMSupplier, "Supplier")
                    ' An empty match still returns the dataset object, never Nothing.
                    Return dsSMSupplier
                End Using
            End Using
        Catch eX As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' Both the validation errors and the SQL failures from this method are reported
            ' through this single wrapper.
            Throw New ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
        End Try
    End Function

#End Region

#End Region


End Class
