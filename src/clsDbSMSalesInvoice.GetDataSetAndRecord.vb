Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Friend NotInheritable Class clsDbSMSalesInvoice


#Region "Methods for populating a table from database using supplied parameters"

	''' <summary>
	''' Method   : GetDataSet()
	''' Purpose  : Returns a dataset containing all records in the referenced table from
	'''            the BrivoRix database. The field list corresponds to all fields in the
	'''            referenced table in the BrivoRix database.
	''' Returns  : A "clsDsSMSalesInvoice" object
	''' </summary>
	''' <returns>A "clsDsSMSalesInvoice" object containing all records in the BrivoRix database table</returns>
	Friend Shared Function GetDataSet() As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String				'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned


		' Any failure, from opening the connection through filling, reaches the caller as an
		' ApplicationException with the original error as InnerException.
		Try
			'Build the SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					' The connection was opened explicitly, so Fill leaves it open and the Using
					' block closes it, including when Fill throws. Rows go into the dataset table
					' named "SalesInvoice", and Fill creates a table of that name if the dataset
					' does not already have one.
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			' The abort is rethrown untouched so callers see a ThreadAbortException rather than an
			' ApplicationException wrapping it. The runtime would re-raise the abort at the end of
			' the general catch anyway.
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetDataSetSort()
	''' Purpose  : Returns an ordered dataset containing all records in the referenced table
	'''            from the BrivoRix database. The field list corresponds to all fields in
	'''            the referenced table in the BrivoRix database.
	''' Inputs   : strOrderBy - the order by expression for the SQL query
	''' Returns  : A "clsDsSMSalesInvoice" object
	''' </summary>
	''' <param name="strOrderBy">Required - the order by expression for the SQL query</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing all records in the BrivoRix database table</returns>
	''' <remarks>The records are ordered according to the given order by expression</remarks>
	Friend Shared Function GetDataSetSort( _
	 ByVal strOrderBy As String) _
	 As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String			'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned


		' Nothing is refused before the query is built. Apart from the ORDER BY, the query matches
		' the one in GetDataSet().
		Try
			'Reject order by expressions that are not a plain field list
			If strOrderBy Is Nothing OrElse Not IsColumnList(strOrderBy) Then
				' This is thrown inside the Try, so the caller receives it wrapped by the general
				' catch below. The caller gets an ApplicationException whose inner exception
				' carries this message.
				Throw New ApplicationException("Invalid order by expression: " & strOrderBy)
			End If

			'Build the SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			If strOrderBy.Trim.Length > 0 Then
				strSQL &= " ORDER BY " & strOrderBy
			End If

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetDataSet(params SqlParameter[] aspParams)
	''' Purpose  : Returns a dataset containing all records in the referenced table from
	'''            the BrivoRix database. The field list corresponds to all fields in the
	'''            referenced table in the BrivoRix database. The query is filtered by
	'''            the given list of parameters.
	''' Inputs   : aspParams - A list of "SqlParameter" objects to be used as a filter
	''' Returns  : A "clsDsSMSalesInvoice" object
	''' </summary>
	''' <param name="aspParams">Required - A list of "SqlParameter" objects to be used as a filter</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing a filtered set of records</returns>
	''' <remarks>Fieldnames are automatically extracted from the parameter list and used as filters.
	''' Text parameters are tested equality and numeric parameters are tested for equality. If
	''' other comparison operators are to be used, then the strings should be added to the
	''' parameter object instead of values</remarks>
	Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String				'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned
		Dim lstConditions As New Generic.List(Of String)
		Dim paramCondition As SqlParameter

		' Passing Nothing in place of the whole parameter array makes the For Each fail. That
		' failure, like every other one in this method, is rewrapped by the general catch as an
		' ApplicationException.
		Try
			'Build the basic SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'Add conditions to SQL query
			For Each paramCondition In aspParams

				'Check for the leading "@" in the parameter name which must be present
				If Not paramCondition.ParameterName.StartsWith("@") Then
					' The parameter name doubles as the column name, so the check runs before any
					' connection is opened. A name without "@" fails here rather than at the
					' server.
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCondition.ParameterName)
				End If

				'Add the condition to the list
				lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] = " & paramCondition.ParameterName)
			Next

			'Append conditions to SQL query if required
			If lstConditions.Count > 0 Then
				' Conditions are joined with AND, so a row must satisfy every parameter at once.
				' An empty parameter list adds no WHERE clause and returns the whole table, the
				' same result as GetDataSet(). A parameter whose value is DBNull is compared with
				' "=" and so matches no rows, not even rows where that column is NULL.
				strSQL = strSQL & " WHERE " & Join(lstConditions.ToArray, " AND ")
			End If

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					' The caller's SqlParameter objects are added to this command's collection as
					' they are, not copied. ADO.NET refuses to add a parameter that already
					' belongs to another collection, and disposing the command does not release
					' it, so every call needs fresh SqlParameter objects rather than ones kept
					' from an earlier call.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetDataSetSort(string strOrderBy, params SqlParameter[] aspParams)
	''' Purpose  : Returns an ordered dataset containing all records in the referenced table
	'''            from the BrivoRix database. The field list corresponds to all fields in
	'''            the referenced table in the BrivoRix database. The query is filtered
	'''            by the given list of parameters.
	''' Inputs   : strOrderBy - A string expression indicating the fields by which to order by,
	'''            aspParams - A list of "SqlParameter" objects to be used as a filter
	''' Returns  : A "clsDsSMSalesInvoice" object
	''' </summary>
	''' <param name="strOrderBy">Required - A string expression indicating the fields by which to order by</param>
	''' <param name="aspParams">Required - A list of "SqlParameter" objects to be used as a filter</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing a filtered set of records</returns>
	''' <remarks>Fieldnames are automatically extracted from the parameter list and used as filters.
	''' Text parameters are tested equality and numeric parameters are tested for equality. If
	''' other comparison operators are to be used, then the strings should be added to the
	''' parameter object instead of values</remarks>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String			'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned
		Dim lstConditions As New Generic.List(Of String)
		Dim paramCondition As SqlParameter

		' This uses the same filtering as GetDataSet(params) followed by the ORDER BY check. A
		' badly named parameter is reported before an invalid sort expression, and neither is
		' reported until the loop has run.
		Try
			'Build the basic SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'Add conditions to SQL query
			For Each paramCondition In aspParams

				'Check for the leading "@" in the parameter name which must be present
				If Not paramCondition.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCondition.ParameterName)
				End If

				'Add the condition to the list
				lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] = " & paramCondition.ParameterName)
			Next

			'Append conditions to SQL query if required
			If lstConditions.Count > 0 Then
				strSQL = strSQL & " WHERE " & Join(lstConditions.ToArray, " AND ")
			End If

			'Reject order by expressions that are not a plain field list
			If strOrderBy Is Nothing OrElse Not IsColumnList(strOrderBy) Then
				' As in GetDataSetSort(strOrderBy), Nothing is refused here, while an empty string
				' leaves the rows unsorted.
				Throw New ApplicationException("Invalid order by expression: " & strOrderBy)
			End If

			'Add the order by list
			If strOrderBy.Trim.Length > 0 Then
				strSQL = strSQL & " ORDER BY " & strOrderBy
			End If

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					' The same ownership rule applies as in GetDataSet(params): each call needs
					' parameter objects that do not already belong to any collection.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetDataSetLike(params SqlParameter[] aspParams)
	''' Purpose  : Returns a dataset containing all records in the referenced table from
	'''            the BrivoRix database. The field list corresponds to all fields in the
	'''            referenced table in the BrivoRix database. The query is filtered by
	'''            the given list of parameters.
	''' Inputs   : aspParams - A list of "SqlParameter" objects to be used as a filter
	''' Returns  : A "clsDsSMSalesInvoice" object
	''' </summary>
	''' <param name="aspParams">Required - A list of "SqlParameter" objects to be used as a filter</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing a filtered set of records</returns>
	''' <remarks>Fieldnames are automatically extracted from the parameter list and used as filters.
	''' Text parameters are tested for partial equality using the "LIKE" operator and numeric
	''' parameters are tested for equality. If other comparison operators ar to be used, then the
	''' strings ahould be added to teh parameter object instead of values</remarks>
	Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String				'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned
		Dim lstConditions As New Generic.List(Of String)
		Dim paramCondition As SqlParameter

		' This differs from GetDataSet(params) only in using LIKE for string values, so a string
		' without wildcards returns the same rows as there.
		Try
			'Build the basic SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'Add conditions to SQL query
			For Each paramCondition In aspParams

				'Check for the leading "@" in the parameter name which must be present
				If Not paramCondition.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCondition.ParameterName)
				End If

				'Add the condition to the list choosing between string and other types
				If TypeOf paramCondition.Value Is String Then
					' Only a value whose runtime type is String gets LIKE, so % and _ in it act as
					' wildcards. With @Name set to "INV%", any Name starting with INV matches, and
					' a string without wildcards behaves like equality. A parameter whose Value is
					' Nothing, DBNull or any non-string type falls to the "=" branch, even if its
					' SqlDbType is a text type.
					lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] LIKE " & paramCondition.ParameterName)
				Else
					lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] = " & paramCondition.ParameterName)
				End If

			Next

			'Append conditions to SQL query if required
			If lstConditions.Count > 0 Then
				strSQL = strSQL & " WHERE " & Join(lstConditions.ToArray, " AND ")
			End If

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					' The parameter objects become owned by this command, so they cannot be passed
					' again to a later call.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetDataSetLikeSort(string strOrderBy, params SqlParameter[] aspParams)
	''' Purpose  : Returns an ordered dataset containing all records in the referenced table
	'''            from the BrivoRix database. The field list corresponds to all fields in
	'''            the referenced table in the BrivoRix database. The query is filtered
	'''            by the given list of parameters.
	''' Inputs   : strOrderBy - A string expression indicating the fields by which to order by,
	'''            aspParams - A list of "SqlParameter" objects to be used as a filter
	''' Returns  : A "clsDsSMSalesInvoice" object
	''' </summary>
	''' <param name="strOrderBy">Required - A string expression indicating the fields by which to order by</param>
	''' <param name="aspParams">Required - A list of "SqlParameter" objects to be used as a filter</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing a filtered set of records</returns>
	''' <remarks>Fieldnames are automatically extracted from the parameter list and used as filters.
	''' Text parameters are tested for partial equality using the "LIKE" operator and numeric
	''' parameters are tested for equality. If other comparison operators ar to be used, then the
	''' strings ahould be added to teh parameter object instead of values</remarks>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String				'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned
		Dim lstConditions As New Generic.List(Of String)
		Dim paramCondition As SqlParameter

		' This combines the LIKE filtering of GetDataSetLike with the sort check of
		' GetDataSetSort, in that order.
		Try
			'Build the basic SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'Add conditions to SQL query
			For Each paramCondition In aspParams

				'Check for the leading "@" in the parameter name which must be present
				If Not paramCondition.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCondition.ParameterName)
				End If

				'Add the condition to the list choosing between string and other types
				If TypeOf paramCondition.Value Is String Then
					' String values become LIKE patterns here as well, so % and _ in them are
					' wildcards, not literal characters.
					lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] LIKE " & paramCondition.ParameterName)
				Else
					lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] = " & paramCondition.ParameterName)
				End If

			Next

			'Append conditions to SQL query if required
			If lstConditions.Count > 0 Then
				strSQL = strSQL & " WHERE " & Join(lstConditions.ToArray, " AND ")
			End If

			'Reject order by expressions that are not a plain field list
			If strOrderBy Is Nothing OrElse Not IsColumnList(strOrderBy) Then
				Throw New ApplicationException("Invalid order by expression: " & strOrderBy)
			End If

			'Add the order by list
			If strOrderBy.Trim.Length > 0 Then
				strSQL = strSQL & " ORDER BY " & strOrderBy
			End If

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					' The parameter objects become owned by this command, so they cannot be passed
					' again to a later call.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetDataSet(int intSalesInvoiceID)
	''' Purpose  : Returns a dataset containing all records in the referenced table from
	'''            the BrivoRix database. The field list corresponds to all fields in the
	'''            referenced table in the BrivoRix database. The query is filtered by
	'''            the given primary key.
	''' Inputs   : intSalesInvoiceID - an integer containing the primary key
	''' Returns  : A "clsDsSMSalesInvoice" object
	''' </summary>
	''' <param name="intSalesInvoiceID">Required - an integer containing the primary key</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing a filtered set of records</returns>
	''' <remarks>The primary key is assumed to consist of a single integer field</remarks>
	Friend Shared Function GetDataSet( _
	 ByVal intSalesInvoiceID As Integer) _
	 As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String				'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned

		' An ID with no matching invoice returns a dataset with an empty table; it does not throw.
		Try
			'Build the SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					' AddWithValue infers the parameter type from the Integer argument, so the ID
					' reaches the server as an int value.
					sqlCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetDataSetSort(string strOrderBy, int intSalesInvoiceID)
	''' Purpose  : Returns an ordered dataset containing all records in the referenced table
	'''            from the BrivoRix database. The field list corresponds to all fields in
	'''            the referenced table in the BrivoRix database. The query is filtered
	'''            by the given primary key.
	''' Inputs   : strOrderBy - A string expression indicating the fields by which to order by,
	'''            intSalesInvoiceID - an integer containing the primary key
	''' Returns  : A "clsDsSMSalesInvoice" object
	''' </summary>
	''' <param name="strOrderBy">Required - A string expression indicating the fields by which to order by</param>
	''' <param name="intSalesInvoiceID">Required - an integer containing the primary key</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing a filtered set of records</returns>
	''' <remarks>The primary key is assumed to consist of a single integer field</remarks>
	Friend Shared Function GetDataSetSort( _
	 ByVal strOrderBy As String, _
	 ByVal intSalesInvoiceID As Integer) _
	 As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String			'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned

		' The sort expression is checked before the query is built. With the single-ID filter, the
		' sort only affects the result if more than one row shares that ID.
		Try
			'Reject order by expressions that are not a plain field list
			If strOrderBy Is Nothing OrElse Not IsColumnList(strOrderBy) Then
				Throw New ApplicationException("Invalid order by expression: " & strOrderBy)
			End If

			'Build the SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"
			If strOrderBy.Trim.Length > 0 Then
				strSQL &= " ORDER BY " & strOrderBy
			End If

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					sqlCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetRecord(intSalesInvoiceID)
	''' Purpose  : Returns a "clsDsSMSalesInvoice" object containing a single record
	'''            referenced by the given primary key.
	''' Inputs   : intSalesInvoiceID - an integer containing the primary key
	''' Returns  : A "clsDsSMSalesInvoice" object containing a single record
	''' </summary>
	''' <param name="intSalesInvoiceID">Required - an integer containing the primary key</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing one record</returns>
	''' <remarks>The primary key is assumed to consist of a single integer field</remarks>
	Friend Shared Function GetRecord( _
	 ByVal intSalesInvoiceID As Integer) _
	 As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String				'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset for the record or records

		' This runs the same query as GetDataSet(intSalesInvoiceID). The result holds as many rows
		' as match the ID, which may be none, so callers must check the row count before reading a
		' row.
		Try
			'Build the SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					sqlCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetRecord(params SqlParameter[] aspParams)
	''' Purpose  : Returns a "clsDsSMSalesInvoice" object containing the records in the
	'''            referenced table that match the given list of parameters.
	''' Inputs   : aspParams - A list of "SqlParameter" objects to be used as a filter
	''' Returns  : A "clsDsSMSalesInvoice" object containing the matching records in
	'''            the referenced table.
	''' </summary>
	''' <param name="aspParams">Required - A list of "SqlParameter" objects to be used as a filter</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing the matching records</returns>
	''' <remarks>Fieldnames are automatically extracted from the parameter list and used as filters.
	''' Text parameters are tested equality and numeric parameters are tested for equality. If
	''' other comparison operators are to be used, then the strings should be added to the
	''' parameter object instead of values</remarks>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String				'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned
		Dim lstConditions As New Generic.List(Of String)
		Dim paramCondition As SqlParameter

		' This is the same as GetDataSet(params) apart from the error text. Nothing limits the
		' result to one row, so a filter that matches several invoices returns all of them.
		Try
			'Build the basic SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'Add conditions to SQL query
			For Each paramCondition In aspParams

				'Check for the leading "@" in the parameter name which must be present
				If Not paramCondition.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCondition.ParameterName)
				End If

				'Add the condition to the list
				lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] = " & paramCondition.ParameterName)
			Next

			'Append conditions to SQL query if required
			If lstConditions.Count > 0 Then
				strSQL = strSQL & " WHERE " & Join(lstConditions.ToArray, " AND ")
			End If

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					' The parameter objects become owned by this command, so they cannot be passed
					' again to a later call.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetRecordLike(params SqlParameter[] aspParams)
	''' Purpose  : Returns a "clsDsSMSalesInvoice" object containing the records in the
	'''            referenced table from the BrivoRix database. The field list corresponds to
	'''            all fields in the referenced table in the BrivoRix database. The query is
	'''            filtered by the given list of parameters.
	''' Inputs   : aspParams - A list of "SqlParameter" objects to be used as a filter
	''' Returns  : A "clsDsSMSalesInvoice" object containing the records matching the filter
	''' </summary>
	''' <param name="aspParams">Required - A list of "SqlParameter" objects to be used as a filter</param>
	''' <returns>A "clsDsSMSalesInvoice" object containing the records matching the filter</returns>
	''' <remarks>Fieldnames are automatically extracted from the parameter list and used as filters.
	''' Text parameters are tested for partial equality using the "LIKE" operator and numeric
	''' parameters are tested for equality. If other comparison operators ar to be used, then the
	''' strings ahould be added to teh parameter object instead of values</remarks>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice

		'Declare variables
		Dim strSQL As String				'Holds the SQL query for the database
		Dim dsData As clsDsSMSalesInvoice	'The dataset to be returned
		Dim lstConditions As New Generic.List(Of String)
		Dim paramCondition As SqlParameter

		' This is the same as GetDataSetLike apart from the error text, so a pattern such as "%"
		' can return every row in the table.
		Try
			'Build the basic SQL query
			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'Add conditions to SQL query
			For Each paramCondition In aspParams

				'Check for the leading "@" in the parameter name which must be present
				If Not paramCondition.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramCondition.ParameterName)
				End If

				'Add the condition to the list choosing between string and other types
				If TypeOf paramCondition.Value Is String Then
					' Only String values get LIKE; every other value type is tested with "="
					' below.
					lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] LIKE " & paramCondition.ParameterName)
				Else
					lstConditions.Add("[" & paramCondition.ParameterName.Trim("@"c) & "] = " & paramCondition.ParameterName)
				End If

			Next

			'Append conditions to SQL query if required
			If lstConditions.Count > 0 Then
				strSQL = strSQL & " WHERE " & Join(lstConditions.ToArray, " AND ")
			End If

			'Use a database connection
			Using sqlConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				'Open the database connection
				sqlConnection.Open()

				'Use a data adapter to extract the data
				Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
					' The parameter objects become owned by this command, so they cannot be passed
					' again to a later call.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

						'Create a new dataset
						dsData = New clsDsSMSalesInvoice

						'Fill the data table in the dataset
						sqlDataAdapter.Fill(dsData, "SalesInvoice")

					End Using
				End Using

				'Close the database connection
				sqlConnection.Close()
			End Using

			'Return the filled dataset
			Return dsData

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

	End Function


	''' <summary>
	''' Method   : GetDataRow()
	''' Purpose  : Returns a "DataRow" object containing the first line in the referenced 
	'''            table from the BrivoRix database. The field list corresponds to all fields
	'''            in the referenced table in the BrivoRix database.
	''' Returns  : A "DataRow" object containing the first line in the dataset 
	''' </summary>
	''' <returns>A "DataRow" object containing the first record in the dataset</returns>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbSMSalesInvoice.clsDrSMSalesInvoice

		'Declare variables
		Dim drReturn As clsDrSMSalesInvoice = Nothing

		' This works on the caller's connection, which is never opened, closed or disposed here.
		' If it is closed, Fill opens it for the read and closes it again afterwards. The query
		' has no ORDER BY, so which row comes first is left to the server, and every row in the
		' table is read just to return that one.
		Try
			'Build the SQL Query
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'Use the connection passed
			Using sqlCommand As New SqlCommand(strSQL, scConnection)

				'Define a data adapter
				Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)

					'Use a datatable to return the data
					Using dtData As New clsDtSMSalesInvoice

						'Fill the datatable with data
						sqlDataAdapter.Fill(dtData)

						'Extract the first row
						If dtData.Rows.Count > 0 Then
							' The row keeps its reference to its table after the Using block
							' disposes the table. When the table is empty this stays Nothing, so
							' callers have to check for Nothing before reading fields.
							drReturn = dtData.Rows(0)
						End If
					End Using
				End Using
			End Using

		Catch exThreadAbort As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception

			'Return the error
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & exError.Message, exError)
		End Try

		'Return the data
		Return drReturn

	End Function

#End Region


End Class
