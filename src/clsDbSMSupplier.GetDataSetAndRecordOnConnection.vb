Option Strict On
Option Explicit On
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Friend NotInheritable Class clsDbSMSupplier
#Region "Public final Subs (Data Setss)"
	'''<summary>
	''' Retrieve table data into a <see cref="clsDsSMSupplier">DataSet</see> using the parameters specifed
	''' </summary>
	''' <param name="scConnection">Database connection to retrieve data from</param>
	''' <param name="aspParams">Array of Parameters naming columns and values to retrieve data for</param>
	''' <returns>A filled <see cref="clsDsSMSupplier">DataSet</see></returns>
	''' <remarks>
	''' </remarks>
	Friend Shared Function GetDataSetLike(ByVal scConnection As  SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSupplier
		' This overload gives the command no transaction, so it cannot run on a connection with a
		' pending local transaction. Use the overloads that take a SqlTransaction there.
		Try
			Dim strSelect As String
			Dim asParams As SqlParameter
			Dim alsCriteria As New Generic.List(Of String)
			'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier]"
			'	Process through the parameters to build up the WHERE clause
			For Each asParams In aspParams
				' The column name comes from the parameter name with '@' trimmed from both ends,
				' so each parameter must be named after a Supplier column. For example,
				' "@SupplierTypeID" filters on [SupplierTypeID]. A name without the leading '@' is
				' thrown inside the Try, so the caller receives it wrapped in the outer
				' ApplicationException.
				If Not asParams.ParameterName.StartsWith("@") Then
					Throw New  ApplicationException("Parameter name missing leading '@'. Parameter: " & asParams.ParameterName)
				ElseIf TypeOf (asParams.Value) Is String Then
					' String values are compared with LIKE, so the caller supplies any wildcards.
					' For example, "Acme%" passed as "@Name" gives "[Name] LIKE @Name" and matches
					' names starting with Acme. A value without % or _ behaves like equality, but
					' % or _ inside a value still act as wildcards.
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] LIKE " & asParams.ParameterName)
				Else
					' Any other value, including Nothing and DBNull, is compared with "=". A
					' DBNull value gives "= NULL", which SQL Server treats as unknown under
					' default ANSI_NULLS, so no row matches.
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] = " & asParams.ParameterName)
				End If
			Next asParams
			' With no parameters there is no WHERE clause, and every Supplier row is returned.
			If alsCriteria.Count > 0 Then
				' Conditions are joined with AND, so a row must satisfy all of them. Only one
				' condition per column is possible, because parameter names must be unique within
				' the command.
				strSelect = strSelect & " WHERE " & String.Join(" AND ", alsCriteria.ToArray)
			End If
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection)
				' The caller's parameter objects are added to this command and stay in its
				' collection. They cannot be passed to another command afterwards, because
				' SqlParameterCollection rejects a parameter that already belongs to another
				' collection.
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the dataset passed through with the query results
					GetDataSetLike = New  clsDsSMSupplier
					' Fill opens the connection if it is closed and closes it again afterwards; an
					' already open connection is left open. The rows go into the DataSet's table
					' named "Supplier", so that name must match the typed DataSet's table.
					sdaDataAdapter.Fill(GetDataSetLike, "Supplier")
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			' Rethrown unchanged so that an aborting thread is not reported as a data error by the
			' wrapper below.
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataSetLike
	'''<summary>
	''' Retrieve table data into a <see cref="clsDsSMSupplier">DataSet</see> using the parameters specifed
	''' </summary>
	''' <param name="strOrderBy">'Order By' clause to apply to the select</param>
	''' <param name="scConnection">Database connection to retrieve data from</param>
	''' <param name="aspParams">Array of Parameters naming columns and values to retrieve data for</param>
	''' <returns>A filled <see cref="clsDsSMSupplier">DataSet</see></returns>
	''' <remarks>
	''' </remarks>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal  scConnection As  SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSupplier
		Try
			Dim strSelect As String
			Dim asParams As SqlParameter
			Dim alsCriteria As New Generic.List(Of String)
			'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier]"
			'	Process through the parameters to build up the WHERE clause
			For Each asParams In aspParams
				If Not asParams.ParameterName.StartsWith("@") Then
					Throw New  ApplicationException("Parameter name missing leading '@'. Parameter: " & asParams.ParameterName)
				ElseIf TypeOf (asParams.Value) Is String Then
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] LIKE " & asParams.ParameterName)
				Else
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] = " & asParams.ParameterName)
				End If
			Next asParams
			' The sort overload keeps the same filter rules as GetDataSetLike and only appends
			' ORDER BY after any WHERE clause.
			If alsCriteria.Count > 0 Then
				strSelect = strSelect & " WHERE " & String.Join(" AND ", alsCriteria.ToArray)
			End If
			' CheckOrderByClause throws for Nothing, an empty string, or anything other than a
			' plain column list. The throw happens inside the Try, so it reaches the caller
			' wrapped with this method's error prefix.
			strSelect = strSelect & " ORDER BY " & CheckOrderByClause(strOrderBy)
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection)
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the dataset passed through with the query results
					GetDataSetLikeSort = New  clsDsSMSupplier
					sdaDataAdapter.Fill(GetDataSetLikeSort, "Supplier")
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataSetLikeSort
	'''<summary>
	''' Retrieve table data into a <see cref="clsDsSMSupplier">DataSet</see> based on primary key
	''' </summary>
	''' <param name="scConnection">Database connection to retrieve data from</param>
	''' <remarks>
	''' </remarks>
	Friend Shared Function GetDataSet(ByVal scConnection As  SqlConnection, ByVal intSupplierID As Integer) As clsDsSMSupplier
		Try
			Dim strSelect As String
			'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier] " & _
				"WHERE [SupplierID] = @SupplierID"
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection)
				scmCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the dataset passed through with the query results
					GetDataSet = New  clsDsSMSupplier
					' An unknown key gives an empty Supplier table in the returned DataSet, not
					' Nothing.
					sdaDataAdapter.Fill(GetDataSet, "Supplier")
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataSet
	'''<summary>
	''' Retrieve table data into a <see cref="clsDsSMSupplier">DataSet</see> based on primary key
	''' </summary>
	''' <param name="strOrderBy">'Order By' clause to apply to the select</param>
	''' <param name="scConnection">Database connection to retrieve data from</param>
	''' <remarks>
	''' </remarks>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal  scConnection As  SqlConnection, ByVal intSupplierID As Integer) As clsDsSMSupplier
		Try
			Dim strSelect As String
			'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier] " & _
				"WHERE [SupplierID] = @SupplierID" & " ORDER BY " & CheckOrderByClause(strOrderBy)
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection)
				' The order clause is still validated here, so a bad clause fails the call even
				' though the result is filtered to a single key.
				scmCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the dataset passed through with the query results
					GetDataSetSort = New  clsDsSMSupplier
					sdaDataAdapter.Fill(GetDataSetSort, "Supplier")
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataSetSort
	'''<summary>
	''' Retrieve table data into a <see cref="clsDsSMSupplier">DataSet</see> based on primary key
	''' </summary>
	''' <param name="scConnection">Database connection to retrieve data from</param>
	''' <remarks></remarks>
	Friend Shared Function GetRecord(ByVal scConnection As  SqlConnection, ByVal intSupplierID As Integer) As clsDsSMSupplier
		Try
			Dim strSelect As String
		'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier] " & _
				"WHERE [SupplierID] = @SupplierID"
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection)
				scmCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the dataset passed through with the query results
					GetRecord = New  clsDsSMSupplier
					' This runs the same key query as GetDataSet, and an unknown key likewise
					' returns an empty table rather than Nothing.
					sdaDataAdapter.Fill(GetRecord, "Supplier")
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetRecord
	'''<summary>
	''' Retrieve table data into a <see cref="clsDsSMSupplier">DataSet</see> using the parameters specifed
	''' </summary>
	''' <param name="scConnection">Database connection to retrieve data from</param>
	''' <param name="aspParams">Array of Parameters naming columns and values to retrieve data for</param>
	''' <remarks>
	''' </remarks>
	Friend Shared Function GetRecord(ByVal scConnection As  SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSupplier
		Try
			Dim strSelect As String
			Dim asParams As SqlParameter
			Dim alsCriteria As New Generic.List(Of String)
		'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier]"
		'	Process through the parameters to build up the WHERE clause
			For Each asParams In aspParams
				If Not asParams.ParameterName.StartsWith("@") Then
					Throw New  ApplicationException("Parameter name missing leading '@'. Parameter: " & asParams.ParameterName)
				Else
					' Unlike the Like variants, every value here is compared with "=", strings
					' included, so % and _ in a value are matched literally.
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] = " & asParams.ParameterName)
				End If
			Next asParams
			If alsCriteria.Count > 0 Then
				strSelect = strSelect & " WHERE " & String.Join(" AND ", alsCriteria.ToArray)
			End If
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection)
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the dataset passed through with the query results
					GetRecord = New  clsDsSMSupplier
					sdaDataAdapter.Fill(GetRecord, "Supplier")
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetRecord
	'''<summary>
	''' Retrieve table data into a <see cref="clsDsSMSupplier">DataSet</see> using the parameters specifed
	''' </summary>
	''' <param name="scConnection">Database connection to retrieve data from</param>
	''' <param name="aspParams">Array of Parameters naming columns and values to retrieve data for</param>
	''' <returns>A filled <see cref="clsDsSMSupplier">DataSet</see></returns>
	''' <remarks>
	''' </remarks>
	Friend Shared Function GetRecordLike(ByVal scConnection As  SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSupplier
		Try
			Dim strSelect As String
			Dim asParams As SqlParameter
			Dim alsCriteria As New Generic.List(Of String)
			'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier]"
			'	Process through the parameters to build up the WHERE clause
			For Each asParams In aspParams
				If Not asParams.ParameterName.StartsWith("@") Then
					Throw New  ApplicationException("Parameter name missing leading '@'. Parameter: " & asParams.ParameterName)
				ElseIf TypeOf (asParams.Value) Is String Then
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] LIKE " & asParams.ParameterName)
				Else
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] = " & asParams.ParameterName)
				End If
			Next asParams
			If alsCriteria.Count > 0 Then
				strSelect = strSelect & " WHERE " & String.Join(" AND ", alsCriteria.ToArray)
			End If
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection)
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the dataset passed through with the query results
					GetRecordLike = New  clsDsSMSupplier
					sdaDataAdapter.Fill(GetRecordLike, "Supplier")
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetRecordLike

	''' <summary>
	''' This overload applies no filter: the whole Supplier table is read and only its first row is
	''' returned.
	''' </summary>
	Friend Shared Function GetDataRow( _
			ByVal scConnection As  SqlConnection,  ByVal stTransaction As  SqlTransaction) As clsDrSMSupplier
		' Stays Nothing when the table is empty, so callers must check for Nothing before using
		' the row.
		GetDataRow = Nothing
		Try
			Dim strSelect As String
		'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier]"
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection, stTransaction)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					Using dtSupplier As New clsDtSMSupplier
						sdaDataAdapter.Fill(dtSupplier)
						If dtSupplier.Rows.Count > 0 Then
							' Only the first row is returned, and the query has no ORDER BY. When
							' several rows match, SQL Server does not fix which one comes back.
							GetDataRow = CType(dtSupplier.Rows(0), clsDrSMSupplier)
						End If
					End Using
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataRow
	Friend Shared Function GetDataRow(ByVal scConnection As  SqlConnection, _
			ByVal stTransaction As  SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSMSupplier
		GetDataRow = Nothing
		Try
			Dim strSelect As String
			Dim asParams As SqlParameter
			Dim alsCriteria As New Generic.List(Of String)
		'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier]"
			'	Process through the parameters to build up the WHERE clause
			For Each asParams In aspParams
				If Not asParams.ParameterName.StartsWith("@") Then
					Throw New  ApplicationException("Parameter name missing leading '@'. Parameter: " & asParams.ParameterName)
				Else
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] = " & asParams.ParameterName)
				End If
			Next asParams
			If alsCriteria.Count > 0 Then
				strSelect = strSelect & " WHERE " & String.Join(" AND ", alsCriteria.ToArray)
			End If
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection, stTransaction)
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					Using dtSupplier As New clsDtSMSupplier
						sdaDataAdapter.Fill(dtSupplier)
						If dtSupplier.Rows.Count > 0 Then
							GetDataRow = CType(dtSupplier.Rows(0), clsDrSMSupplier)
						End If
					End Using
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataRow
	Friend Shared Function GetDataRowLike(ByVal scConnection As  SqlConnection, _
			ByVal stTransaction As  SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSMSupplier
		GetDataRowLike = Nothing
		Try
			Dim strSelect As String
			Dim asParams As SqlParameter
			Dim alsCriteria As New Generic.List(Of String)
			'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier]"
			'	Process through the parameters to build up the WHERE clause
			For Each asParams In aspParams
				If Not asParams.ParameterName.StartsWith("@") Then
					Throw New  ApplicationException("Parameter name missing leading '@'. Parameter: " & asParams.ParameterName)
				ElseIf TypeOf (asParams.Value) Is String Then
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] LIKE " & asParams.ParameterName)
				Else
					alsCriteria.Add("[" & asParams.ParameterName.Trim(CChar("@")) & "] = " & asParams.ParameterName)
				End If
			Next asParams
			If alsCriteria.Count > 0 Then
				strSelect = strSelect & " WHERE " & String.Join(" AND ", alsCriteria.ToArray)
			End If
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection, stTransaction)
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					Using dtSupplier As New clsDtSMSupplier
						sdaDataAdapter.Fill(dtSupplier)
						If dtSupplier.Rows.Count > 0 Then
							' Returns Nothing when nothing matches. With wildcards several rows
							' can match, and only the first, in no fixed order, is returned.
							GetDataRowLike = CType(dtSupplier.Rows(0), clsDrSMSupplier)
						End If
					End Using
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataRowLike


	Friend Shared Function GetDataRow( _
			ByVal scConnection As  SqlConnection,  ByVal stTransaction As  SqlTransaction,  _
			ByVal intSupplierID As Integer) As clsDrSMSupplier
		' Stays Nothing when no supplier has this key.
		GetDataRow = Nothing
		Try
			Dim strSelect As String
		'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier] " & _
				"WHERE [SupplierID] = @SupplierID"
		'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection, stTransaction)
				scmCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					Using dtSupplier As New clsDtSMSupplier
						sdaDataAdapter.Fill(dtSupplier)
						If dtSupplier.Rows.Count > 0 Then
							GetDataRow = CType(dtSupplier.Rows(0), clsDrSMSupplier)
						End If
					End Using
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataRow

	'''<summary>
	''' Retrieves data into a <see cref="clsDtSMSupplier">data table</see> using an open Database connection
	'''</summary>
	'''<param name="scConnection">Open Database connection to use to read the Supplier table</param>
	'''<param name="stTransaction">Database transaction to include read in. May be <c>Nothing</c></param>
	'''<returns>
	''' <para>Data from the Database, if any, held in a <see cref="clsDtSMSupplier">data table</see>.</para>
	''' <para>Note that errors are reported back to the calling procedure as exceptions</para>
	'''</returns>
	Friend Shared Function GetDataTable( _
			ByVal scConnection As  SqlConnection, ByVal stTransaction As  SqlTransaction) As clsDtSMSupplier
		Try
			Dim strSelect As String
			'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier]"
			'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection, stTransaction)
				' The command carries stTransaction, which may be Nothing. If the connection has a
				' pending local transaction, SqlCommand requires that transaction to be set, or
				' execution fails.
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the DataTable passed through with the query results
					GetDataTable = New  clsDtSMSupplier
					' Returns an empty table, not Nothing, when Supplier has no rows.
					sdaDataAdapter.Fill(GetDataTable)
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataTable
	'''<summary>
	''' Retrieves data into a <see cref="clsDtSMSupplier">data table</see> using an open Database connection
	'''</summary>
	'''<param name="strOrderBy">'Order By' clause to apply to the select</param>
	'''<param name="scConnection">Open Database connection to use to read the Supplier table</param>
	'''<param name="stTransaction">Database transaction to include read in. May be <c>Nothing</c></param>
	'''<returns>
	''' <para>Data from the Database, if any, held in a <see cref="clsDtSMSupplier">data table</see>.</para>
	''' <para>Note that errors are reported back to the calling procedure as exceptions</para>
	'''</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
			ByVal scConnection As  SqlConnection, ByVal stTransaction As  SqlTransaction) As clsDtSMSupplier
		Try
			Dim strSelect As String
			'	Build the query string
			strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " & _
					"[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], " & _
					"[RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
					"[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] " & _
				"FROM [Supplier] ORDER BY " & CheckOrderByClause(strOrderBy)
			'	Run the query and retrieve the requested data
			Using scmCommand As New SqlCommand(strSelect, scConnection, stTransaction)
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					'	Fill the DataTable passed through with the query results
					GetDataTableSort = New  clsDtSMSupplier
					sdaDataAdapter.Fill(GetDataTableSort)
				End Using
			End Using
		Catch exError As System.Threading.ThreadAbortException
			Throw
		Catch exError As Exception
			'	Give a good Application specific error message
			Throw New  ApplicationException("clsDbSMSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " _
					& exError.Message, exError)
		End Try	'	 End of Try ...
	End Function	'	 GetDataTableSort
#End Region

	'''<summary>
	''' Accepts an 'Order By' clause only when it is a list of column names, each optionally followed by ASC or DESC
	'''</summary>
	Private Shared Function CheckOrderByClause(ByVal strOrderBy As String) As String
		' Accepts one or more comma-separated names made of word characters, square brackets and
		' dots, each optionally followed by ASC or DESC in any case. "[Name] DESC, SupplierID"
		' passes, while "LEN(Name)", "Name DESC NULLS" and "" fail. Names are not checked against
		' the table, so an unknown column passes here and fails at SQL Server.
		If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, _
				"^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
			Throw New ApplicationException("Invalid 'Order By' clause: " & strOrderBy)
		End If
		' The clause is returned as given, including any surrounding whitespace.
		Return strOrderBy
	End Function	'	 CheckOrderByClause

End Class	'	clsDbSMSupplier
