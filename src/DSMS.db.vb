Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSalesInvoice
	''' <summary>Returns the data set filled with rows from table "SalesInvoice" whose data matches the aspParams</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
		Try
			Dim lstrWhereClauses As New List(Of String)
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			' Each parameter name doubles as the column name, so the parameter set must use
			' the exact column names of SalesInvoice. For example "@CustomerID" yields
			' "[CustomerID] = @CustomerID". Several parameters are joined with AND, so a row
			' must match every one.
			For Each spParam As SqlParameter In aspParams
				' This throw sits inside the Try, so the caller receives it wrapped in the
				' ApplicationException built by the general handler below, not as a bare
				' exception.
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' String values are compared with LIKE, so the caller supplies any wildcards.
				' "ABC%" matches names starting with ABC, while "ABC" with no wildcard behaves
				' as equality except for the characters _ and [ ]. A Nothing or DBNull value
				' is not a String, so it gets "=". Compared that way, NULL matches no rows
				' under the default ANSI_NULLS setting.
				If TypeOf spParam.Value Is String Then
					' Trim removes '@' from both ends of the name, so only the bare column
					' name goes inside the brackets.
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] = " & spParam.ParameterName)
				End If
			Next

			' With no parameters the WHERE is left off and every row of SalesInvoice is
			' returned.
			If lstrWhereClauses.Count > 0 Then
				lstrSql = lstrSql & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
			End If

			' Create the command and parameters
			Using scmCommand As New SqlCommand(lstrSql, scConnection, stTransaction)
				' A SqlParameter can belong to only one command's collection at a time.
				' Passing a parameter that another live command still holds makes AddRange
				' throw, and that error arrives wrapped by the handler below.
				scmCommand.Parameters.AddRange(aspParams)

				'Create the data adapter and dataset
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					' The result is created only here, just before the fill. A failure before
					' this point never returns a partly built dataset; it surfaces as the
					' wrapped exception.
					GetDataSetLike = New clsDsSMSalesInvoice

					' Fill the data set
					sdaDataAdapter.Fill(CType(GetDataSetLike, DataSet), "SalesInvoice")

				End Using
			End Using

			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			' This is kept ahead of the general handler so a thread abort propagates as itself
			' rather than being wrapped in ApplicationException.
			Throw
		Catch ex As Exception
			' Something unexpected went wrong.  Throw a new exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Function

	''' <summary>Returns the data set filled and sorted with rows from table "SalesInvoice" whose data matches the aspParams</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
		Try
			Dim lstrWhereClauses As New List(Of String)
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				If TypeOf spParam.Value Is String Then
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] = " & spParam.ParameterName)
				End If
			Next

			If lstrWhereClauses.Count > 0 Then
				lstrSql = lstrSql & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
			End If

			' Only a plain column list such as "[InvoiceDate] DESC, [Name]" is appended after
			' ORDER BY; anything else is rejected. The ArgumentException is caught by the
			' handler below and reaches the caller wrapped in ApplicationException.
			If strOrderBy IsNot Nothing AndAlso Not IsColumnList(strOrderBy) Then
				Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
			End If
			' The sort is appended after the WHERE clause because SQL requires ORDER BY to
			' come last.
			If Not String.IsNullOrEmpty(strOrderBy) Then
				lstrSql &= " ORDER BY " & strOrderBy
			End If

			' Create the command and parameters
			Using scmCommand As New SqlCommand(lstrSql, scConnection, stTransaction)
				' The command carries the caller's transaction. SqlCommand refuses to run on a
				' connection that has a pending local transaction unless that transaction is
				' set on the command.
				scmCommand.Parameters.AddRange(aspParams)

				'Create the data adapter and dataset
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					' The adapter opens the caller's connection if it is closed and closes it
					' again afterwards. An already open connection is left open, so the caller
					' keeps ownership of it.
					GetDataSetLikeSort = New clsDsSMSalesInvoice

					' Fill the data set
					sdaDataAdapter.Fill(CType(GetDataSetLikeSort, DataSet), "SalesInvoice")

				End Using
			End Using

			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			' Something unexpected went wrong.  Throw a new exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Function

#Region " GetDataSet "
	''' <summary>Returns a data set filled with rows from table "SalesInvoice" with matching keys</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
	ByVal intSalesInvoiceID As Int32) As clsDsSMSalesInvoice
		Try
			' Define the sql command to retrieve the requested rows
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] " _
			& "WHERE [SalesInvoiceID] = @SalesInvoiceID"

			' Create the command and set its parameters
			Using scmCommand As New SqlCommand(lstrSql, scConnection, stTransaction)
				' AddWithValue infers the SQL type from the Int32 argument.
				scmCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

				' Create the data adapter and data set
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					' If no row has this SalesInvoiceID, the returned dataset holds an empty
					' SalesInvoice table, not Nothing.
					GetDataSet = New clsDsSMSalesInvoice

					' Fill the data set
					sdaDataAdapter.Fill(CType(GetDataSet, DataSet), "SalesInvoice")

				End Using
			End Using

			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			' Something unexpected went wrong.  Throw a new exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Function
#End Region

#Region " GetRecord "
	''' <summary>Returns a single row from table "SalesInvoice" in a strongly typed data set with columns matching the primary key values</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
	ByVal intSalesInvoiceID As Int32) As clsDsSMSalesInvoice
		Try
			' Define the sql command to get the table record
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] " _
			& "WHERE [SalesInvoiceID] = @SalesInvoiceID"

			' Create the command and set its parameters
			Using scmCommand As New SqlCommand(lstrSql, scConnection, stTransaction)
				' This query is identical to GetDataSet; both look up rows by SalesInvoiceID
				' alone.
				scmCommand.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

				' Create the data adapter and the data set
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					GetRecord = New clsDsSMSalesInvoice

					' Fill the data set
					sdaDataAdapter.Fill(CType(GetRecord, DataSet), "SalesInvoice")

				End Using
			End Using

			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			' The wrapped message names the method and table, and the original exception is
			' kept as InnerException.
			Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Function
#End Region

#Region " GetRecord From Params"
	''' <summary>Returns a typed dataset containing table "SalesInvoice" whose data matches the aspParams</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
		Try
			' Define the sql command to get the table record
			Dim lstrWhereClauses As New List(Of String)
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			' Unlike the Like variants, every parameter here is compared with "=", including
			' strings. A value such as "ABC%" only matches that literal text.
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' The parameter name, minus its '@', must be a column of SalesInvoice; an
				' unknown name fails at the server and is reported through the handler below.
				lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] = " & spParam.ParameterName)
			Next
			If lstrWhereClauses.Count > 0 Then
				lstrSql = lstrSql & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
			End If

			' Create the command and set its parameters
			Using scmCommand As New SqlCommand(lstrSql, scConnection, stTransaction)
				scmCommand.Parameters.AddRange(aspParams)

				' Create the data adapter and data set
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					' Rows are filled into the table named "SalesInvoice"; the adapter creates
					' that table if the dataset has none.
					GetRecord = New clsDsSMSalesInvoice

					' Fill the data set
					sdaDataAdapter.Fill(CType(GetRecord, DataSet), "SalesInvoice")

				End Using
			End Using

		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Function
#End Region

#Region " GetRecordLike "
	''' <summary>Returns a typed dataset containing table "SalesInvoice" whose data matches the aspParams</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
		Try
			' Define the sql command to get the table record
			Dim lstrWhereClauses As New List(Of String)
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			' This is the same rule as GetDataSetLike: strings use LIKE with caller-supplied
			' wildcards, and all other values use "=".
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				If TypeOf spParam.Value Is String Then
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] = " & spParam.ParameterName)
				End If
			Next
			If lstrWhereClauses.Count > 0 Then
				lstrSql = lstrSql & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
			End If

			' Create the command and set its parameters
			Using scmCommand As New SqlCommand(lstrSql, scConnection, stTransaction)
				scmCommand.Parameters.AddRange(aspParams)

				' Create the data adapter and data set
				Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
					GetRecordLike = New clsDsSMSalesInvoice

					' Fill the data set
					sdaDataAdapter.Fill(CType(GetRecordLike, DataSet), "SalesInvoice")

				End Using
			End Using

		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Function
#End Region

#Region " Fill "
	''' <summary>The Fill method fills the provided dataset with all rows from table "SalesInvoice".</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet)
		' Fill appends to whatever the caller's dataset already holds. Rows already in the
		' SalesInvoice table are refreshed by key only when that table has a primary key;
		' otherwise they are added again.
		Try
			' Define the sql command to get all table rows.
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			' Create the data connection
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				' This overload owns its connection. It is built from
				' g_strConnectionStringBrivoRix and runs outside any caller transaction.
				scConnection.Open()

				' Create the data command
				Using scmCommand As New SqlCommand(lstrSql, scConnection)

					'Create the data adapter
					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

						' Fill the data set
						sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
					End Using
				End Using
				' Dispose at End Using would also close the connection, including when Fill
				' throws.
				scConnection.Close()
			End Using

			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			' The connection-owning overloads all report as "Fill" in the wrapped message,
			' whichever overload failed.
			Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Sub
#End Region

#Region " FillSort "
	''' <summary>The FillSort  method fills the provided dataset with all rows from table "SalesInvoice".</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
		Try
			' The sort text is checked before anything else, so a rejected expression never
			' opens a connection.
			If strOrderBy IsNot Nothing AndAlso Not IsColumnList(strOrderBy) Then
				Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
			End If
			' Define the sql command to get all table rows.
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"
			If Not String.IsNullOrEmpty(strOrderBy) Then
				lstrSql &= " ORDER BY " & strOrderBy
			End If
			' Create the data connection
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				' The command has no parameters; the whole table is read in the requested
				' order.
				scConnection.Open()
				' Create the data command
				Using scmCommand As New SqlCommand(lstrSql, scConnection)
					'Create the data adapter
					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						' Fill the data set
						sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
					End Using
				End Using
				scConnection.Close()
			End Using
			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Sub
#End Region

#Region " Fill From Params"
	''' <summary>Fills the provided dataset with table "SalesInvoice" whose data matches the aspParams</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		Try
			' The WHERE clauses are built before the connection is opened, so a badly named
			' parameter fails without a round trip to the server.
			Dim lstrWhereClauses As New List(Of String)
			' Define the sql command to get all table rows.
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'setup the where clauses
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' Every parameter uses "=" here, including strings; use FillLike for pattern
				' matching.
				lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] = " & spParam.ParameterName)
			Next
			If lstrWhereClauses.Count > 0 Then
				lstrSql = lstrSql & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
			End If
			' Create the data connection
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()
				' Create the data command
				Using scmCommand As New SqlCommand(lstrSql, scConnection)
					' The parameters keep their caller-set types and values; their names must
					' match the placeholders written into the WHERE clause above.
					scmCommand.Parameters.AddRange(aspParams)
					'Create the data adapter
					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						' Fill the data set
						sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
					End Using
				End Using
				scConnection.Close()
			End Using
			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Sub
#End Region

#Region " FillSort From Params"
	''' <summary>Fills and sorts the provided dataset with table "SalesInvoice" whose data matches the aspParams</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Try
			Dim lstrWhereClauses As New List(Of String)
			' Define the sql command to get all table rows.
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'setup the where clauses
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] = " & spParam.ParameterName)
			Next
			If lstrWhereClauses.Count > 0 Then
				lstrSql = lstrSql & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
			End If
			' The check runs after the WHERE clause is built but before the connection opens,
			' so a rejected sort costs no server call.
			If strOrderBy IsNot Nothing AndAlso Not IsColumnList(strOrderBy) Then
				Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
			End If
			' The sort text follows the WHERE clause; a missing parameter list just leaves the
			' ORDER BY directly after FROM.
			If Not String.IsNullOrEmpty(strOrderBy) Then
				lstrSql = lstrSql & " ORDER BY " & strOrderBy
			End If
			' Create the data connection
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()
				' Create the data command
				Using scmCommand As New SqlCommand(lstrSql, scConnection)
					scmCommand.Parameters.AddRange(aspParams)
					'Create the data adapter
					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						' Fill the data set
						sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
					End Using
				End Using
				scConnection.Close()
			End Using
			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Sub
#End Region

#Region " FillLike From Params"
	''' <summary>Fills the provided dataset with table "SalesInvoice" whose data matches the aspParams</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		Try
			Dim lstrWhereClauses As New List(Of String)
			' Define the sql command to get all table rows.
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'setup the where clauses
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' String values use LIKE, so the caller must include wildcards such as % to
				' get partial matches.
				If TypeOf spParam.Value Is String Then
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] = " & spParam.ParameterName)
				End If
			Next
			If lstrWhereClauses.Count > 0 Then
				lstrSql = lstrSql & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
			End If
			' Create the data connection
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()
				' Create the data command
				Using scmCommand As New SqlCommand(lstrSql, scConnection)
					' These parameter objects join this command's collection for the duration
					' of the call.
					scmCommand.Parameters.AddRange(aspParams)
					'Create the data adapter
					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						' Fill the data set
						sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
					End Using
				End Using
				scConnection.Close()
			End Using
			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Sub
#End Region

#Region " FillLikeSort From Params"
	''' <summary>Fills the provided dataset with table "SalesInvoice" whose data matches the aspParams</summary>
	''' <date> 09 Jun 2009 9:43 AM</date>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Try
			Dim lstrWhereClauses As New List(Of String)
			' Define the sql command to get all table rows.
			Dim lstrSql As String = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], " _
			& "[InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], " _
			& "[OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], " _
			& "[PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], " _
			& "[ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], " _
			& "[PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

			'setup the where clauses
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' Strings use LIKE and other values use "=", as in FillLike. The sort text
				' must pass the check below before the connection opens.
				If TypeOf spParam.Value Is String Then
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim(CType("@", Char)) & "] = " & spParam.ParameterName)
				End If
			Next
			If lstrWhereClauses.Count > 0 Then
				lstrSql = lstrSql & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
			End If
			If strOrderBy IsNot Nothing AndAlso Not IsColumnList(strOrderBy) Then
				Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
			End If
			If Not String.IsNullOrEmpty(strOrderBy) Then
				lstrSql = lstrSql & " ORDER BY " & strOrderBy
			End If
			' Create the data connection
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				' The connection is opened only after the SQL text is complete and validated.
				scConnection.Open()
				' Create the data command
				Using scmCommand As New SqlCommand(lstrSql, scConnection)
					scmCommand.Parameters.AddRange(aspParams)
					'Create the data adapter
					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						' Fill the data set
						sdaDataAdapter.Fill(dsDataSet, "SalesInvoice")
					End Using
				End Using
				scConnection.Close()
			End Using
			' Handle any errors that may have occurred.
		Catch be As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " _
			 & ex.Message, ex)
		End Try
	End Sub
#End Region

End Class
