' Reads rows of the Supplier table, always with the same 31 columns, into ADO.NET datasets. The
' first group of methods runs inside a connection and transaction the caller supplies and returns
' a new clsDsSMSupplier. The second group fills a DataSet the caller passes in; most overloads
' open a short-lived connection from g_strConnectionStringBrivoRix, and the last one uses a
' connection the caller supplies. Rows are filtered either by a single SupplierID or by
' SqlParameter lists whose names become column names in an AND-joined WHERE clause; the Like
' variants switch string values to LIKE. Sort variants append a caller-supplied ORDER BY, and all
' methods rethrow failures other than a thread abort as an ApplicationException that wraps the
' original.
Imports System.Data
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier

#Region " UK Methods "

    ''' <summary>
    ''' Returns a new clsDsSMSupplier whose "Supplier" table holds the rows matching intSupplierID,
    ''' read through the caller's connection and transaction. It builds the same query as
    ''' GetRecord(scConnection, stTransaction, intSupplierID); only the method name in the wrapped
    ''' error text differs. When no row matches, an empty dataset is returned rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, intSupplierID As Integer) As clsDsSMSupplier

        ' Everything below, including building the command and the fill, runs inside this block,
        ' so any error reaches the caller wrapped in the ApplicationException at the end.
        Try

            Dim strSQL As String

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]" _
            & " WHERE [SupplierID] = @SupplierID"

            ' The command is tied to stTransaction, so the read can see rows that transaction has
            ' written but not yet committed. ADO.NET requires the transaction to belong to
            ' scConnection; otherwise ExecuteReader, which Fill calls, throws and the error is
            ' wrapped below.
            Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                ' Add parameters.
                cmdSelect.Parameters.AddWithValue("@SupplierID", intSupplierID)

                ' Fill the data adapter.
                Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)
                    ' A fresh dataset is created on each call, so results from earlier calls are
                    ' never mixed into the one returned.
                    Dim objDsUKsupplier As New clsDsSMSupplier()

                    ' The adapter fills the table named "Supplier", creating it if the dataset
                    ' lacks one. When the connection is already open, as it must be inside a live
                    ' transaction, Fill leaves it open for the caller.
                    dtaDataAdapter.Fill(objDsUKsupplier, "Supplier")

                    ' Returning from inside the Using blocks still disposes the adapter and the
                    ' command, but the caller's connection and transaction remain open and
                    ' unchanged.
                    Return objDsUKsupplier
                End Using

            End Using

        Catch ex As System.Threading.ThreadAbortException

            ' Caught ahead of the general handler so that a thread abort leaves with its own type
            ' instead of being wrapped as an ApplicationException.
            Throw

        Catch ex As Exception

            ' The message text is prefixed with the method and table name, and the original
            ' exception is kept as InnerException, so SQL error numbers and the stack can still be
            ' inspected there.
            Throw New ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Function

    ''' <summary>
    ''' Same single-ID lookup as GetDataSet: a new clsDsSMSupplier filled through the caller's
    ''' connection and transaction, with zero rows when intSupplierID matches nothing.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, intSupplierID As Integer) As clsDsSMSupplier

        Try

            Dim strSQL As String

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]" _
            & " WHERE [SupplierID] = @SupplierID"

            ' Joins the caller's transaction in the same way as GetDataSet, so the connection must
            ' be open and own stTransaction.
            Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                ' Add parameters.
                cmdSelect.Parameters.AddWithValue("@SupplierID", intSupplierID)

                ' Fill the data adapter.
                Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)
                    Dim objDsUKsupplier As New clsDsSMSupplier()

                    ' The rows go into a table named "Supplier" in the new dataset; the typed
                    ' members of clsDsSMSupplier depend on that table name.
                    dtaDataAdapter.Fill(objDsUKsupplier, "Supplier")

                    Return objDsUKsupplier
                End Using

            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The wrapped message names GetRecord, which lets callers tell this lookup apart from
            ' GetDataSet in logs.
            Throw New ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Function

    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsSMSupplier

        Try

            ' Starts as the unfiltered SELECT; the WHERE clause is appended only after every
            ' parameter name has been checked.
            Dim strSQL As System.String
            Dim spParam As SqlParameter
            ' Collects one "[Column] = @Column" condition per parameter, in the order the
            ' parameters were passed.
            Dim strWhere As New System.Collections.Generic.List(Of System.String)

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]"

            ' Process any parameters.
            For Each spParam In aspParams

                ' A parameter without a leading @ stops all further processing.
                If Not spParam.ParameterName.StartsWith("@") Then

                    ' The throw is caught by the general handler further down and wrapped, so the
                    ' caller sees a message of the form "clsDbSMSupplier.GetRecord: Error
                    ' retrieving data from table "Supplier": Parameter name missing leading '@'.
                    ' Parameter: Name". No SQL runs once a name fails.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                Else

                    ' Add parameter to WHERE clause.
                    '--------------------------------
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                End If

            Next

            ' When the ParamArray is empty no WHERE is added, so the query reads the whole table.
            If strWhere.Count > 0 Then
                ' Conditions are joined with AND. For "@Name" and "@IsMill", for example, the
                ' result is " WHERE [Name] = @Name AND [IsMill] = @IsMill", so a row must match
                ' every parameter.
                strSQL = strSQL & " WHERE " & Join(strWhere.ToArray(), " AND ")
            End If

            ' The caller's SqlParameter objects are added to this command as they are, so their
            ' values, types and sizes are sent unchanged and the names in the WHERE text must
            ' match them exactly.
            Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                ' Add parameters.
                cmdSelect.Parameters.AddRange(aspParams)

                ' Fill the data adapter.
                Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)
                    Dim objDsUKsupplier As New clsDsSMSupplier()

                    ' Filled through the caller's open connection, which Fill leaves open
                    ' afterwards.
                    dtaDataAdapter.Fill(objDsUKsupplier, "Supplier")

                    Return objDsUKsupplier
                End Using

            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' Wrapped with the same prefix as the single-ID GetRecord overload, so the message
            ' does not show which overload failed.
            Throw New ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Function

    Friend Shared Function GetRecordLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsSMSupplier

        Try

            Dim strSQL As System.String
            Dim spParam As SqlParameter
            Dim strWhere As New System.Collections.Generic.List(Of System.String)

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]"

            ' Process any parameters.
            For Each spParam In aspParams

                ' A parameter without a leading @ stops all further processing.
                If Not spParam.ParameterName.StartsWith("@") Then

                    ' As in GetRecord, this exception is wrapped by the general handler below
                    ' before it reaches the caller, and no query is run.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                Else

                    ' Add parameter to WHERE clause.
                    '--------------------------------
                    If TypeOf spParam.Value Is System.String Then
                        ' The choice follows the runtime type of Value, not the parameter's
                        ' SqlDbType, so a parameter typed as NVarChar whose Value is not a String
                        ' gets "=" instead.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Values that are not strings, including Nothing and DBNull.Value, take
                        ' this equality branch.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                End If

            Next

            ' With no parameters the filter is omitted and every row is read.
            If strWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(strWhere.ToArray(), " AND ")
            End If

            ' The command is bound to the caller's transaction, as in the other GetRecord
            ' overloads, so the connection must be open and own stTransaction.
            Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                ' Add parameters.
                cmdSelect.Parameters.AddRange(aspParams)

                ' Fill the data adapter.
                Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)
                    Dim objDsUKsupplier As New clsDsSMSupplier()

                    dtaDataAdapter.Fill(objDsUKsupplier, "Supplier")

                    Return objDsUKsupplier
                End Using

            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The message names GetRecord rather than GetRecordLike, so logs show the same prefix
            ' for both methods.
            Throw New ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Function

#End Region

#Region " SA Methods "

    ''' <summary>
    ''' Appends every Supplier row, unfiltered, into the "Supplier" table of the caller's dataset
    ''' and returns nothing. Calling it twice into the same dataset adds the rows again unless that
    ''' table has a primary key, in which case matching rows are refreshed instead.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet)

        Try

            ' The query text is fixed, with no parameters and no user input.
            Dim strSQL As System.String

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]"

            ' Each call opens its own connection from g_strConnectionStringBrivoRix, so this
            ' read never joins a transaction held by the caller.
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                ' Opened explicitly before the fill; Fill would otherwise open and close a closed
                ' connection on its own.
                scConnection.Open()

                Using cmdSelect As New SqlCommand(strSQL, scConnection)

                    ' Fill the data adapter.
                    Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                        ' Rows go into dsDataSet's "Supplier" table, which is created if missing,
                        ' so the caller's dataset is changed in place.
                        dtaDataAdapter.Fill(dsDataSet, "Supplier")

                    End Using

                End Using

                ' Closes before the Using block ends; on an exception, disposal at End Using
                ' closes the connection instead.
                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' Wraps any failure, whether in opening the connection or in the query, with the
            ' original kept as InnerException.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

    ''' <summary>
    ''' Reads every Supplier row into the caller's dataset, sorted by strOrderBy, which is placed
    ''' verbatim after ORDER BY. For example, "[Name] DESC, [SupplierID]" gives rows ordered by name
    ''' descending and then by ID.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)

        Try

            ' The check below runs before the SQL text is built, so a rejected sort clause never
            ' reaches a command.
            Dim strSQL As System.String

            ' Reject statement separators and comments in the sort clause.
            If InStr(strOrderBy, ";") > 0 OrElse InStr(strOrderBy, "--") > 0 OrElse InStr(strOrderBy, "/*") > 0 Then
                ' For a value such as "Name; x" the throw happens here; the general handler then
                ' wraps it, so the caller reads "clsDbSMSupplier.Fill: Error retrieving data from
                ' table "Supplier": Invalid ORDER BY clause: Name; x". An empty or Nothing
                ' strOrderBy passes this check and leaves a bare "ORDER BY", which the server
                ' rejects when the query runs.
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]" _
            & " ORDER BY " & strOrderBy

            ' A new connection per call, so the result is not bound to any transaction the caller
            ' holds.
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using cmdSelect As New SqlCommand(strSQL, scConnection)

                    ' Fill the data adapter.
                    Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                        ' The rows arrive in the order the server returns them, which sets their
                        ' order within the "Supplier" table of the dataset.
                        dtaDataAdapter.Fill(dsDataSet, "Supplier")

                    End Using

                End Using

                ' Explicit close; End Using also disposes the connection on the error path.
                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The message names Fill rather than FillSort.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

    ''' <summary>
    ''' Fills the caller's dataset with rows matching every supplied parameter by equality, over a
    ''' fresh connection. The WHERE clause is built the same way as in the parameter-list GetRecord,
    ''' and an empty ParamArray loads the whole table.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())

        Try

            Dim strSQL As System.String
            Dim spParam As SqlParameter
            ' One condition per parameter, joined with AND below.
            Dim strWhere As New System.Collections.Generic.List(Of System.String)

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]"

            ' Process any parameters.
            For Each spParam In aspParams

                ' A parameter without a leading @ stops all further processing.
                If Not spParam.ParameterName.StartsWith("@") Then

                    ' Raised before any connection is opened, then wrapped by the general handler.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                Else

                    ' Add parameter to WHERE clause.
                    '--------------------------------
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                End If

            Next

            ' Skipped when no parameters were passed, leaving the query unfiltered.
            If strWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(strWhere.ToArray(), " AND ")
            End If

            ' The connection is opened only after the SQL text has been built and all parameter
            ' names have passed the check.
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using cmdSelect As New SqlCommand(strSQL, scConnection)

                    ' Add parameters.
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Fill the data adapter.
                    Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                        ' The results are added to whatever the "Supplier" table already holds, so
                        ' a caller reusing a dataset may need to clear that table first.
                        dtaDataAdapter.Fill(dsDataSet, "Supplier")

                    End Using

                End Using

                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

    ''' <summary>
    ''' Combines the equality filter of Fill(dsDataSet, aspParams) with a verbatim ORDER BY. The
    ''' WHERE clause is built first, and the sort clause must follow it in SQL.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())

        Try

            Dim strSQL As System.String
            Dim spParam As SqlParameter
            ' Holds the AND conditions; it stays empty when no parameters are passed.
            Dim strWhere As New System.Collections.Generic.List(Of System.String)

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]"

            ' Process any parameters.
            For Each spParam In aspParams

                ' A parameter without a leading @ stops all further processing.
                If Not spParam.ParameterName.StartsWith("@") Then

                    ' Parameter names are checked before the sort clause, so a bad name is
                    ' reported even if strOrderBy would also fail.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                Else

                    ' Add parameter to WHERE clause.
                    '--------------------------------
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                End If

            Next

            ' With no parameters the query has no WHERE clause but is still sorted.
            If strWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(strWhere.ToArray(), " AND ")
            End If

            ' Reject statement separators and comments in the sort clause.
            If InStr(strOrderBy, ";") > 0 OrElse InStr(strOrderBy, "--") > 0 OrElse InStr(strOrderBy, "/*") > 0 Then
                ' Checked after the WHERE clause has been built but before any connection opens;
                ' the throw is wrapped by the general handler.
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If

            ' Appended last, giving for example "... FROM [Supplier] WHERE [CurrencyID] =
            ' @CurrencyID ORDER BY [Name]".
            strSQL = strSQL & " ORDER BY " & strOrderBy

            ' A separate connection per call, independent of any connection the caller holds.
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using cmdSelect As New SqlCommand(strSQL, scConnection)

                    ' Add parameters.
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Fill the data adapter.
                    Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                        ' Rows are appended to dsDataSet's "Supplier" table in the sorted order.
                        dtaDataAdapter.Fill(dsDataSet, "Supplier")

                    End Using

                End Using

                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' Wrapped with the Fill prefix used by the other fill methods.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

    ''' <summary>
    ''' Fills the caller's dataset using the same LIKE-or-equals filter as GetRecordLike, over a
    ''' fresh connection instead of the caller's transaction.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())

        Try

            Dim strSQL As System.String
            Dim spParam As SqlParameter
            ' Collects either a LIKE or an "=" condition per parameter, chosen by the type of the
            ' value.
            Dim strWhere As New System.Collections.Generic.List(Of System.String)

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]"

            ' Process any parameters.
            For Each spParam In aspParams

                ' A parameter without a leading @ stops all further processing.
                If Not spParam.ParameterName.StartsWith("@") Then

                    ' Raised before any connection is opened; the caller receives it wrapped.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                Else

                    ' Add parameter to WHERE clause.
                    '--------------------------------
                    If TypeOf spParam.Value Is System.String Then
                        ' A string value without wildcards, such as "North", gives LIKE without a
                        ' pattern, matching in the same way as equality does for the usual text
                        ' comparison.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, including Nothing and DBNull.Value, are compared by
                        ' equality.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                End If

            Next

            ' An empty ParamArray leaves the query unfiltered.
            If strWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(strWhere.ToArray(), " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using cmdSelect As New SqlCommand(strSQL, scConnection)

                    ' Add parameters.
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Fill the data adapter.
                    Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                        ' Adds the matching rows to the caller's "Supplier" table in place.
                        dtaDataAdapter.Fill(dsDataSet, "Supplier")

                    End Using

                End Using

                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The message names Fill rather than FillLike.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

    ''' <summary>
    ''' LIKE-or-equals filtering as in FillLike, followed by a verbatim ORDER BY that is checked
    ''' after the WHERE clause has been built.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())

        Try

            Dim strSQL As System.String
            Dim spParam As SqlParameter
            ' Receives one condition per parameter, in the order the parameters were given.
            Dim strWhere As New System.Collections.Generic.List(Of System.String)

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]"

            ' Process any parameters.
            For Each spParam In aspParams

                ' A parameter without a leading @ stops all further processing.
                If Not spParam.ParameterName.StartsWith("@") Then

                    ' Checked ahead of the sort clause, so a name error is the one reported when
                    ' both inputs are bad.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                Else

                    ' Add parameter to WHERE clause.
                    '--------------------------------
                    If TypeOf spParam.Value Is System.String Then
                        ' For "@Name" = "A%" with strOrderBy "[Name]", the query ends "WHERE
                        ' [Name] LIKE @Name ORDER BY [Name]".
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Equality is used for any value that is not a String at runtime.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                End If

            Next

            If strWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(strWhere.ToArray(), " AND ")
            End If

            ' Reject statement separators and comments in the sort clause.
            If InStr(strOrderBy, ";") > 0 OrElse InStr(strOrderBy, "--") > 0 OrElse InStr(strOrderBy, "/*") > 0 Then
                ' Wrapped by the general handler like the other validation errors.
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If

            ' The sort clause goes after the WHERE clause, which is required for the SQL to be
            ' valid.
            strSQL = strSQL & " ORDER BY " & strOrderBy

            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using cmdSelect As New SqlCommand(strSQL, scConnection)

                    ' Add parameters.
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Fill the data adapter.
                    Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                        ' Rows are appended to the caller's table in the sorted order.
                        dtaDataAdapter.Fill(dsDataSet, "Supplier")

                    End Using

                End Using

                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

    ''' <summary>
    ''' Fills the caller's dataset with the row or rows whose SupplierID equals intSupplierID, over
    ''' a fresh connection. When no row matches, nothing is added and no error is raised.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, intSupplierID As Integer)

        Try

            Dim strSQL As System.String

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]" _
            & " WHERE [SupplierID] = @SupplierID"

            ' Opened per call; the caller's transactions, if any, are not involved.
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using cmdSelect As New SqlCommand(strSQL, scConnection)

                    ' Add parameters.
                    cmdSelect.Parameters.AddWithValue("@SupplierID", intSupplierID)

                    ' Fill the data adapter.
                    Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                        ' Adds to the existing "Supplier" table, so filling several IDs one after
                        ' another into the same dataset gathers them together.
                        dtaDataAdapter.Fill(dsDataSet, "Supplier")

                    End Using

                End Using

                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' Errors carry the Fill prefix and keep the original as InnerException.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

    ''' <summary>
    ''' Filters by SupplierID and then applies a verbatim ORDER BY. Here the sort clause is checked
    ''' before the SQL text is built.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, intSupplierID As Integer)

        Try

            Dim strSQL As System.String

            ' Reject statement separators and comments in the sort clause.
            If InStr(strOrderBy, ";") > 0 OrElse InStr(strOrderBy, "--") > 0 OrElse InStr(strOrderBy, "/*") > 0 Then
                ' The throw is wrapped by the general handler, and no connection is opened.
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]" _
            & " WHERE [SupplierID] = @SupplierID" _
            & " ORDER BY " & strOrderBy

            ' A new connection per call, as in the other single-ID Fill.
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                Using cmdSelect As New SqlCommand(strSQL, scConnection)

                    ' Add parameters.
                    cmdSelect.Parameters.AddWithValue("@SupplierID", intSupplierID)

                    ' Fill the data adapter.
                    Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                        ' The ID parameter is bound above, so the only caller text placed directly
                        ' in the SQL is strOrderBy.
                        dtaDataAdapter.Fill(dsDataSet, "Supplier")

                    End Using

                End Using

                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' Wrapped with the Fill prefix like the other fill methods.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

    ''' <summary>
    ''' Reads every Supplier row through scConnection, which the caller supplies and keeps ownership
    ''' of; this method neither opens nor disposes it.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)

        Try

            ' The same unfiltered query as Fill(dsDataSet), run here on the caller's connection.
            Dim strSQL As System.String

            ' Create the select command.
            '---------------------------
            strSQL = "SELECT [SupplierID]" _
            & ", [Name]" _
            & ", [SupplierTypeID]" _
            & ", [CurrencyID]" _
            & ", [ExternalReference]" _
            & ", [TaxCodeID]" _
            & ", [CreatedBy]" _
            & ", [CreatedOn]" _
            & ", [UpdatedBy]" _
            & ", [UpdatedOn]" _
            & ", [System]" _
            & ", [SystemKey]" _
            & ", [Version]" _
            & ", [PaymentTermsID]" _
            & ", [IsMill]" _
            & ", [IsTransport]" _
            & ", [EDIFileFormat]" _
            & ", [EDIReference]" _
            & ", [EDIEMail]" _
            & ", [EDISubjectHeaderSuffix]" _
            & ", [RollRefReference]" _
            & ", [RollRefEDIEmail]" _
            & ", [RollReferenceInterface]" _
            & ", [POEDIReference]" _
            & ", [POEDIEmail]" _
            & ", [POEDIInterfaceOut]" _
            & ", [POEDIInterfaceIn]" _
            & ", [POEDIReferenceReturn]" _
            & ", [POEDIEmailReturn]" _
            & ", [FacilityID]" _
            & ", [IsEstimateSupplier]" _
            & " FROM [Supplier]"

            ' No transaction is attached, so if scConnection has a pending local transaction,
            ' SqlClient throws when the query runs, and the error is wrapped below.
            Using cmdSelect As New SqlCommand(strSQL, scConnection)

                ' Fill the data adapter.
                Using dtaDataAdapter As New SqlDataAdapter(cmdSelect)

                    ' If scConnection is closed, Fill opens it and closes it again afterwards; if
                    ' it is already open, it stays open for the caller.
                    dtaDataAdapter.Fill(dsDataSet, "Supplier")

                End Using

            End Using

        Catch ex As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The caller's connection is left in whatever state the failure produced; this handler
            ' only wraps the error.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)

        End Try


    End Sub

#End Region

End Class
