Imports System.Threading
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Friend NotInheritable Class clsDbSMCustomer
#Region "Summary of SELECT methods"
		''' <summary>
		''' SELECT method summary: Selects data from the "Customer" table.
		''' </summary>
		''' <remarks>
		''' Table description: <br/>
		''' <br/>
		''' <b>Customer</b> <br/>
		''' <br/>
		''' Columns: <br/>
		''' [CustomerID] <br/>
		''' [Name] <br/>
		''' [CustomerTypeID] <br/>
		''' [UpdatedOn] <br/>
		''' [UpdatedBy] <br/>
		''' [CreatedOn] <br/>
		''' [CreatedBy] <br/>
		''' [Version] <br/>
		''' [System] <br/>
		''' [ExternalReference] <br/>
		''' [CurrencyID] <br/>
		''' [TaxCodeID] <br/>
		''' [PaymentTermsID] <br/>
		''' [EDIFileFormat] <br/>
		''' [EDIReference] <br/>
		''' [EDIEMail] <br/>
		''' [EDISubjectHeaderSuffix] <br/>
		''' </remarks>
#End Region

		' Checks that a sort clause only names columns, each with an optional direction.
		Private Shared Function IsValidOrderBy(ByVal strOrderBy As String) As Boolean
			' A null sort order fails here, so every sorting overload raises its "Invalid sort
			' order" error instead of building SQL around it.
			If strOrderBy Is Nothing Then Return False
			' A name is either a bracketed identifier with no brackets or semicolons inside, or a
			' plain identifier starting with a letter or underscore. One optional dot allows a
			' two-part name such as "Customer.[Name]". A three-part name fails.
			Dim strName As String = "(\[[^\[\];]+\]|[A-Za-z_][A-Za-z0-9_]*)(\.(\[[^\[\];]+\]|[A-Za-z_][A-Za-z0-9_]*))?"
			Dim strItem As String = "\s*" + strName + "(\s+(ASC|DESC))?\s*"
			' \z requires the match to end at the true end of the string, where $ would also
			' accept a trailing newline. IgnoreCase lets "asc" or "Desc" pass. For example,
			' "[Name] DESC, CustomerID" passes, but "", "Name;x" and "Name DESC DESC" fail,
			' because each comma-separated item needs exactly one name and takes at most one
			' direction.
			Return Regex.IsMatch(strOrderBy, "^" + strItem + "(," + strItem + ")*\z", RegexOptions.IgnoreCase)
		End Function
		
#Region "Summary of GetDataTableSort function (Sorted datatable with no parameters)"
		''' <summary>
		''' GetDataTable method summary: This function retrieves a typed datatable forced to the 
		''' following sort order: "strOrderBy".  Function throws an exception on error.
		''' </summary>
		''' <param name="strOrderBy"></param>
		''' <returns>
		''' clsDtSMCustomer datatable if any records are found, 
		''' else returns typed datatable with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		''' <summary>
		''' A call with only a sort string binds to this overload rather than the ParamArray one.
		''' The sort is checked before a connection is opened.
		''' </summary>
		Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtSMCustomer

			' Every failure inside this Try, including the sort check's own ApplicationException,
			' reaches the caller wrapped in a new ApplicationException with the original as
			' InnerException. Only a thread abort passes through unchanged.
			Try

				' Check the sort order.
				If Not IsValidOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " + strOrderBy)

				' Get SQL command.
				Dim strSQLCommand As String = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]" + " ORDER BY " + strOrderBy

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed datatable, then fill.
							GetDataTableSort = New clsDtSMCustomer()
							' The rows fill the function's own return variable, so an empty result
							' still returns an empty typed table, never Nothing. If Fill throws,
							' the catch rethrows and nothing is returned.
							objSqlDataAdapter.Fill(GetDataTableSort)
						End Using

					End Using

					' Close runs only on success. The Using block disposes the connection on every
					' exit, including when Fill throws.
					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				' A thread abort is rethrown as is, so the general catch below does not turn it
				' into an ApplicationException.
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataTable function (Unsorted datatable with optional parameters)"
		''' <summary>
		''' GetDataTable method summary: This function retrieves a typed datatable filtered by 
		''' the parameters passed into this method.  If no parameters are passed, then this method
		''' returns all records. Function throws an exception on error.
		''' </summary>
		''' <param name="aspParams">Optional parameter(s) used to filter select statement.</param>
		''' <returns>
		''' clsDtSMCustomer datatable if any records are found, 
		''' else returns typed datatable with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		''' <summary>
		''' A single Integer argument binds to the key overload below. A call with no arguments
		''' binds here with an empty array and returns every row.
		''' </summary>
		Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtSMCustomer

			' Every failure here, including a missing '@' on a parameter name, reaches the caller
			' wrapped in an ApplicationException with the original as InnerException.
			Try

				Dim strSQLCommand, strFieldName As String
				Dim objSqlParameter As SqlParameter
				Dim aList As List(Of String) = New List(Of String)()

				' Get SQL command.
				strSQLCommand = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

				' Collect optional parameters.
				For Each objSqlParameter In aspParams
					' Check for invalid parameters.
					If objSqlParameter.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + objSqlParameter.ParameterName)

					' Add to list.
					strFieldName = objSqlParameter.ParameterName.Trim("@")
					' The column comes from the parameter name: "@Name" yields "[Name] = @Name".
					' Trim strips '@' from both ends, so the name after '@' must match a Customer
					' column. Otherwise SQL Server rejects the query, and the error reaches the
					' caller wrapped in an ApplicationException.
					aList.Add("[" + strFieldName + "] = " + objSqlParameter.ParameterName)
				Next
				' Conditions are joined with AND, so a row must match every parameter. With no
				' arguments the ParamArray is an empty array, no WHERE is added and every row is
				' returned. A DBNull value still produces "= @Name", which matches no row under
				' SQL Server's default ANSI_NULLS setting.
				If aList.Count() > 0 Then strSQLCommand = strSQLCommand + " WHERE " + Join(aList.ToArray(), " AND ")


				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					' The caller's SqlParameter objects are added to this command unchanged.
					' ADO.NET lets a parameter belong to only one parameter collection at a time,
					' so each call needs its own parameter objects.
					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' Add parameters to the command.
						objSqlCommand.Parameters.AddRange(aspParams)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed datatable, then fill.
							GetDataTable = New clsDtSMCustomer()
							objSqlDataAdapter.Fill(GetDataTable)
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataTableSort function (Sorted datatable with optional parameters)"
		''' <summary>
		''' GetDataTable method summary: This function retrieves a typed datatable filtered by 
		''' the parameters passed into this method and forced to the following sort order: 
		''' "strOrderBy". If no parameters are passed, then this method returns all records in the
		''' specified sort order. Function throws an exception on error.
		''' </summary>
		''' <param name="strOrderBy"></param>
		''' <param name="aspParams"></param>
		''' <returns>
		''' clsDtSMCustomer datatable if any records are found, 
		''' else returns typed datatable with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		''' <summary>
		''' SqlParameter arguments after the sort string select this overload. An Integer selects
		''' the key lookup instead.
		''' </summary>
		Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtSMCustomer

			Try

				Dim strSQLCommand, strFieldName As String
				Dim objSqlParameter As SqlParameter
				Dim aList As List(Of String) = New List(Of String)()

				' Get SQL command.
				strSQLCommand = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

				' Collect optional parameters.
				For Each objSqlParameter In aspParams
					' Check for invalid parameters.
					If objSqlParameter.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + objSqlParameter.ParameterName)

					' Add to list.
					strFieldName = objSqlParameter.ParameterName.Trim("@")
					' The parameter name minus its '@' becomes the bracketed column name, so it
					' must match a Customer column.
					aList.Add("[" + strFieldName + "] = " + objSqlParameter.ParameterName)
				Next
				' Conditions are joined with AND. With no parameters, no WHERE is added and the
				' ORDER BY follows the FROM clause directly.
				If aList.Count() > 0 Then strSQLCommand = strSQLCommand + " WHERE " + Join(aList.ToArray(), " AND ")

                ' Assign sort.
                If Not IsValidOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " + strOrderBy)
                ' The sort text is joined into the SQL rather than passed as a parameter, because
                ' SQL Server treats a parameter's value as a constant, not as a column name. The
                ' check just above is what limits the text to names and directions. That check
                ' runs after the parameter loop, so a parameter name missing its '@' is reported
                ' before a bad sort.
                strSQLCommand = strSQLCommand + " ORDER BY " + strOrderBy

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					' The caller's parameter objects are attached to this command, so they cannot
					' be passed again to another call.
					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' Add parameters to the command.
						objSqlCommand.Parameters.AddRange(aspParams)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed datatable, then fill.
							GetDataTableSort = New clsDtSMCustomer()
							objSqlDataAdapter.Fill(GetDataTableSort)
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataTableLike function (Unsorted datatable with optional parameters)"
		''' <summary>
		''' GetDataTable method summary: This function retrieves a typed datatable filtered by 
		''' the parameters passed into this method. String type parameters are compared with
		''' LIKE, other parameters by exact match. If no parameters are passed, then this method
		''' returns all records. Function throws an exception on error.
		''' </summary>
		''' <param name="aspParams"></param>
		''' <returns>
		''' clsDtSMCustomer datatable if any records are found, 
		''' else returns typed datatable with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtSMCustomer

			Try

				Dim strSQLCommand, strFieldName As String
				Dim objSqlParameter As SqlParameter
				Dim aList As List(Of String) = New List(Of String)()

				' Get SQL command.
				strSQLCommand = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

				' Collect optional parameters.
				For Each objSqlParameter In aspParams
					' Check for invalid parameters.
					If objSqlParameter.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + objSqlParameter.ParameterName)

					' Add to list.
					strFieldName = objSqlParameter.ParameterName.Trim("@")
					' Check for string based parameters.
					If TypeOf objSqlParameter.Value Is String Then
						' Test for a match.
						aList.Add("[" + strFieldName + "] LIKE " + objSqlParameter.ParameterName)
					Else
						' Test for an exact match.
						aList.Add("[" + strFieldName + "] = " + objSqlParameter.ParameterName)
					End If
				Next
				' A String value is compared with LIKE, so %, _ and [ ] inside it act as
				' wildcards: "Ab%" on @Name matches every name starting with "Ab". The choice
				' follows the .NET type of Value, not SqlDbType, so an Integer value stays "="
				' even on a text column. Conditions are joined with AND.
				If aList.Count() > 0 Then strSQLCommand = strSQLCommand + " WHERE " + Join(aList.ToArray(), " AND ")


				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					' The caller's parameter objects are attached to this command, so each call
					' needs new ones.
					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' Add parameters to the command.
						objSqlCommand.Parameters.AddRange(aspParams)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed datatable, then fill.
							GetDataTableLike = New clsDtSMCustomer()
							objSqlDataAdapter.Fill(GetDataTableLike)
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataTableLikeSort function (Sorted datatable with optional parameters)"
		''' <summary>
		''' GetDataTable method summary: This function retrieves a typed datatable filtered by 
		''' the parameters passed into this method and forced to the following sort order:
		''' "strOrderBy". String type parameters are compared with LIKE, other parameters by
		''' exact match. If no parameters are passed, then this method returns all records in the
		''' specified sort order. Function throws an exception on error.
		''' </summary>
		''' <param name="strOrderBy"></param>
		''' <param name="aspParams"></param>
		''' <returns>
		''' clsDtSMCustomer datatable if any records are found, 
		''' else returns typed datatable with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		''' <summary>
		''' The sort check comes after the LIKE conditions are built, so a parameter error is
		''' reported before a sort error.
		''' </summary>
		Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtSMCustomer

			Try

				Dim strSQLCommand, strFieldName As String
				Dim objSqlParameter As SqlParameter
				Dim aList As List(Of String) = New List(Of String)()

				' Get SQL command.
				strSQLCommand = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

				' Collect optional parameters.
				For Each objSqlParameter In aspParams
					' Check for invalid parameters.
					If objSqlParameter.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + objSqlParameter.ParameterName)

					' Add to list.
					strFieldName = objSqlParameter.ParameterName.Trim("@")
					' Check for string based parameters.
					If TypeOf objSqlParameter.Value Is String Then
						' Test for a match.
						aList.Add("[" + strFieldName + "] LIKE " + objSqlParameter.ParameterName)
					Else
						' Test for an exact match.
						aList.Add("[" + strFieldName + "] = " + objSqlParameter.ParameterName)
					End If
				Next
				' String values use LIKE, so %, _ and [ ] act as wildcards. Every other value type
				' uses "=". The choice depends on the .NET type of Value, not on SqlDbType.
				If aList.Count() > 0 Then strSQLCommand = strSQLCommand + " WHERE " + Join(aList.ToArray(), " AND ")

                ' Assign sort.
                If Not IsValidOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " + strOrderBy)
                ' The sort text goes into the SQL as is, so it is only appended after the check
                ' above passes. That check runs after the parameter loop, so a missing '@' is
                ' reported first.
                strSQLCommand = strSQLCommand + " ORDER BY " + strOrderBy

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' Add parameters to the command.
						objSqlCommand.Parameters.AddRange(aspParams)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed datatable, then fill.
							GetDataTableLikeSort = New clsDtSMCustomer()
							objSqlDataAdapter.Fill(GetDataTableLikeSort)
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataTable function"
		''' <summary>
		''' Unsorted Datatable  method summary: This function retrieves a typed datatable filtered
		''' by the passed in primary key(s).  Function throws an exception on error.
		''' </summary>
		''' <param name="intCustomerID"></param>
		''' <returns>
		''' clsDtSMCustomer datatable if a record is found,
		''' else returns typed datatable with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		Friend Shared Function GetDataTable(ByVal intCustomerID As Integer) As clsDtSMCustomer

			Try

				' Filter on the primary key(s).

				' Get SQL command.
				Dim strSQLCommand As String = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]" + _
					" WHERE [CustomerID] = @CustomerID"

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()
 
					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' AddWithValue infers SqlDbType.Int from the Integer argument. A key with
						' no matching row yields an empty table.
						objSqlCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed datatable, then fill.
							GetDataTable = New clsDtSMCustomer()
							objSqlDataAdapter.Fill(GetDataTable)
						End Using

					End Using
					 
					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataTableSort function"
		''' <summary>
		''' Sorted Datatable method summary: This function retrieves a typed datatable filtered
		''' by the passed in primary key(s) and forced to the following sort order: "strOrderBy".
		''' Function throws an exception on error.
		''' </summary>
		''' <param name="strOrderBy"></param>
		''' <param name="intCustomerID"></param>
		''' <returns>
		''' clsDtSMCustomer datatable if a record is found,
		''' else returns typed datatable with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		''' <summary>
		''' The sort is checked before the SQL is built or a connection is opened, so an invalid
		''' sort never reaches the database. An Integer second argument selects this overload over
		''' the ParamArray one.
		''' </summary>
		Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal intCustomerID As Integer) As clsDtSMCustomer

			Try

				' Check the sort order.
				If Not IsValidOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " + strOrderBy)

				' Filter on the primary key(s).

				' Get SQL command.
				Dim strSQLCommand As String = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]" + _
					" WHERE [CustomerID] = @CustomerID" + " ORDER BY " + strOrderBy

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()
 
					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' AddWithValue infers SqlDbType.Int from the Integer argument. The sort
						' text was checked before being joined into the SQL above.
						objSqlCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed datatable, then fill.
							GetDataTableSort = New clsDtSMCustomer()
							objSqlDataAdapter.Fill(GetDataTableSort)
						End Using

					End Using
					 
					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function

#Region "Summary of GetDataSet function"
		''' <summary>
		''' Unfiltered DataSet method summary: This function retrieves a typed DataSet without
		''' filtering. Function throws an exception on error.
		''' </summary>
		''' <returns>
		''' clsDsSMCustomer dataset if any records are found,
		''' else returns typed dataset with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		Friend Shared Function GetDataSet() As clsDsSMCustomer

			Try

				' Return all records.

				' Get SQL command.
				Dim strSQLCommand As String = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"


				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed dataset, then fill.
							GetDataSet = New clsDsSMCustomer()
							' Fill with a table name loads the rows into the DataTable named
							' "Customer" in the typed DataSet, and creates that table if the set
							' has none by that name.
							objSqlDataAdapter.Fill(GetDataSet, "Customer")
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataSetSort function"
		''' <summary>
		''' Sorted DataSet method summary: This function retrieves a typed DataSet without
		''' filtering and forced to the following sort order: "strOrderBy".  
		''' Function throws an exception on error.
		''' </summary>
		''' <param name="strOrderBy"></param>
		''' <returns>
		''' clsDsSMCustomer dataset if any records are found,
		''' else returns typed dataset with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		''' <summary>
		''' The sort is checked before the SQL is built, so an invalid sort never opens a
		''' connection.
		''' </summary>
		Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsSMCustomer

			Try

				' Check the sort order.
				If Not IsValidOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " + strOrderBy)

				' Get SQL command.
				Dim strSQLCommand As String = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]" + " ORDER BY " + strOrderBy

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed dataset, then fill.
							GetDataSetSort = New clsDsSMCustomer()
							objSqlDataAdapter.Fill(GetDataSetSort, "Customer")
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataSet function (Unsorted dataset with optional parameters)"
		''' <summary>
		''' GetDataSet method summary: This function retrieves a typed dataset filtered by 
		''' the parameters passed into this method.  If no parameters are passed, then this method
		''' returns all records. Function throws an exception on error.
		''' </summary>
		''' <param name="aspParams">Optional parameter(s) used to filter select statement.</param>
		''' <returns>
		''' clsDsSMCustomer dataset if any records are found, 
		''' else returns typed dataset with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		''' <summary>
		''' A call with no arguments binds to the parameterless GetDataSet overload instead. Both
		''' return every row.
		''' </summary>
		Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsSMCustomer

			Try

				Dim strSQLCommand, strFieldName As String
				Dim objSqlParameter As SqlParameter
				Dim aList As List(Of String) = New List(Of String)()

				' Get SQL command.
				strSQLCommand = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

				' Collect optional parameters.
				For Each objSqlParameter In aspParams
					' Check for invalid parameters.
					If objSqlParameter.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + objSqlParameter.ParameterName)

					' Add to list.
					strFieldName = objSqlParameter.ParameterName.Trim("@")
					' The parameter name minus its '@' becomes the bracketed column name:
					' "@CurrencyID" gives "[CurrencyID] = @CurrencyID".
					aList.Add("[" + strFieldName + "] = " + objSqlParameter.ParameterName)
				Next
				' Conditions are joined with AND, and an empty argument list leaves the query
				' unfiltered.
				If aList.Count() > 0 Then strSQLCommand = strSQLCommand + " WHERE " + Join(aList.ToArray(), " AND ")


				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					' The caller's parameter objects are attached to this command, so each call
					' needs new ones.
					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' Add parameters to the command.
						objSqlCommand.Parameters.AddRange(aspParams)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed dataset, then fill.
							GetDataSet = New clsDsSMCustomer()
							' Rows go into the DataSet's "Customer" table, the same table the
							' other DataSet overloads fill.
							objSqlDataAdapter.Fill(GetDataSet, "Customer")
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataSetSort function (Sorted dataset with optional parameters)"
		''' <summary>
		''' GetDataSet method summary: This function retrieves a typed datatset filtered by 
		''' the parameters passed into this method and forced to the following sort order: 
		''' "strOrderBy". If no parameters are passed, then this method returns all records in the
		''' specified sort order. Function throws an exception on error.
		''' </summary>
		''' <param name="strOrderBy"></param>
		''' <param name="aspParams"></param>
		''' <returns>
		''' clsDsSMCustomer dataset if any records are found, 
		''' else returns typed dataset with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMCustomer

			Try

				Dim strSQLCommand, strFieldName As String
				Dim objSqlParameter As SqlParameter
				Dim aList As List(Of String) = New List(Of String)()

				' Get SQL command.
				strSQLCommand = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

				' Collect optional parameters.
				For Each objSqlParameter In aspParams
					' Check for invalid parameters.
					If objSqlParameter.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + objSqlParameter.ParameterName)

					' Add to list.
					strFieldName = objSqlParameter.ParameterName.Trim("@")
					' The parameter name minus its '@' becomes the bracketed column name, so it
					' must match a Customer column.
					aList.Add("[" + strFieldName + "] = " + objSqlParameter.ParameterName)
				Next
				' Conditions are joined with AND. With no parameters, the ORDER BY follows the
				' FROM clause directly.
				If aList.Count() > 0 Then strSQLCommand = strSQLCommand + " WHERE " + Join(aList.ToArray(), " AND ")

                ' Assign sort.
                If Not IsValidOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " + strOrderBy)
                ' As in the other sorting overloads, the sort text is joined into the SQL only
                ' after it passes the name-and-direction check.
                strSQLCommand = strSQLCommand + " ORDER BY " + strOrderBy

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' Add parameters to the command.
						objSqlCommand.Parameters.AddRange(aspParams)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed dataset, then fill.
							GetDataSetSort = New clsDsSMCustomer()
							objSqlDataAdapter.Fill(GetDataSetSort, "Customer")
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataSetLike function (unsorted dataset with optional parameters)"
		''' <summary>
		''' GetDataSet method summary: This function retrieves a typed datatset filtered by 
		''' the parameters passed into this method. String type parameters are compared with
		''' LIKE, other parameters by exact match. If no parameters are passed, then this method
		''' returns all records. Function throws an exception on error.
		''' </summary>
		''' <param name="aspParams"></param>
		''' <returns>
		''' clsDsSMCustomer dataset if any records are found, 
		''' else returns typed dataset with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSMCustomer

			Try

				Dim strSQLCommand, strFieldName As String
				Dim objSqlParameter As SqlParameter
				Dim aList As List(Of String) = New List(Of String)()

				' Get SQL command.
				strSQLCommand = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

				' Collect optional parameters.
				For Each objSqlParameter In aspParams
					' Check for invalid parameters.
					If objSqlParameter.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + objSqlParameter.ParameterName)

					' Add to list.
					strFieldName = objSqlParameter.ParameterName.Trim("@")
					' Check for string based parameters.
					If TypeOf objSqlParameter.Value Is String Then
						' Test for a match.
						aList.Add("[" + strFieldName + "] LIKE " + objSqlParameter.ParameterName)
					Else
						' Test for an exact match.
						aList.Add("[" + strFieldName + "] = " + objSqlParameter.ParameterName)
					End If
				Next
				' String values use LIKE, so %, _ and [ ] act as wildcards. Any other value type,
				' DBNull included, uses "=".
				If aList.Count() > 0 Then strSQLCommand = strSQLCommand + " WHERE " + Join(aList.ToArray(), " AND ")


				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' Add parameters to the command.
						objSqlCommand.Parameters.AddRange(aspParams)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed dataset, then fill.
							GetDataSetLike = New clsDsSMCustomer()
							objSqlDataAdapter.Fill(GetDataSetLike, "Customer")
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataSetLikeSort function (sorted dataset with optional parameters)"
		''' <summary>
		''' GetDataSet method summary: This function retrieves a typed datatset filtered by 
		''' the parameters passed into this method and forced to the following sort order: 
		''' "strOrderBy". String type parameters are compared with LIKE, other parameters by
		''' exact match. If no parameters are passed, then this method returns all records in the
		''' specified sort order. Function throws an exception on error.
		''' </summary>
		''' <param name="strOrderBy"></param>
		''' <param name="aspParams"></param>
		''' <returns>
		''' clsDsSMCustomer dataset if any records are found, 
		''' else returns typed dataset with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMCustomer

			Try

				Dim strSQLCommand, strFieldName As String
				Dim objSqlParameter As SqlParameter
				Dim aList As List(Of String) = New List(Of String)()

				' Get SQL command.
				strSQLCommand = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

				' Collect optional parameters.
				For Each objSqlParameter In aspParams
					' Check for invalid parameters.
					If objSqlParameter.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + objSqlParameter.ParameterName)

					' Add to list.
					strFieldName = objSqlParameter.ParameterName.Trim("@")
					' Check for string based parameters.
					If TypeOf objSqlParameter.Value Is String Then
						' Test for a match.
						aList.Add("[" + strFieldName + "] LIKE " + objSqlParameter.ParameterName)
					Else
						' Test for an exact match.
						aList.Add("[" + strFieldName + "] = " + objSqlParameter.ParameterName)
					End If
				Next
				' String values use LIKE with their wildcards, and every other value type uses
				' "=". All conditions are joined with AND.
				If aList.Count() > 0 Then strSQLCommand = strSQLCommand + " WHERE " + Join(aList.ToArray(), " AND ")

                ' Assign sort.
                If Not IsValidOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " + strOrderBy)
                ' The sort text is joined into the SQL only after it passes the check above, and
                ' after every parameter has been turned into a condition.
                strSQLCommand = strSQLCommand + " ORDER BY " + strOrderBy

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()

					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' Add parameters to the command.
						objSqlCommand.Parameters.AddRange(aspParams)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed dataset, then fill.
							GetDataSetLikeSort = New clsDsSMCustomer()
							objSqlDataAdapter.Fill(GetDataSetLikeSort, "Customer")
						End Using

					End Using

					objSqlConnection.Close()
				End Using


			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function
#Region "Summary of GetDataSet function"
		''' <summary>
		''' Filtered DataSet method summary: This function retrieves a typed DataSet filtered by
		''' the passed in primary key(s).  Function throws exception on error.
		''' </summary>
		''' <param name="intCustomerID"></param>
		''' <returns>
		''' clsDsSMCustomer DataSet if the record is found,
		''' else returns typed dataset with no records
		''' </returns>
		''' <example>
		''' </example>
#End Region
		Friend Shared Function GetDataSet(ByVal intCustomerID As Integer) As clsDsSMCustomer

			Try

				' Filter on the primary key(s).

				' Get SQL command.
				Dim strSQLCommand As String = _
					"SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]" + _
					" WHERE [CustomerID] = @CustomerID"

				' Open database connection.
				Using objSqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)
					objSqlConnection.Open()
 
					Using objSqlCommand As New SqlCommand(strSQLCommand, objSqlConnection)

						' AddWithValue infers SqlDbType.Int from the Integer argument. A missing
						' key yields a DataSet whose Customer table has no rows.
						objSqlCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

						Using objSqlDataAdapter As New SqlDataAdapter(objSqlCommand)
							' Create typed dataset, then fill.
							GetDataSet = New clsDsSMCustomer()
							objSqlDataAdapter.Fill(GetDataSet, "Customer")
						End Using

					End Using
					 
					objSqlConnection.Close()
				End Using
			 
			Catch exp_thr As ThreadAbortException
				Throw
			Catch exp As Exception
				' Throw an error.
				Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " + exp.Message, exp)
			End Try


		End Function


	End Class
