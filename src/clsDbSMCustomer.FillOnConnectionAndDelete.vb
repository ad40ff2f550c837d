' Reads rows of the [Customer] table into a DataSet and deletes rows from it, through shared
' methods that each build one SQL statement and run it through ADO.NET. Every read selects the
' same seventeen columns and fills a DataSet table named "Customer". The read overloads differ in
' three ways: whether they add a WHERE clause from caller-supplied SqlParameters or a single
' CustomerID, whether they append caller-supplied ORDER BY text, and whether the command is
' enlisted in a SqlTransaction. Parameter-driven filters turn each parameter name, minus its '@',
' into a column name and join the conditions with AND. Every method rethrows ThreadAbortException
' unchanged and wraps any other error in an ApplicationException that keeps the original as its
' inner exception.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMCustomer

#Region "FillSort"

    ''' <summary>
    ''' Loads every Customer row sorted by strOrderBy, which is appended verbatim after ORDER BY, so
    ''' it must be a complete sort list such as "[Name] DESC, [CustomerID]". An empty string leaves
    ''' a bare ORDER BY, which the server rejects, and the caller gets the wrapped
    ''' ApplicationException. A call with only these three arguments binds here rather than to the
    ''' ParamArray FillSort.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Try
            Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] ORDER BY " & strOrderBy
            Using scmCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    ' SqlDataAdapter.Fill opens scConnection if it is closed and closes it again
                    ' afterwards, but leaves an already open connection open. Rows go into an
                    ' existing "Customer" table if the DataSet has one, otherwise the table is
                    ' created from the result's columns. Where that table has a primary key, rows
                    ' with matching keys are updated rather than added again.
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            ' Rethrown as is so that a thread abort is not turned into an ApplicationException by
            ' the general handler below.
            Throw
        Catch excError As Exception
            ' The original exception, for example a SqlException carrying the server's error
            ' details, is kept as InnerException, and its message is appended to the prefix.
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            For Each pParam As SqlParameter In aspParams
                ' The name check runs before any SQL reaches the server. Its ApplicationException
                ' is caught by the general handler below, so the caller receives it as the inner
                ' exception of the retrieval error.
                If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                ' Trim strips '@' from both ends of the name, so "@Name" yields the column [Name],
                ' while the placeholder keeps the full "@Name" that ties this condition to the
                ' parameter attached below.
                lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
            Next
            ' Skipping the clause when the list is empty avoids a dangling WHERE that the server
            ' would reject.
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using scmCommand As New SqlCommand(strSQL, scConnection)
                ' The same SqlParameter objects whose names built the conditions are attached
                ' here, so each placeholder in the WHERE text has a value. A SqlParameter still
                ' held by another command's collection makes AddRange throw.
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Filters exactly as the ParamArray Fill does, then sorts. The ORDER BY text is appended after
    ''' the optional WHERE so that the clauses stay in the order SQL requires.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            For Each pParam As SqlParameter In aspParams
                If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If
            strSQL &= " ORDER BY " & strOrderBy

            Using scmCommand As New SqlCommand(strSQL, scConnection)
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    Friend Overloads Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            For Each pParam As SqlParameter In aspParams
                If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                ' The branch depends on the runtime type of Value: Nothing or DBNull is not a
                ' String and takes the = branch. Under default ANSI null handling, such a
                ' condition matches no rows.
                If TypeOf pParam.Value Is String Then
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] LIKE " & pParam.ParameterName)
                Else
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using scmCommand As New SqlCommand(strSQL, scConnection)
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Combines FillLike's LIKE-or-equals filtering with a trailing ORDER BY built from the
    ''' caller's sort text.
    ''' </summary>
    Friend Overloads Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            For Each pParam As SqlParameter In aspParams
                If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                If TypeOf pParam.Value Is String Then
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] LIKE " & pParam.ParameterName)
                Else
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If
            strSQL &= " ORDER BY " & strOrderBy

            Using scmCommand As New SqlCommand(strSQL, scConnection)
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the rows whose CustomerID equals intCustomerID. If none match, no rows are added. An
    ''' Integer third argument, as in Fill(ds, conn, 42), selects this overload over the ParamArray
    ''' one.
    ''' </summary>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intCustomerID As Integer)
        Try
            Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] WHERE [CustomerID] = @CustomerID"
            Using scmCommand As New SqlCommand(strSQL, scConnection)
                ' AddWithValue infers the SQL type from the Integer argument, so the value is sent
                ' as an int parameter.
                scmCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Restricts the result to one CustomerID and then applies the caller's ORDER BY text, which is
    ''' appended verbatim.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intCustomerID As Integer)
        Try
            Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] WHERE [CustomerID] = @CustomerID ORDER BY " & strOrderBy
            Using scmCommand As New SqlCommand(strSQL, scConnection)
                scmCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Loads every Customer row through a command enlisted in stTransaction, which must belong to
    ''' scConnection. This lets the read run on a connection with a pending local transaction, where
    ''' SqlClient rejects commands whose Transaction is not set.
    ''' </summary>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Try
            Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            ' The three-argument constructor sets the command's Transaction. The connection is
            ' already open because it carries the transaction, so Fill leaves it open afterwards.
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Same unfiltered, sorted read as the first FillSort, but enlisted in stTransaction so it sees
    ''' that transaction's uncommitted changes.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Try
            Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] ORDER BY " & strOrderBy
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Transaction-enlisted form of the ParamArray Fill, with the same name-to-column mapping and
    ''' AND joining. With no parameters, every row is read within the transaction.
    ''' </summary>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            For Each pParam As SqlParameter In aspParams
                If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' Passing stTransaction here is what lets the filtered read run while the caller's
            ' transaction is pending.
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Transaction-enlisted filter plus sort. The optional WHERE is built first and the ORDER BY
    ''' text is appended after it.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            For Each pParam As SqlParameter In aspParams
                If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If
            strSQL &= " ORDER BY " & strOrderBy

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Transaction-enlisted form of FillLike: String values are matched with LIKE, so wildcards in
    ''' the value apply, and all other values with =.
    ''' </summary>
    Friend Overloads Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            For Each pParam As SqlParameter In aspParams
                If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                If TypeOf pParam.Value Is String Then
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] LIKE " & pParam.ParameterName)
                Else
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Transaction-enlisted form of FillLikeSort: LIKE-or-equals conditions joined with AND,
    ''' followed by the caller's ORDER BY text.
    ''' </summary>
    Friend Overloads Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            For Each pParam As SqlParameter In aspParams
                If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                If TypeOf pParam.Value Is String Then
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] LIKE " & pParam.ParameterName)
                Else
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If
            strSQL &= " ORDER BY " & strOrderBy

            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the rows whose CustomerID equals intCustomerID inside stTransaction, so a row inserted
    ''' or changed earlier in the same transaction is visible before commit.
    ''' </summary>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCustomerID As Integer)
        Try
            Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] WHERE [CustomerID] = @CustomerID"
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scmCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)
                Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    sdaAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

#End Region

#Region "Delete"
    ''' <summary>
    ''' Removes the rows whose CustomerID equals intCustomerID. No error is raised when nothing
    ''' matches, because the affected-row count from ExecuteNonQuery is not checked.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal intCustomerID As Integer)
        Try
            Dim strSQL As String = "DELETE FROM [Customer] WHERE [CustomerID] = @CustomerID"
            ' This overload opens its own connection from g_strConnectionStringBrivoRix, so the
            ' delete is never part of a caller's transaction and commits on its own.
            Using scnConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                ' ExecuteNonQuery, unlike SqlDataAdapter.Fill, does not open the connection
                ' itself, so it is opened explicitly first.
                scnConnection.Open()
                Using scmCommand As New SqlCommand(strSQL, scnConnection)
                    scmCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)
                    scmCommand.ExecuteNonQuery()
                End Using
                ' This close is reached only on success. If the command throws, leaving the Using
                ' block disposes the connection, which also closes it.
                scnConnection.Close()
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' Any failure, including connection or constraint errors from the server, reaches the
            ' caller wrapped with the original as InnerException.
            Throw New ApplicationException("clsDbSMCustomer.Delete: Error deleting data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    Friend Overloads Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Try
            Dim strSQL As String
            Dim lstWhere As New List(Of String)

            strSQL = "DELETE FROM [Customer]"

            Using scnConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                ' The connection is opened before the parameter names are checked, so a name
                ' without '@' throws while the connection is open. The Using block still disposes
                ' it on the way out.
                scnConnection.Open()
                For Each pParam As SqlParameter In aspParams
                    If Not (pParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    lstWhere.Add("[" & pParam.ParameterName.Trim(CChar("@")) & "] = " & pParam.ParameterName)
                Next
                ' When the list is empty, the statement stays an unconditional DELETE FROM
                ' [Customer].
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                Using scmCommand As New SqlCommand(strSQL, scnConnection)
                    ' The placeholders in the WHERE text are supplied by these same parameter
                    ' objects.
                    scmCommand.Parameters.AddRange(aspParams)
                    scmCommand.ExecuteNonQuery()
                End Using
                scnConnection.Close()
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' A failed name check lands here too, so the caller sees the deletion error message
            ' with the name-check exception inside it.
            Throw New ApplicationException("clsDbSMCustomer.Delete: Error deleting data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by CustomerID on the caller's connection, which must already be open because
    ''' ExecuteNonQuery does not open it. The command has no Transaction set, so SqlClient throws on
    ''' a connection with a pending local transaction instead of running the delete.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intCustomerID As Integer)
        Try
            Dim strSQL As String = "DELETE FROM [Customer] WHERE [CustomerID] = @CustomerID"
            Using scmCommand As New SqlCommand(strSQL, scConnection)
                scmCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)
                ' The connection is neither opened nor closed here, so it is left in whatever
                ' state the caller passed it.
                scmCommand.ExecuteNonQuery()
            End Using
        Catch excThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbSMCustomer.Delete: Error deleting data from table ""Customer"": " & excError.Message, excError)
        End Try
    End Sub

#End Region

End Class
