' Reads rows of the SalesInvoice table into strongly-typed ADO.NET containers: a single row, a
' clsDtSMSalesInvoice table or a clsDsSMSalesInvoice data set. Every method builds one SELECT over
' the same column list. It may add a WHERE clause made from the names of caller-supplied
' SqlParameter objects, and an ORDER BY clause passed through CheckedOrderBy. The query then runs
' through a SqlDataAdapter on the caller's connection and transaction. No state is kept between
' calls, and the caller owns the connection and transaction. Any failure other than a thread abort
' comes back as an ApplicationException that names the table and wraps the original error.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Friend NotInheritable Class clsDbSMSalesInvoice

#Region "SELECT (Fetch)"

	''' <summary>Returns a SMSalesInvoice as a row from the SalesInvoice table</summary>
	''' <returns>clsDbSMSalesInvoice.clsDrSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSalesInvoiceID As Integer) As clsDbSMSalesInvoice.clsDrSMSalesInvoice
		' Looks up one invoice by key and returns the first row read, or Nothing when the key
		' matches no row. Any error raised here, including a failed cast, is wrapped by the catch
		' below.
		Try
			' The same column list appears in every query of this class, so a change to the
			' selected columns has to be made in each copy to keep all results alike.
			Dim strSQL As String = _
			 "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]" & _
			  " WHERE [SalesInvoiceID] = @SalesInvoiceID"

			    ' Passing the caller's transaction lets the read run inside it. SqlClient rejects
			    ' a command without it when its connection has a pending local transaction, and
			    ' Nothing is accepted when there is none.
			    Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				    ' AddWithValue infers an int parameter from the Integer argument, so the key
				    ' is sent as a value and never spliced into the SQL text.
				    scCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

				    Using daAdapter As New SqlDataAdapter(scCommand)
					    Using dt As New clsDtSMSalesInvoice()
						    ' Fill opens the connection itself if it is closed and closes it again
						    ' afterwards. An open connection, as a transaction needs, is left
						    ' open.
						    daAdapter.Fill(dt)
						    ' Zero rows means no invoice has this ID, and execution leaves the
						    ' Using blocks and falls through to Return Nothing. If several rows
						    ' were read, only the first is returned.
						    If dt.Rows.Count > 0 Then
							    ' DirectCast relies on the typed table creating its rows as
							    ' clsDrSMSalesInvoice. Any other row type would raise
							    ' InvalidCastException, which the catch below wraps.
							    Return DirectCast(dt.Rows(0), clsDbSMSalesInvoice.clsDrSMSalesInvoice)
						    End If
					    End Using
				    End Using
			    End Using
		Catch thrExc As System.Threading.ThreadAbortException
			' Thread aborts are rethrown unchanged so they are not reported as a data-access
			' ApplicationException.
			Throw
		Catch excError As Exception
			' The original exception is kept as InnerException, so the SQL error details and stack
			' stay available to callers.
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & _
			  excError.Message, excError)
		End Try
		' Reached only when the query returned no rows.
		Return Nothing
	End Function

	''' <summary>Returns all SMSalesInvoice as a strongly-typed DataTable</summary>
	''' <returns>clsDbSMSalesInvoice.clsDtSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbSMSalesInvoice.clsDtSMSalesInvoice
		' Returns every row of the table with no filter, in whatever order the server produces.
		Try
			Dim strSQL As String = _
			 "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]"

			' No parameters are added because this query has no placeholders.
			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

				Using daAdapter As New SqlDataAdapter(scCommand)
					' The table is not in a Using block because it is handed to the caller, who
					' owns it from then on.
					Dim dt As New clsDtSMSalesInvoice()
					daAdapter.Fill(dt)
					Return dt
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Returns all SMSalesInvoice as a strongly-typed DataTable ordered by the parameter</summary>
	''' <returns>clsDbSMSalesInvoice.clsDtSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbSMSalesInvoice.clsDtSMSalesInvoice
		' The sort text goes through CheckedOrderBy while the SQL string is built. A rejected
		' clause therefore throws before any command is created, and that exception is wrapped by
		' the catch below.
		Try
			Dim strSQL As String = _
			 "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]" & _
			   " ORDER BY " & CheckedOrderBy(strOrderBy)

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

				Using daAdapter As New SqlDataAdapter(scCommand)
					' As in the unsorted version, the new table is returned to the caller rather
					' than disposed here.
					Dim dt As New clsDtSMSalesInvoice()
					daAdapter.Fill(dt)
					Return dt
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Returns all SMSalesInvoice rows matching the search criteria</summary>
	''' <returns>clsDbSMSalesInvoice.clsDtSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbSMSalesInvoice.clsDtSMSalesInvoice
		' Builds an equality filter from the parameters themselves: each parameter name, less its
		' '@', is taken as a column name. For example, @CustomerID with value 12 gives
		' [CustomerID] = @CustomerID, and adding @StatusID with 3 appends AND [StatusID] =
		' @StatusID, so only rows meeting both conditions return.
		Try
			Dim strSQL As String
			Dim lstWhere As New System.Collections.Generic.List(Of String)
			Dim spParam As SqlParameter

			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]"
			' Called with no parameters, the ParamArray is empty, no WHERE is added and every row
			' is returned.
			For Each spParam In aspParams
				' The name doubles as the placeholder in the SQL text, so it has to carry the '@'
				' that SQL Server expects for a variable.
				If Not spParam.ParameterName.StartsWith("@") Then
					' Raised inside the Try, so callers receive it wrapped in the general
					' ApplicationException below, with this message kept as the inner exception.
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' Trim removes '@' from both ends of the name. The column name is bracketed but
				' comes from the caller, so parameter names must match real SalesInvoice columns
				' or the server rejects the query.
				lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
			Next
			' Conditions are joined with AND, so each added parameter can only narrow the result.
			If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				' The caller's SqlParameter objects themselves are attached to this command.
				' SqlClient refuses a parameter that already belongs to another command's
				' collection, so each call needs its own parameter objects.
				scCommand.Parameters.AddRange(aspParams)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim dt As New clsDtSMSalesInvoice()
					daAdapter.Fill(dt)
					Return dt
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Returns all SMSalesInvoice rows matching the search criteria ordered by the sort parameter</summary>
	''' <returns>clsDbSMSalesInvoice.clsDtSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbSMSalesInvoice.clsDtSMSalesInvoice
		' Same filter as the unsorted overload, with the checked ORDER BY appended after the WHERE
		' clause.
		Try
			Dim strSQL As String
			Dim lstWhere As New System.Collections.Generic.List(Of String)
			Dim spParam As SqlParameter

			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]"
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
			Next
			If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
			' Appended last because ORDER BY must follow WHERE in a SELECT statement.
			strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				' Parameters are added after the text is complete; their names must match the
				' placeholders written into the WHERE clause above.
				scCommand.Parameters.AddRange(aspParams)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim dt As New clsDtSMSalesInvoice()
					daAdapter.Fill(dt)
					Return dt
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Returns all SMSalesInvoice rows matching the 'LIKE' search criteria</summary>
	''' <returns>clsDbSMSalesInvoice.clsDtSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbSMSalesInvoice.clsDtSMSalesInvoice
		' Works like the equality-filter overload, but chooses the operator for each parameter
		' from the runtime type of its Value.
		Try
			Dim strSQL As String
			Dim lstWhere As New System.Collections.Generic.List(Of String)
			Dim spParam As SqlParameter

			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]"
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' String values use LIKE, so the caller supplies any wildcards. For example, @Name
				' with 'INV%' matches names starting with INV, while 'INV1' without wildcards acts
				' as a plain comparison. Other value types, such as an Integer ID, keep exact
				' equality.
				If TypeOf spParam.Value Is String Then
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
				Else
					' A value that is not a String, including Nothing or DBNull, lands here and
					' produces an equality test.
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				End If
			Next
			If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scCommand.Parameters.AddRange(aspParams)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim dt As New clsDtSMSalesInvoice()
					daAdapter.Fill(dt)
					Return dt
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Returns all SMSalesInvoice rows matching the 'LIKE' search criteria ordered by the sort parameter</summary>
	''' <returns>clsDbSMSalesInvoice.clsDtSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbSMSalesInvoice.clsDtSMSalesInvoice
		' Combines the type-dependent LIKE or equality filter of GetDataTableLike with a checked
		' sort placed after the WHERE clause.
		Try
			Dim strSQL As String
			Dim lstWhere As New System.Collections.Generic.List(Of String)
			Dim spParam As SqlParameter

			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]"
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' The operator is decided per parameter, so string and non-string conditions can
				' be mixed in one call and are all joined with AND.
				If TypeOf spParam.Value Is String Then
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
				Else
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				End If
			Next
			If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
			strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scCommand.Parameters.AddRange(aspParams)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim dt As New clsDtSMSalesInvoice()
					daAdapter.Fill(dt)
					Return dt
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Returns the SMSalesInvoice with the given SalesInvoiceID as a strongly-typed DataTable</summary>
	''' <returns>clsDbSMSalesInvoice.clsDtSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSalesInvoiceID As Integer) As clsDbSMSalesInvoice.clsDtSMSalesInvoice
		' Returns the invoice with this ID inside a table rather than as a row. An unknown ID
		' therefore gives an empty table instead of Nothing.
		Try
			Dim strSQL As String = _
			 "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]" & _
				" WHERE [SalesInvoiceID] = @SalesInvoiceID"

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim dt As New clsDtSMSalesInvoice()
					daAdapter.Fill(dt)
					Return dt
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Returns the SMSalesInvoice with the given SalesInvoiceID as a strongly-typed DataTable ordered by the parameter</summary>
	''' <returns>clsDbSMSalesInvoice.clsDtSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSalesInvoiceID As Integer) As clsDbSMSalesInvoice.clsDtSMSalesInvoice
		' Same lookup by ID with the checked sort appended after the fixed WHERE clause.
		Try
			Dim strSQL As String = _
			 "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]" & _
				" WHERE [SalesInvoiceID] = @SalesInvoiceID" & _
				 " ORDER BY " & CheckedOrderBy(strOrderBy)

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				' The key goes in as a parameter, while the sort text is part of the SQL string,
				' which is why only the sort needs CheckedOrderBy.
				scCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim dt As New clsDtSMSalesInvoice()
					daAdapter.Fill(dt)
					Return dt
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function


#End Region ' SELECT (Fetch)

#Region "SELECT (Fill)"

	''' <summary>Fills a strongly-typed DataSet with all SMSalesInvoice rows</summary>
	''' <returns>clsDsSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSMSalesInvoice
		' Fills a typed data set instead of a table, reading all rows without a filter.
		Try
			Dim strSQL As String = _
			 "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]"

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim ds As New clsDsSMSalesInvoice()
					' Fill with a table name writes the rows into the data set's table named
					' SalesInvoice, adding one if the data set has none. Callers should read the
					' results from that name.
					daAdapter.Fill(ds, "SalesInvoice")
					Return ds
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Fills a strongly-typed DataSet with all SMSalesInvoice rows ordered by the parameter</summary>
	''' <returns>clsDsSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSMSalesInvoice
		' Data set counterpart of GetDataTableSort; the sort text is checked before the command is
		' built.
		Try
			Dim strSQL As String = _
			 "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]" & _
			   " ORDER BY " & CheckedOrderBy(strOrderBy)

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim ds As New clsDsSMSalesInvoice()
					daAdapter.Fill(ds, "SalesInvoice")
					Return ds
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Fills a strongly-typed DataSet with all SMSalesInvoice rows matching the search criteria</summary>
	''' <returns>clsDsSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
		' Data set counterpart of the equality-filtered GetDataTable, with the WHERE clause built
		' the same way from parameter names.
		Try
			Dim strSQL As String
			Dim lstWhere As New System.Collections.Generic.List(Of String)
			Dim spParam As SqlParameter

			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]"
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' For example, a parameter named @InvoiceDate adds [InvoiceDate] = @InvoiceDate.
				' Repeated names would each add their own condition.
				lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
			Next
			If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scCommand.Parameters.AddRange(aspParams)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim ds As New clsDsSMSalesInvoice()
					daAdapter.Fill(ds, "SalesInvoice")
					Return ds
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

	''' <summary>Fills a strongly-typed DataSet with all SMSalesInvoice rows matching the search criteria ordered by the sort parameter</summary>
	''' <returns>clsDsSMSalesInvoice containing data</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
		' Data set version of the filtered, sorted query: the WHERE clause from parameter names,
		' then the checked ORDER BY.
		Try
			Dim strSQL As String
			Dim lstWhere As New System.Collections.Generic.List(Of String)
			Dim spParam As SqlParameter

			strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn]" & _
			  " FROM [SalesInvoice]"
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
			Next
			If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
			' The sort is checked only after the WHERE text is complete, so a bad parameter name
			' is reported before a bad sort clause.
			strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scCommand.Parameters.AddRange(aspParams)

				Using daAdapter As New SqlDataAdapter(scCommand)
					Dim ds As New clsDsSMSalesInvoice()
					daAdapter.Fill(ds, "SalesInvoice")
					Return ds
				End Using
			End Using
		Catch thrExc As System.Threading.ThreadAbortException
			Throw
		Catch excError As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & excError.Message, excError)
		End Try
	End Function

#End Region ' SELECT (Fill)

	''' <summary>Allows only column names, brackets, dots, commas and sort keywords in an ORDER BY clause</summary>
	Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
		' Null or empty input gives a valid ORDER BY that leaves the row order undefined.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		' The pattern allows only column names, plain or in square brackets and joined by dots,
		' each optionally followed by ASC or DESC, separated by commas.
		' "[InvoiceDate] DESC, [Name]" passes, while anything with a semicolon, quote, parenthesis,
		' hyphen or a further word is rejected, so function calls, expressions and other
		' statements cannot be used as sort keys.
		If Not IsColumnList(strOrderBy) Then
			' Thrown inside the calling method's Try, so callers see this message as the
			' InnerException of that method's ApplicationException.
			Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
		End If
		' An accepted clause is returned unchanged and concatenated into the SQL text as it is.
		Return strOrderBy
	End Function

End Class
