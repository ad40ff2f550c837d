' Reads rows of the Customer table with one fixed 17-column SELECT, either into a new
' clsDsSMCustomer returned to the caller (the GetDataSet and GetRecord functions, which run on the
' caller's connection and transaction) or into the Customer table of a DataSet the caller passes
' in (the Fill subs, most of which open their own connection). Filtering is either by a single
' CustomerID or by a set of SqlParameters whose names, minus the leading @, name the columns.
' These conditions are joined with AND, and the Like variants compare string values with LIKE
' instead of =. The Sort variants append an ORDER BY only after CheckCustomerOrderBy has accepted
' the text. Each public method turns any failure other than a thread abort into an
' ApplicationException that keeps the original as its InnerException.
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Partial Friend NotInheritable Class clsDbSMCustomer
	
	#Region "Methods - Public - Get DataSet"
    ''' <summary>
    ''' Runs the parameter-filtered query on the caller's connection and inside the caller's
    ''' transaction, and returns a new clsDsSMCustomer. With no parameters, no WHERE clause is
    ''' written and every Customer row comes back. The connection must be in a state where a command
    ''' bound to stTransaction can run.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMCustomer
        Try
            'load SQL command
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'build ad-hoc WHERE clause
            Dim strWhere As New List(Of String)
            ' Each parameter becomes one condition on the column named by the parameter without
            ' its @. For example, @Name with value "Sm%" gives [Name] LIKE @Name, and
            ' @CustomerTypeID with value 3 gives [CustomerTypeID] = @CustomerTypeID.
            For Each spParam As SqlParameter In aspParams
                ' A name without the leading @ would not be a placeholder SQL Server can bind, so
                ' the call stops here and reports the offending name before any command exists.
                If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' Only values whose runtime type is String get LIKE, so % and _ inside them act as
                ' wildcards. Numbers, dates and DBNull are compared with = instead.
                If TypeOf spParam.Value Is String Then
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next

            'add WHERE clause
            If strWhere.Count > 0 Then
                ' The conditions are joined with AND, so a row must satisfy every parameter, e.g.
                ' WHERE [Name] LIKE @Name AND [CustomerTypeID] = @CustomerTypeID.
                strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
            End If

            'make command
            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The same SqlParameter objects supply the values for the placeholders written
                ' above. ADO.NET lets a parameter object sit in only one command's collection, so
                ' callers should pass fresh parameter objects on each call.
                cmCommand.Parameters.AddRange(aspParams)

                'fill the data set
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    ' Assigning to the function name sets the return value. A query that matches
                    ' nothing still returns this object, with no Customer rows in it.
                    GetDataSetLike = New clsDsSMCustomer
                    ' Rows land in the table named Customer, where users of the returned set look
                    ' for them. Because the command carries the caller's transaction, the read
                    ' sees that transaction's own uncommitted changes.
                    daAdapter.Fill(GetDataSetLike, "Customer")
                End Using
            End Using

        Catch ex As Threading.ThreadAbortException
            ' The thread abort is rethrown as it is, so it is not wrapped in an
            ' ApplicationException like the other failures below.
            Throw

        Catch ex As Exception
            ' Every other error, including a rejected parameter name, becomes one
            ' ApplicationException whose message adds the table name and the original text. The
            ' original exception is kept as InnerException.
            Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Works like GetDataSetLike but also sorts the result. strOrderBy must pass
    ''' CheckCustomerOrderBy, which rejects blank text, unknown columns and any direction other than
    ''' ASC or DESC. It is checked before the command is created, so a bad sort never reaches the
    ''' database and surfaces through the catch below as a wrapped ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy$, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMCustomer
        Try
            'load SQL command
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'build ad-hoc WHERE clause
            Dim strWhere As New list(Of String)
            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' The same LIKE-for-strings rule as GetDataSetLike applies, so the sort variant
                ' filters exactly as the unsorted one does.
                If TypeOf spParam.Value Is String Then
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next

            'add WHERE clause
            If strWhere.Count > 0 Then
                ' The WHERE clause must come before the ORDER BY appended next. With no
                ' parameters, the statement becomes SELECT ... FROM [Customer] ORDER BY followed
                ' by the checked sort text.
                strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
            End If

            'append order by
            strSQL &= " ORDER BY " & CheckCustomerOrderBy(strOrderBy)

            'make command
            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                cmCommand.Parameters.AddRange(aspParams)

                'fill the data set
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    ' The new set is returned even when no row matches; it then holds an empty
                    ' Customer table.
                    GetDataSetLikeSort = New clsDsSMCustomer
                    daAdapter.Fill(GetDataSetLikeSort, "Customer")
                End Using
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Fetches the rows whose CustomerID equals intCustomerID, within the caller's transaction,
    ''' into a new clsDsSMCustomer. An ID that matches nothing gives zero rows rather than an error.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCustomerID%) As clsDsSMCustomer
        Try
            'generate TSQL statement
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] WHERE [CustomerID] = @CustomerID"

            'establish command
            Using CustomerCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' AddWithValue infers the SQL type from the Integer argument, so @CustomerID is
                ' sent as an int and compared with = against the column.
                CustomerCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                'retrieve the record
                Using daAdapter As New SqlDataAdapter(CustomerCommand)
                    GetDataSet = New clsDsSMCustomer
                    daAdapter.Fill(GetDataSet, "Customer")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Function

	#End Region
	#Region "Methods - Public - Get Record"

	''' <summary>
	''' Runs the same CustomerID query as GetDataSet on the caller's connection and transaction, and
	''' returns the same kind of set. Only the prefix of its error message differs.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCustomerID As Integer) As clsDsSMCustomer

        Try
            'generate TSQL statement
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] WHERE [CustomerID] = @CustomerID"

            'establish command
            Using CustomerCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                CustomerCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                'retrieve the record
                Using daAdapter As New SqlDataAdapter(CustomerCommand)
                    GetRecord = New clsDsSMCustomer
                    daAdapter.Fill(GetRecord, "Customer")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.GetRecord: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Function

	''' <summary>
	''' This is the exact-match counterpart of GetRecordLike. Every parameter is compared with =,
	''' string values included, so "Sm%" matches only that literal text. An empty parameter list
	''' returns every Customer row.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMCustomer
        Try
            'load SQL command
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'build ad-hoc WHERE clause
            Dim strWhere As New list(Of String)
            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' Example: parameters @Name and @System give WHERE [Name] = @Name AND [System] =
                ' @System once the conditions are joined below.
                strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            'add WHERE clause
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
            End If

            'make command
            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The parameter objects now belong to this command's collection, so the values
                ' bound are exactly those the caller set on them.
                cmCommand.Parameters.AddRange(aspParams)

                'fill the data set
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    GetRecord = New clsDsSMCustomer
                    daAdapter.Fill(GetRecord, "Customer")
                End Using
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.GetRecord: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Function

	''' <summary>
	''' Performs the same filtered read as GetDataSetLike, inside the caller's transaction. String
	''' values match with LIKE and all other values with =. The result is a new clsDsSMCustomer,
	''' empty when nothing matches.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMCustomer
        Try
            'load SQL command
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'build ad-hoc WHERE clause
            Dim strWhere As New list(Of String)
            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                If TypeOf spParam.Value Is String Then
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next

            'add WHERE clause
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
            End If

            'make command
            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                cmCommand.Parameters.AddRange(aspParams)

                'fill the data set
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    GetRecordLike = New clsDsSMCustomer
                    daAdapter.Fill(GetRecordLike, "Customer")
                End Using
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.GetRecord: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Function

	#End Region
	#Region "Methods - Public - Fill Dataset"

	''' <summary>
	''' opens its own connection from g_strConnectionStringBrivoRix, so it never runs inside a
	''' caller's transaction.
	''' </summary>
	Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Reads the whole Customer table, unfiltered and in no guaranteed order, into the caller's
        ' DataSet. Rows are added to whatever the Customer table already holds. Where that table
        ' has a primary key, a fetched row with an existing key refreshes that row instead of
        ' adding a duplicate.
        Try
            'generate TSQL statement
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'establish connection and command
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                ' The connection opened here lives only for this call. If Fill throws, the Using
                ' block still disposes it, so no connection is left open.
                scConnection.Open()
                Using cmCommand As New SqlCommand(strSQL, scConnection)

                    'fill the data set
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        daAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using
                ' Closing straight after the read returns the connection to the pool before the
                ' Using block disposes it.
                scConnection.Close()
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads every Customer row into the caller's DataSet in the order given by strOrderBy. The
    ''' sort text is checked when strSQL is built, which happens before a connection is opened, so a
    ''' rejected sort costs no round trip.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Try
            'generate TSQL statement
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] ORDER BY " & CheckCustomerOrderBy(strOrderBy)

            'establish connection and command
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using cmCommand As New SqlCommand(strSQL, scConnection)

                    'fill the data set
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        ' The ORDER BY sets the order in which rows are added to the Customer
                        ' table. Rows already in that table keep their positions.
                        daAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub


	Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Try
            'load SQL command
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'build ad-hoc WHERE clause
            Dim strWhere As New list(Of String)
            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' String values are compared with = here too, so wildcard characters in them are
                ' matched literally.
                strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            'add WHERE clause
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
            End If

            'establish connection and command
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    ' The caller's parameter objects are bound to this command and supply the
                    ' placeholder values written into strWhere.
                    cmCommand.Parameters.AddRange(aspParams)

                    'fill the data set
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        daAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub


	''' <summary>
	''' Combines the exact-match filter above with a checked ORDER BY, on its own connection. The
	''' sort text is validated after the WHERE clause is built but still before the connection
	''' opens.
	''' </summary>
	Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Try
            'load SQL command
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'build ad-hoc WHERE clause
            Dim strWhere As New list(Of String)
            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' Example: @CurrencyID and @TaxCodeID with order "Name DESC" give ... WHERE
                ' [CurrencyID] = @CurrencyID AND [TaxCodeID] = @TaxCodeID ORDER BY Name DESC.
                strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            'add WHERE clause
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
            End If

            'append order by
            strSQL &= " ORDER BY " & CheckCustomerOrderBy(strOrderBy)

            'establish connection and command
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.Parameters.AddRange(aspParams)

                    'fill the data set
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        daAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub

	''' <summary>
	''' Pattern-matching filter that uses its own connection and fills the caller's DataSet. It
	''' follows the same rules as GetRecordLike, but the rows go into the caller's set instead of a
	''' new one.
	''' </summary>
	Friend Overloads Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Try
            'load SQL command
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'build ad-hoc WHERE clause
            Dim strWhere As New list(Of String)
            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' A value such as "%Ltd" matches any Name ending in Ltd, while an Integer value
                ' for CustomerTypeID still needs an exact match.
                If TypeOf spParam.Value Is String Then
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next

            'add WHERE clause
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
            End If

            'establish connection and command
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    ' The parameters carry both the LIKE patterns and the exact values, bound by
                    ' the same names used in the WHERE text.
                    cmCommand.Parameters.AddRange(aspParams)

                    'fill the data set
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        daAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub

	''' <summary>
	''' Pattern-matching filter with a checked ORDER BY, using its own connection. Rows are added to
	''' the caller's Customer table in the requested order.
	''' </summary>
	Friend Overloads Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Try
            'load SQL command
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'build ad-hoc WHERE clause
            Dim strWhere As New list(Of String)
            For Each spParam As SqlParameter In aspParams
                If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' Example: @Name "A%" with order "CreatedOn DESC" gives WHERE [Name] LIKE @Name
                ' ORDER BY CreatedOn DESC.
                If TypeOf spParam.Value Is String Then
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next

            'add WHERE clause
            If strWhere.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
            End If

            'append order by
            strSQL &= " ORDER BY " & CheckCustomerOrderBy(strOrderBy)

            'establish connection and command
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    ' The parameters are bound only after the full statement, ORDER BY included,
                    ' has been built and checked.
                    cmCommand.Parameters.AddRange(aspParams)

                    'fill the data set
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        daAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub

	''' <summary>
	''' Adds the rows whose CustomerID equals intCustomerID to the caller's DataSet, using its own
	''' connection. Zero matches leave the DataSet's existing rows as they were.
	''' </summary>
	Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intCustomerID As Integer)

        Try
            'generate TSQL statement
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] WHERE [CustomerID] = @CustomerID"

            'establish connection and command
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    ' The single int parameter is the only input placed in the statement, and it
                    ' travels as a value, not as SQL text.
                    cmCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)
                    'fill the data set
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        daAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same CustomerID read as the Fill overload above, with a checked ORDER BY. The sort only
    ''' orders the rows sharing that one CustomerID.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intCustomerID As Integer)

        Try
            'generate TSQL statement
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer] WHERE [CustomerID] = @CustomerID ORDER BY " & CheckCustomerOrderBy(strOrderBy)

            'establish connection and command
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)
                    'fill the data set
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        ' Matching rows are merged into the Customer table exactly as in the
                        ' unsorted overload.
                        daAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole Customer table through a connection the caller supplies, with no transaction
    ''' attached to the command. SqlDataAdapter.Fill opens a closed connection and closes it again
    ''' afterwards, but leaves an already open connection open.
    ''' </summary>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

        Try
            'generate TSQL statement
            Dim strSQL$ = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

            'establish command
            Using cmCommand As New SqlCommand(strSQL, scConnection)

                'fill the data set
                Using daAdapter As New SqlDataAdapter(cmCommand)
                    ' The caller owns the connection, so nothing here closes or disposes it.
                    daAdapter.Fill(dsDataSet, "Customer")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbSMCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
        End Try
    End Sub


	#End Region
	#Region "Methods - Private - Order By"

    'accepts only Customer columns, each optionally followed by ASC or DESC
    Private Shared Function CheckCustomerOrderBy(ByVal strOrderBy As String) As String
        ' The accepted names are the same 17 columns the SELECT statements list, so a sort can
        ' only name a column the queries return.
        Dim astrColumns() As String = {"CustomerID", "Name", "CustomerTypeID", "UpdatedOn", "UpdatedBy", "CreatedOn", "CreatedBy", "Version", "System", "ExternalReference", "CurrencyID", "TaxCodeID", "PaymentTermsID", "EDIFileFormat", "EDIReference", "EDIEMail", "EDISubjectHeaderSuffix"}

        ' Null, empty or whitespace-only text is rejected, so the callers never end a statement
        ' with a bare ORDER BY.
        If String.IsNullOrWhiteSpace(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

        ' Each comma-separated part is checked on its own. For example, "Name DESC, CustomerID"
        ' gives two parts, and both must pass.
        For Each strPart As String In strOrderBy.Split(","c)
            ' Splitting on spaces and tabs with empty entries removed turns "  Name   DESC " into
            ' exactly Name and DESC. A line break inside a part is not a separator, so "Name" and
            ' "DESC" joined by one form a single word that fails the column lookup.
            Dim astrWords() As String = strPart.Trim.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' A trailing comma as in "Name," leaves an empty part with zero words, and "Name DESC
            ' NULLS" has three words. Both are rejected.
            If astrWords.Length = 0 OrElse astrWords.Length > 2 Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

            Dim strColumn$ = astrWords(0)
            ' Brackets are stripped only for the lookup, so "[Name]" is checked as Name but
            ' returned with its brackets. The length test keeps "[]" from being reduced to an
            ' empty name.
            If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then strColumn = strColumn.Substring(1, strColumn.Length - 2)
            ' The lookup ignores case, so "name" or "CUSTOMERID" pass. The text is still sent to
            ' the server exactly as the caller wrote it.
            If Not Array.Exists(astrColumns, Function(strName) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase)) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

            ' An optional second word must be ASC or DESC, in any case. Any other word, such as
            ' COLLATE, makes the whole clause invalid.
            If astrWords.Length = 2 AndAlso Not (String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        Next

        ' The caller's own string is returned unchanged rather than rebuilt, so its spacing,
        ' brackets and casing reach the SQL once every part has passed.
        Return strOrderBy
    End Function

	#End Region
End Class
