' Reads rows of the Supplier table over a SqlConnection that the caller supplies, and returns them
' as one typed row (clsDrSMSupplier), a typed table (clsDtSMSupplier) or a typed dataset
' (clsDsSMSupplier). Every method starts from the same 31-column SELECT. It then may add a WHERE
' clause, built from a SupplierID or from caller-supplied SqlParameters, and may append
' caller-supplied ORDER BY text. A SqlDataAdapter then fills the result. The methods share no
' state. When the connection is closed, SqlDataAdapter.Fill opens it and closes it again, so
' callers may pass it open or closed. A ThreadAbortException is rethrown unchanged; any other
' failure is wrapped in an ApplicationException that names the method and keeps the original as
' its inner exception.
Partial Friend NotInheritable Class clsDbSMSupplier
#Region " GetDataRow "
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal intSupplierID As Integer) As clsDrSMSupplier
        ' Stays Nothing when no row has the given SupplierID, so callers must test the result for
        ' Nothing rather than expect an empty row.
        Dim drData As clsDrSMSupplier = Nothing
        Try
            ' The same column list is repeated word for word in every method below. A column added
            ' to or removed from one query but not the others would give tables of different shape
            ' depending on which method filled them.
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier] " & _
                "WHERE [SupplierID] = @SupplierID"
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                ' AddWithValue infers SqlDbType.Int from the Integer argument, so the ID is sent
                ' as a typed parameter rather than being concatenated into the SQL text.
                uCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    ' The table is disposed when this block ends. Only the row taken from it
                    ' survives, and that row still refers to this table through its Table
                    ' property.
                    Using dtData = New clsDtSMSupplier
                        adpAdapter.Fill(dtData)
                        ' Only the first row is kept. With zero matching rows the condition is
                        ' False and drData keeps Nothing; with several matches the rest are
                        ' dropped.
                        If dtData.Rows.Count > 0 Then _
                         drData = dtData.Rows(0)
                    End Using
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            ' The wrapped message reads like "clsDbSMSupplier.GetDataRow: Error retrieving data
            ' from table "Supplier": " followed by the inner message. The ThreadAbortException
            ' clause has to come before this one, because otherwise the Exception clause would
            ' catch and wrap it.
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
        ' Reached only when no exception was thrown. Every failure leaves the function through one
        ' of the Throw statements above.
        Return drData
    End Function
#End Region

#Region " GetDataTable "
    ''' <summary>
    ''' Returns every Supplier row. With no ORDER BY, SQL Server returns the rows in no guaranteed
    ''' order.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDtSMSupplier
        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier]"
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    ' Unlike GetDataRow, the table is not put in a Using block, because it is
                    ' handed to the caller, who then owns and disposes it.
                    Dim dtData As New clsDtSMSupplier
                    adpAdapter.Fill(dtData)
                    ' Returning from inside the Using blocks disposes the adapter and then the
                    ' command before control reaches the caller. The filled table is unaffected.
                    Return dtData
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function

    ''' <summary>
    ''' strOrderBy is pasted verbatim after "ORDER BY", so it must be a valid T-SQL sort list such
    ''' as "[Name] DESC, [SupplierID]". An empty string leaves a bare "ORDER BY ", which SQL Server
    ''' rejects; that error then comes back wrapped in the ApplicationException below.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDtSMSupplier
        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier] " & _
                "ORDER BY " & strOrderBy
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dtData As New clsDtSMSupplier
                    ' The rows arrive in the order SQL Server sorted them, and Fill keeps that
                    ' order in the table.
                    adpAdapter.Fill(dtData)
                    Return dtData
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function


    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSMSupplier
        Try
            Dim alstFilters As New List(Of String)
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier]"
            For Each prmParam As System.Data.SqlClient.SqlParameter In aspParams
                ' The name check runs before any SQL is sent. The ApplicationException it throws
                ' is itself caught by the Exception clause below, so the caller sees it wrapped
                ' once more, with the method prefix added.
                If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                ' Trim removes "@" from both ends of the name, so "@Name" becomes the column
                ' [Name]. The parameter itself keeps its full name, which is what the filter text
                ' refers to.
                alstFilters.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
            Next
            ' Join here is the Visual Basic Strings.Join. It produces the AND list only when at
            ' least one filter exists, so the WHERE keyword is never emitted on its own.
            If alstFilters.Count > 0 Then strSQL &= " WHERE " & Join(alstFilters.ToArray, " AND ")
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                ' A SqlParameter can belong to only one SqlParameterCollection. Callers should
                ' therefore build fresh parameter objects for each call instead of reusing ones
                ' already passed to this or another command.
                uCommand.Parameters.AddRange(aspParams)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dtData As New clsDtSMSupplier
                    adpAdapter.Fill(dtData)
                    Return dtData
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function

    ''' <summary>
    ''' Behaves like the parameter-filtered GetDataTable, then sorts by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSMSupplier
        Try
            Dim alstFilters As New List(Of String)
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier]"
            For Each prmParam As System.Data.SqlClient.SqlParameter In aspParams
                If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                alstFilters.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
            Next
            If alstFilters.Count > 0 Then strSQL &= " WHERE " & Join(alstFilters.ToArray, " AND ")
            ' ORDER BY must be appended after the WHERE clause has been added. Reversing these two
            ' steps would put WHERE after ORDER BY and give invalid SQL.
            strSQL &= " ORDER BY " & strOrderBy
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                uCommand.Parameters.AddRange(aspParams)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dtData As New clsDtSMSupplier
                    adpAdapter.Fill(dtData)
                    Return dtData
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function

    Friend Shared Function GetDataTableLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSMSupplier
        Try
            Dim alstFilters As New List(Of String)
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier]"
            ' prmParam gets its type, SqlParameter, by inference from the element type of
            ' aspParams.
            For Each prmParam In aspParams
                If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                ' The choice depends on the runtime type of Value, not on SqlDbType. A Value of
                ' Nothing, DBNull or any non-String object falls through to the equality branch.
                If TypeOf prmParam.Value Is String Then
                    alstFilters.Add("[" & prmParam.ParameterName.Trim("@"c) & "] LIKE " & prmParam.ParameterName)
                Else
                    alstFilters.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
                End If
            Next
            If alstFilters.Count > 0 Then strSQL &= " WHERE " & Join(alstFilters.ToArray, " AND ")
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                uCommand.Parameters.AddRange(aspParams)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dtData As New clsDtSMSupplier
                    adpAdapter.Fill(dtData)
                    Return dtData
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function

    ''' <summary>
    ''' Combines the LIKE and equality filtering of GetDataTableLike with the caller-supplied ORDER
    ''' BY text of GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSMSupplier
        Try
            Dim alstFilters As New List(Of String)
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier]"
            For Each prmParam In aspParams
                If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                If TypeOf prmParam.Value Is String Then
                    alstFilters.Add("[" & prmParam.ParameterName.Trim("@"c) & "] LIKE " & prmParam.ParameterName)
                Else
                    alstFilters.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
                End If
            Next
            If alstFilters.Count > 0 Then strSQL &= " WHERE " & Join(alstFilters.ToArray, " AND ")
            ' Appended only after the WHERE clause, for the same reason as in the
            ' parameter-filtered GetDataTableSort.
            strSQL &= " ORDER BY " & strOrderBy
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                uCommand.Parameters.AddRange(aspParams)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dtData As New clsDtSMSupplier
                    ' Fill reads every matching row before the command and adapter are disposed on
                    ' the way out.
                    adpAdapter.Fill(dtData)
                    Return dtData
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function


    ''' <summary>
    ''' Same query as GetDataRow, but the result is a table. When no row matches, the caller gets an
    ''' empty table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal intSupplierID As Integer) As clsDtSMSupplier
        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier] " & _
                "WHERE [SupplierID] = @SupplierID"
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                uCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dtData As New clsDtSMSupplier
                    adpAdapter.Fill(dtData)
                    Return dtData
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function

    ''' <summary>
    ''' The ID filter and the caller's ORDER BY text are placed in a single string, with WHERE ahead
    ''' of ORDER BY as the SQL grammar requires.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal intSupplierID As Integer) As clsDtSMSupplier
        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier] " & _
                "WHERE [SupplierID] = @SupplierID " & _
                "ORDER BY " & strOrderBy
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                ' The ID is again passed as a typed parameter; only strOrderBy is inserted into
                ' the SQL text directly.
                uCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dtData As New clsDtSMSupplier
                    adpAdapter.Fill(dtData)
                    Return dtData
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function
#End Region

#Region " GetDataSet "
    ''' <summary>
    ''' Returns every Supplier row inside a clsDsSMSupplier dataset instead of a standalone table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDsSMSupplier
        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier]"
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dsDataSet As New clsDsSMSupplier
                    ' Fill loads into the dataset table named "Supplier". If clsDsSMSupplier holds
                    ' a table of that name its typed columns are used; otherwise the adapter adds
                    ' a new untyped table under that name.
                    adpAdapter.Fill(dsDataSet, "Supplier")
                    Return dsDataSet
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function

    ''' <summary>
    ''' Dataset counterpart of the unfiltered GetDataTableSort, with the same rules for strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDsSMSupplier
        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier] " & _
                "ORDER BY " & strOrderBy
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dsDataSet As New clsDsSMSupplier
                    ' Rows land in the dataset's "Supplier" table in the order produced by the
                    ' ORDER BY clause.
                    adpAdapter.Fill(dsDataSet, "Supplier")
                    Return dsDataSet
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function


    ''' <summary>
    ''' Dataset counterpart of the parameter-filtered GetDataTable. Filters are equality only,
    ''' joined with AND, one per parameter, and an empty parameter list returns all rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsSMSupplier
        Try
            Dim alstFilters As New List(Of String)
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier]"
            For Each prmParam As System.Data.SqlClient.SqlParameter In aspParams
                ' A name without a leading "@" stops the call before any query runs. The resulting
                ' exception reaches the caller wrapped in the GetDataSet ApplicationException.
                If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                alstFilters.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
            Next
            If alstFilters.Count > 0 Then strSQL &= " WHERE " & Join(alstFilters.ToArray, " AND ")
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                ' The same parameter objects named in the WHERE text are attached here, so each
                ' "@Name" in the SQL finds a value.
                uCommand.Parameters.AddRange(aspParams)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dsDataSet As New clsDsSMSupplier
                    adpAdapter.Fill(dsDataSet, "Supplier")
                    Return dsDataSet
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function

    ''' <summary>
    ''' Dataset counterpart of the parameter-filtered GetDataTableSort. Equality filters are built
    ''' first, and the caller's ORDER BY text is appended after them.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsSMSupplier
        Try
            Dim alstFilters As New List(Of String)
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
                "FROM [Supplier]"
            For Each prmParam As System.Data.SqlClient.SqlParameter In aspParams
                If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                alstFilters.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
            Next
            If alstFilters.Count > 0 Then strSQL &= " WHERE " & Join(alstFilters.ToArray, " AND ")
            ' Must follow the WHERE step above, so that the final text reads SELECT … FROM … WHERE
            ' … ORDER BY ….
            strSQL &= " ORDER BY " & strOrderBy
            Using uCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                uCommand.Parameters.AddRange(aspParams)
                Using adpAdapter = New System.Data.SqlClient.SqlDataAdapter(uCommand)
                    Dim dsDataSet As New clsDsSMSupplier
                    ' Fill uses the same "Supplier" table name as the other GetDataSet methods, so
                    ' all of them return datasets of the same shape.
                    adpAdapter.Fill(dsDataSet, "Supplier")
                    Return dsDataSet
                End Using
            End Using
        Catch thrException As System.Threading.ThreadAbortException
            '  Thrown by Response.End();
            Throw
        Catch exError As Exception
            ' The inner exception keeps the original error, for example a SQL syntax error raised
            ' by malformed strOrderBy text, while the message adds the method and table names.
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & exError.Message, exError)
        End Try
    End Function

#End Region


End Class
