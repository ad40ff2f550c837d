' Reads rows of the SalesInvoice table into the typed table and row classes, opening a new SQL
' Server connection for each call. The GetDataRow methods keep only the first row returned, or
' Nothing, while the GetDataTable methods return every matching row. Filters come either from an
' integer SalesInvoiceID or from SqlParameter objects whose names, with the '@' removed, are used
' as column names. The Like variants compare string values with LIKE, and the Sort variants append
' caller text after ORDER BY. Any failure other than a thread abort is rethrown as an
' ApplicationException that names the table and carries the original error as its InnerException.
Imports System.Data.SqlClient
Imports System.Threading

Partial Friend NotInheritable Class clsDbSMSalesInvoice

#Region "Data Row Retrieval Methods"
	''' <summary>
	''' Runs the unfiltered SELECT and keeps whichever row the server returns first; with no ORDER
	''' BY that row is not guaranteed to be the same from one call to the next.
	''' </summary>
	Friend Shared Function GetDataRow() As clsDrSMSalesInvoice

		' Stays Nothing when the query returns no rows, so callers must test for Nothing before
		' using the result.
		Dim drData As clsDrSMSalesInvoice = Nothing
		Try
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					Using daDB As New SqlDataAdapter(cmdDB)
						Using dtData As New clsDtSMSalesInvoice()
							daDB.Fill(dtData)
							' Only the first row is converted to the typed row; any further rows
							' are dropped along with the table.
							If (dtData.Rows.Count > 0) Then
								drData = dtData.Rows(0)
							End If
						End Using
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			' A thread abort is rethrown unchanged so the general handler below does not wrap it
			' in an ApplicationException.
			Throw

		Catch ex As Exception
			' The original exception becomes the InnerException, and its message is appended after
			' the table name for logging.
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return drData
	End Function

	''' <summary>
	''' Builds an AND-joined equality filter from the parameters, so every parameter name must match
	''' a column of SalesInvoice, and only the first matching row is returned.
	''' </summary>
	Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrSMSalesInvoice

		Dim drData As clsDrSMSalesInvoice = Nothing
		Try
			Dim colQueryValues As New Generic.List(Of String)
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			' The parameter names are checked before any connection is opened, so a bad name fails
			' fast; that ApplicationException is itself caught below and wrapped a second time.
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If

				' For example, "@CustomerID" becomes "[CustomerID] = @CustomerID". Trim removes
				' '@' from both ends of the name, and the value itself is never placed in the SQL
				' text.
				colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
			Next
			' With no parameters there is no WHERE clause, and the call behaves like the
			' parameterless GetDataRow.
			If colQueryValues.Count > 0 Then
				' For example, @CustomerID and @StatusID give " WHERE [CustomerID] = @CustomerID
				' AND [StatusID] = @StatusID".
				strSQL += " WHERE " & Join(colQueryValues.ToArray, " AND ")
			End If
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					' The same parameter objects that named the columns now supply the values, so
					' the placeholders in the WHERE text and the command's parameters always
					' match.
					cmdDB.Parameters.AddRange(aspParams)
					Using daDB As New SqlDataAdapter(cmdDB)
						Using dtData As New clsDtSMSalesInvoice()
							daDB.Fill(dtData)
							If (dtData.Rows.Count > 0) Then
								drData = dtData.Rows(0)
							End If
						End Using
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return drData
	End Function

	''' <summary>
	''' Works like the parameter filter of GetDataRow, but string values are compared with LIKE so
	''' callers can include % or _ wildcards; only the first match is returned.
	''' </summary>
	Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrSMSalesInvoice

		Dim drData As clsDrSMSalesInvoice = Nothing
		Try
			Dim colQueryValues As New Generic.List(Of String)
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If

				' Only a String Value chooses LIKE, so a parameter whose Value is Nothing, DBNull
				' or a number still uses "=". A string without wildcards matches much like
				' equality.
				If TypeOf spParam.Value Is String Then
					colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next
			If colQueryValues.Count > 0 Then
				strSQL += " WHERE " & Join(colQueryValues.ToArray, " AND ")
			End If
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					cmdDB.Parameters.AddRange(aspParams)
					Using daDB As New SqlDataAdapter(cmdDB)
						Using dtData As New clsDtSMSalesInvoice()
							daDB.Fill(dtData)
							If (dtData.Rows.Count > 0) Then
								drData = dtData.Rows(0)
							End If
						End Using
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			' The message names GetDataRow, the same text the other row overloads use.
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return drData
	End Function

	''' <summary>
	''' Looks up a single invoice by its key; if nothing matches, the result is Nothing instead of
	''' an error.
	''' </summary>
	Friend Shared Function GetDataRow(intSalesInvoiceID As Integer) As clsDrSMSalesInvoice

		Dim drData As clsDrSMSalesInvoice = Nothing
		Try
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					' AddWithValue infers the SQL type from the Integer argument, so the parameter
					' is sent as an int.
					cmdDB.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
					Using daDB As New SqlDataAdapter(cmdDB)
						Using dtData As New clsDtSMSalesInvoice()
							daDB.Fill(dtData)
							If (dtData.Rows.Count > 0) Then
								drData = dtData.Rows(0)
							End If
						End Using
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return drData
	End Function
#End Region

#Region "Data Table Retrieval Methods"
	''' <summary>
	''' Loads every row of SalesInvoice, unfiltered and unsorted, into a new typed table owned by
	''' the caller.
	''' </summary>
	Friend Shared Function GetDataTable() As clsDtSMSalesInvoice

		' This is left unassigned on failure, but every failure path throws, so Return runs only
		' after Fill has succeeded.
		Dim dtData As clsDtSMSalesInvoice
		Try
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					Using daDB As New SqlDataAdapter(cmdDB)
						' The table is created outside any Using block because it is returned to
						' the caller, unlike in the row methods where it is disposed.
						dtData = New clsDtSMSalesInvoice()
						daDB.Fill(dtData)
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return dtData
	End Function

	''' <summary>
	''' Loads every row, ordered by strOrderBy, which is used as raw SQL and so must be a valid
	''' ORDER BY list such as "[InvoiceDate] DESC, [SalesInvoiceID]".
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtSMSalesInvoice

		Dim dtData As clsDtSMSalesInvoice
		Try
			' An empty strOrderBy leaves a bare ORDER BY, which the server rejects; the error then
			' surfaces as an ApplicationException.
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] ORDER BY " & strOrderBy
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					Using daDB As New SqlDataAdapter(cmdDB)
						dtData = New clsDtSMSalesInvoice()
						daDB.Fill(dtData)
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return dtData
	End Function

	''' <summary>
	''' Returns every row that matches all of the equality filters; with no parameters it returns
	''' the whole table, like the parameterless overload.
	''' </summary>
	Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtSMSalesInvoice

		Dim dtData As clsDtSMSalesInvoice
		Try
			Dim colQueryValues As New Generic.List(Of String)
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If

				' The column name is taken from the parameter name, so "@StatusID" filters on
				' [StatusID]; a name that is not a column makes the server raise an error, which
				' is then wrapped.
				colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
			Next
			If colQueryValues.Count > 0 Then
				strSQL += " WHERE " & Join(colQueryValues.ToArray, " AND ")
			End If
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					cmdDB.Parameters.AddRange(aspParams)
					Using daDB As New SqlDataAdapter(cmdDB)
						dtData = New clsDtSMSalesInvoice()
						daDB.Fill(dtData)
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return dtData
	End Function

	''' <summary>
	''' Uses the same equality filter as GetDataTable(ParamArray), then adds the caller's ORDER BY
	''' text. strOrderBy comes first because a ParamArray must be the last parameter.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtSMSalesInvoice

		Dim dtData As clsDtSMSalesInvoice
		Try
			Dim colQueryValues As New Generic.List(Of String)
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If

				colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
			Next
			If colQueryValues.Count > 0 Then
				strSQL += " WHERE " & Join(colQueryValues.ToArray, " AND ")
			End If
			' The ORDER BY must come after the WHERE text, because SQL requires that clause order.
			strSQL += " ORDER BY " & strOrderBy
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					cmdDB.Parameters.AddRange(aspParams)
					Using daDB As New SqlDataAdapter(cmdDB)
						dtData = New clsDtSMSalesInvoice()
						daDB.Fill(dtData)
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return dtData
	End Function

	Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtSMSalesInvoice

		Dim dtData As clsDtSMSalesInvoice
		Try
			Dim colQueryValues As New Generic.List(Of String)
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If

				' The choice of operator depends on the value's runtime type, not on the
				' parameter's declared SqlDbType, so a string passed for a numeric column still
				' uses LIKE.
				If TypeOf spParam.Value Is String Then
					colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next
			If colQueryValues.Count > 0 Then
				' All conditions are joined with AND, so each one must hold for a row to be
				' included.
				strSQL += " WHERE " & Join(colQueryValues.ToArray, " AND ")
			End If
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					cmdDB.Parameters.AddRange(aspParams)
					Using daDB As New SqlDataAdapter(cmdDB)
						dtData = New clsDtSMSalesInvoice()
						daDB.Fill(dtData)
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return dtData
	End Function

	''' <summary>
	''' Combines the LIKE filter with caller-supplied ordering; the result is the same as
	''' GetDataTableLike, sorted by strOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtSMSalesInvoice

		Dim dtData As clsDtSMSalesInvoice
		Try
			Dim colQueryValues As New Generic.List(Of String)
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If

				If TypeOf spParam.Value Is String Then
					colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					colQueryValues.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next
			If colQueryValues.Count > 0 Then
				strSQL += " WHERE " & Join(colQueryValues.ToArray, " AND ")
			End If
			' This is appended even when there is no WHERE clause, which gives "FROM
			' [SalesInvoice] ORDER BY …" over the whole table.
			strSQL += " ORDER BY " & strOrderBy
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					cmdDB.Parameters.AddRange(aspParams)
					Using daDB As New SqlDataAdapter(cmdDB)
						dtData = New clsDtSMSalesInvoice()
						daDB.Fill(dtData)
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return dtData
	End Function


	''' <summary>
	''' Returns a table instead of a row for a key lookup, so an empty table, not Nothing, means no
	''' invoice has that ID.
	''' </summary>
	Friend Shared Function GetDataTable(intSalesInvoiceID As Integer) As clsDtSMSalesInvoice

		Dim dtData As clsDtSMSalesInvoice
		Try
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					cmdDB.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
					Using daDB As New SqlDataAdapter(cmdDB)
						dtData = New clsDtSMSalesInvoice()
						daDB.Fill(dtData)
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		Return dtData
	End Function

	''' <summary>
	''' Filters on the invoice key and sorts the result by strOrderBy. The sort text is inserted
	''' directly after ORDER BY, so it must be valid SQL.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, intSalesInvoiceID As Integer) As clsDtSMSalesInvoice

		Dim dtData As clsDtSMSalesInvoice
		Try
			Dim strSQL As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID ORDER BY " & strOrderBy
			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()
				Using cmdDB As New SqlCommand(strSQL, cnDB)
					' Only the ID is passed as a parameter; the sort text is already part of the
					' command string.
					cmdDB.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)
					Using daDB As New SqlDataAdapter(cmdDB)
						dtData = New clsDtSMSalesInvoice()
						daDB.Fill(dtData)
					End Using
				End Using
				cnDB.Close()
			End Using
		Catch tae As ThreadAbortException

			Throw

		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataTable: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)
		End Try
		' The caller owns the returned table and is responsible for disposing it.
		Return dtData
	End Function
#End Region

End Class 'clsDbSMSalesInvoice
