' Loads rows of the Supplier table into a caller-supplied DataSet under the table name "Supplier".
' Each overload builds the same SELECT column list and hands it to a SqlDataAdapter. The overloads
' vary in three ways: an optional sort text appended as ORDER BY, an optional filter, and an
' optional SqlTransaction attached to the command. The filter is either a single SupplierID or a
' ParamArray of SqlParameters turned into an AND-joined WHERE, using equality or, in the Like
' variants, LIKE for string values. No state is shared between calls, since each call creates and
' disposes its own command and adapter. Every overload rethrows ThreadAbortException unchanged and
' wraps any other failure in an ApplicationException that keeps the original as InnerException.
Option Strict On
Option Explicit On

Imports System
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier

    ''' <summary>
    ''' Unfiltered load sorted by strOrderBy, which is concatenated after ORDER BY as given, so it
    ''' must already be a valid sort list such as "[Name] ASC, [SupplierID]". No transaction is
    ''' attached, so this overload is for a connection without a pending local transaction.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)

        Try
            ' The column list is repeated in every overload. A column added or renamed must be
            ' changed in all of them so the "Supplier" table built in the DataSet has the same
            ' columns whichever overload filled it.
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier] ORDER BY " & strOrderBy

            ' The Using blocks dispose the command and adapter even when Fill throws. The
            ' connection stays owned by the caller: Fill opens it for the query and closes it
            ' again if it was closed, and leaves it open if it was open.
            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    ' Fill creates the "Supplier" DataTable on first use and adds rows to it on
                    ' later calls, merging by key only if the table has a primary key. Callers
                    ' wanting only this result should clear the table first.
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            ' Rethrown as-is so a thread abort is not turned into an ApplicationException by the
            ' general handler below.
            Throw
        Catch ex As Exception
            ' Any other failure, including a SQL error from bad sort text, is wrapped with the
            ' table name in the message, and the original exception is kept as InnerException for
            ' diagnosis.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        Try
            Dim strSQL As String

            ' Holds one condition per parameter. It stays empty when the ParamArray is empty,
            ' which leaves the WHERE off entirely.
            Dim lWhere As New List(Of String)
            Dim parm As SqlParameter

            strSQL = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Setup WHERE clause
            For Each parm In aspParams
                ' The '@' prefix is required because the same name serves both as the placeholder
                ' in the SQL text and, once stripped, as the column name. A name like "Name" fails
                ' here before any SQL is sent, and this exception is then wrapped again by the
                ' outer catch.
                If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + parm.ParameterName)

                ' Trim strips '@' from both ends, so "@SupplierTypeID" yields "[SupplierTypeID] =
                ' @SupplierTypeID". The column must therefore be named exactly like the parameter
                ' minus its prefix.
                lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] = " & parm.ParameterName)
            Next

            ' Worked example: parameters @SupplierTypeID and @IsMill give " WHERE [SupplierTypeID]
            ' = @SupplierTypeID AND [IsMill] = @IsMill". Join inserts " AND " only between items,
            ' so a single parameter produces no AND at all.
            If lWhere.Count > 0 Then strSQL += " WHERE " & Join(lWhere.ToArray(), " AND ")

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                ' The caller's own SqlParameter objects are added, so their values, types and
                ' sizes are sent as set. A parameter that already belongs to another command's
                ' collection makes AddRange throw, and that error arrives wrapped.
                oCommand.Parameters.AddRange(aspParams)

                ' The adapter takes oCommand as its select command, so the WHERE text and the
                ' bound parameters travel together.
                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same WHERE building as the parameter overload of Fill, with the sort text appended last.
    ''' That order is required because SQL Server expects ORDER BY after WHERE.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        Try
            Dim strSQL As String

            Dim lWhere As New List(Of String)
            Dim parm As SqlParameter

            strSQL = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Setup WHERE clause
            For Each parm In aspParams
                If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + parm.ParameterName)

                lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] = " & parm.ParameterName)
            Next

            If lWhere.Count > 0 Then strSQL += " WHERE " & Join(lWhere.ToArray(), " AND ")

            ' Appended after the optional WHERE, so both "... FROM [Supplier] ORDER BY x" and "...
            ' WHERE ... ORDER BY x" are produced correctly. An empty strOrderBy leaves a bare
            ' ORDER BY, which the server rejects, and that error is wrapped.
            strSQL += " ORDER BY " & strOrderBy

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                oCommand.Parameters.AddRange(aspParams)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        Try
            Dim strSQL As String

            Dim lWhere As New List(Of String)
            Dim parm As SqlParameter

            strSQL = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Setup WHERE clause
            For Each parm In aspParams
                If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + parm.ParameterName)

                ' TypeOf tests the runtime value, not the parameter's SqlDbType. A parameter typed
                ' NVarChar but holding Nothing or DBNull.Value therefore takes the equality
                ' branch.
                If TypeOf parm.Value Is String Then
                    lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & parm.ParameterName)
                Else
                    lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] = " & parm.ParameterName)
                End If
            Next

            ' Mixed example: @Name = "A%" and @SupplierTypeID = 2 give " WHERE [Name] LIKE @Name
            ' AND [SupplierTypeID] = @SupplierTypeID".
            If lWhere.Count > 0 Then strSQL += " WHERE " & Join(lWhere.ToArray(), " AND ")

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                ' Because LIKE values are bound as parameters, % and _ inside them act as
                ' wildcards. To match them literally the caller must escape them in the value, for
                ' example "[%]".
                oCommand.Parameters.AddRange(aspParams)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Combines FillLike's per-value choice between LIKE and equality with a trailing ORDER BY.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        Try
            Dim strSQL As String

            Dim lWhere As New List(Of String)
            Dim parm As SqlParameter

            strSQL = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Setup WHERE clause
            For Each parm In aspParams
                If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + parm.ParameterName)

                ' Within one parameter the two branches differ only in the operator. The column
                ' name and placeholder are derived the same way in both.
                If TypeOf parm.Value Is String Then
                    lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & parm.ParameterName)
                Else
                    lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] = " & parm.ParameterName)
                End If
            Next

            If lWhere.Count > 0 Then strSQL += " WHERE " & Join(lWhere.ToArray(), " AND ")

            ' Added after the WHERE for the same reason as in FillSort, so the sort applies to the
            ' filtered rows.
            strSQL += " ORDER BY " & strOrderBy

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                oCommand.Parameters.AddRange(aspParams)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the rows whose SupplierID equals intSupplierID. The filter is fixed in the SQL text,
    ''' so none of the '@' naming rules of the ParamArray overloads apply. An id with no match adds
    ''' no rows but still leaves a "Supplier" table in the DataSet.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, intSupplierID As Int32)

        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier] WHERE [SupplierID] = @SupplierID"

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                ' AddWithValue infers the SQL type from the Int32 argument. The name must match
                ' the @SupplierID placeholder written into strSQL above.
                oCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Single-id load with a sort. The ORDER BY only changes the result if several rows share the
    ''' id, but strOrderBy is appended unconditionally, so it must still be valid sort text.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, intSupplierID As Int32)

        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier] WHERE [SupplierID] = @SupplierID ORDER BY " & strOrderBy

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                oCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Unfiltered load run inside stTransaction, which must belong to scConnection. When that
    ''' connection has a pending local transaction, SqlCommand refuses to execute unless the command
    ''' carries it.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)

        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Passing the transaction to the command lets this read see rows written earlier in
            ' the same transaction that are not yet committed.
            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Transaction-bound counterpart of the first FillSort, with the sort text appended directly
    ''' after FROM.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)

        Try
            Dim strSQL As String = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier] ORDER BY " & strOrderBy

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Transactional version of the parameter equality filter. The WHERE building below matches the
    ''' non-transactional overload, so a change to the rule belongs in both.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        Try
            Dim strSQL As String

            Dim lWhere As New List(Of String)
            Dim parm As SqlParameter

            strSQL = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Setup WHERE clause
            For Each parm In aspParams
                ' Checked before any SQL is built, so one badly named parameter stops the whole
                ' query even if the others are correct.
                If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + parm.ParameterName)

                lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] = " & parm.ParameterName)
            Next

            If lWhere.Count > 0 Then strSQL += " WHERE " & Join(lWhere.ToArray(), " AND ")

            ' The transaction is set on the command before the adapter is created, so the
            ' adapter's select runs inside it.
            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                oCommand.Parameters.AddRange(aspParams)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Transactional equality filter followed by a sort. The clauses are assembled in the order
    ''' SELECT, WHERE, ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        Try
            Dim strSQL As String

            Dim lWhere As New List(Of String)
            Dim parm As SqlParameter

            strSQL = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Setup WHERE clause
            For Each parm In aspParams
                If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + parm.ParameterName)

                lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] = " & parm.ParameterName)
            Next

            If lWhere.Count > 0 Then strSQL += " WHERE " & Join(lWhere.ToArray(), " AND ")

            ' Appended unconditionally, whether or not any WHERE conditions were produced.
            strSQL += " ORDER BY " & strOrderBy

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                oCommand.Parameters.AddRange(aspParams)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Transactional LIKE variant. String values become LIKE tests and all other values become
    ''' equality tests, with the command bound to stTransaction.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        Try
            Dim strSQL As String

            Dim lWhere As New List(Of String)
            Dim parm As SqlParameter

            strSQL = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Setup WHERE clause
            For Each parm In aspParams
                If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + parm.ParameterName)

                ' A String value, even an empty one, takes the LIKE branch. Only non-string
                ' values, including Nothing, fall through to equality.
                If TypeOf parm.Value Is String Then
                    lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & parm.ParameterName)
                Else
                    lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] = " & parm.ParameterName)
                End If
            Next

            If lWhere.Count > 0 Then strSQL += " WHERE " & Join(lWhere.ToArray(), " AND ")

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' Parameters are bound to the same transactional command, so the pattern values
                ' are evaluated inside the caller's transaction.
                oCommand.Parameters.AddRange(aspParams)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The most general overload: transaction, per-value LIKE or equality, and a trailing sort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        Try
            Dim strSQL As String

            Dim lWhere As New List(Of String)
            Dim parm As SqlParameter

            strSQL = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID]," & _
                        " [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version]," & _
                        " [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail]," & _
                        " [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface]," & _
                        " [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn]," & _
                        " [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Setup WHERE clause
            For Each parm In aspParams
                If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + parm.ParameterName)

                If TypeOf parm.Value Is String Then
                    lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & parm.ParameterName)
                Else
                    lWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"c}) & "] = " & parm.ParameterName)
                End If
            Next

            ' With no parameters the query becomes a plain sorted read of the whole table within
            ' the transaction.
            If lWhere.Count > 0 Then strSQL += " WHERE " & Join(lWhere.ToArray(), " AND ")

            ' Must come after the WHERE so the sort applies to the filtered rows. strOrderBy is
            ' inserted verbatim, like in the other sort overloads.
            strSQL += " ORDER BY " & strOrderBy

            Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                oCommand.Parameters.AddRange(aspParams)

                Using oDataAdapter As SqlDataAdapter = New SqlDataAdapter(oCommand)
                    ' As in the other overloads, rows go into the DataSet's "Supplier" table and
                    ' are added to whatever it already holds.
                    oDataAdapter.Fill(dsDataSet, "Supplier")
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' Any failure during SQL building, parameter binding or the fill ends here and is
            ' wrapped with the original exception attached.
            Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)
        End Try

    End Sub


End Class
