Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMCustomer

#Region " Update Data "

	''' Summary
	''' Updates a record in the Customer table.
	''' 
	''' Parameters
	''' scConnection: An open SqlConnection object that is to be used to update a record in the Customer table.
	''' drRow: The clsDrSMCustomer containing the data to be updated in the Customer table.
	''' 
	''' Remarks
	''' Failure to open the SqlConnection before calling the Update method or passing in a closed SqlConnection will generate a SqlException error.
	''' 
	''' Throws
	''' SqlException: scConnection is closed, the Update statement failed.
	''' ApplicationException: Other errors occurred
	Friend Shared Sub Update(ByVal scConnection As  _
	 SqlConnection, ByVal drRow As clsDbSMCustomer.clsDrSMCustomer)

		' The row is matched on CustomerID alone and the affected-row count is not checked, so an
		' unknown CustomerID updates nothing and raises no error. Every column in the SET list,
		' CreatedOn and CreatedBy included, is overwritten with whatever the row holds.
		Dim strSQL As String
		Try
			' Define the UPDATE SQL statement.
			strSQL = "UPDATE [Customer] SET" & _
			  " [Name] = @Name, [CustomerTypeID] = @CustomerTypeID," & _
			  " [UpdatedOn] = @UpdatedOn, [UpdatedBy] = @UpdatedBy," & _
			  " [CreatedOn] = @CreatedOn, [CreatedBy] = @CreatedBy," & _
			  " [Version] = @Version, [System] = @System," & _
			  " [ExternalReference] = @ExternalReference, [CurrencyID] = @CurrencyID," & _
			  " [TaxCodeID] = @TaxCodeID, [PaymentTermsID] = @PaymentTermsID," & _
			  " [EDIFileFormat] = @EDIFileFormat, [EDIReference] = @EDIReference," & _
			  " [EDIEMail] = @EDIEMail, [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix" & _
			  " WHERE [CustomerID] = @CustomerID"

			' Create a new Command object.
			Using cmdUpdate As New SqlCommand(strSQL, scConnection)
				' Add Parameters to the Command object
				cmdUpdate.Parameters.Add("@CustomerID", _
				 SqlDbType.Int).Value = drRow("CustomerID")
				' Row values are passed as they stand, so a DBNull in the row writes NULL to that
				' column.
				cmdUpdate.Parameters.Add("@Name", _
				 SqlDbType.NVarChar).Value = drRow("Name")
				cmdUpdate.Parameters.Add("@CustomerTypeID", _
				 SqlDbType.Int).Value = drRow("CustomerTypeID")
				cmdUpdate.Parameters.Add("@UpdatedOn", _
				 SqlDbType.DateTime).Value = drRow("UpdatedOn")
				cmdUpdate.Parameters.Add("@UpdatedBy", _
				 SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				cmdUpdate.Parameters.Add("@CreatedOn", _
				 SqlDbType.DateTime).Value = drRow("CreatedOn")
				cmdUpdate.Parameters.Add("@CreatedBy", _
				 SqlDbType.NVarChar).Value = drRow("CreatedBy")
				cmdUpdate.Parameters.Add("@Version", _
				 SqlDbType.Int).Value = drRow("Version")
				cmdUpdate.Parameters.Add("@System", _
				 SqlDbType.TinyInt).Value = drRow("System")
				cmdUpdate.Parameters.Add("@ExternalReference", _
				 SqlDbType.NVarChar).Value = drRow("ExternalReference")
				cmdUpdate.Parameters.Add("@CurrencyID", _
				 SqlDbType.Int).Value = drRow("CurrencyID")
				cmdUpdate.Parameters.Add("@TaxCodeID", _
				 SqlDbType.Int).Value = drRow("TaxCodeID")
				cmdUpdate.Parameters.Add("@PaymentTermsID", _
				 SqlDbType.Int).Value = drRow("PaymentTermsID")
				cmdUpdate.Parameters.Add("@EDIFileFormat", _
				 SqlDbType.Int).Value = drRow("EDIFileFormat")
				cmdUpdate.Parameters.Add("@EDIReference", _
				 SqlDbType.NVarChar).Value = drRow("EDIReference")
				cmdUpdate.Parameters.Add("@EDIEMail", _
				 SqlDbType.NVarChar).Value = drRow("EDIEMail")
				cmdUpdate.Parameters.Add("@EDISubjectHeaderSuffix", _
				 SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")

				' Perform the update.
				cmdUpdate.ExecuteNonQuery()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			' A thread abort is rethrown as it stands so that it is not turned into
			' ApplicationException.
			Throw

		Catch theException As Exception
			' Every failure other than a thread abort, a SqlException included, reaches the caller
			' as ApplicationException. The original exception is kept as InnerException and its
			' message is appended to this one.
			Throw New ApplicationException( _
			 "clsDbSMCustomer.Update: Error updating record in table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

	End Sub

	''' Summary
	''' Updates a record in the Customer table.
	''' 
	''' Parameters
	''' scConnection: An open SqlConnection object that is to be used to update a record in the Customer table.
	''' intCustomerID: The CustomerID of the record to be updated in the Customer table.
	''' aspParams: An array of SqlParameters containing the parameters and values to be updated in the Customer table.
	''' 
	''' Remarks
	''' Failure to open the SqlConnection before calling the Update method or passing in a closed SqlConnection will generate a SqlException error.
	''' 
	''' Throws
	''' SqlException: scConnection is closed, the Update statement failed.
	''' ApplicationException: Other errors occurred
	Friend Shared Sub Update(ByVal scConnection As  _
	 SqlConnection, ByVal intCustomerID As  _
	 Integer, ByVal ParamArray aspParams() As SqlParameter)

		Dim strSQL As String
		' Declare a List to hold the SET items for the UPDATE statement
		Dim listSetItems As New List(Of String)

		Try
			' Define the UPDATE SQL statement.
			' Dynamically generate the list of SET data items to be updated
			For Each spParam As SqlParameter In aspParams
				' The column name is taken from the parameter name by stripping the leading "@",
				' so each parameter must be named exactly after a Customer column. For example,
				' "@EDIEMail" becomes "[EDIEMail] = @EDIEMail".
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException( _
					 "Parameter name missing leading '@'. Parameter: " & _
					 spParam.ParameterName)
				End If
				listSetItems.Add("[" & _
				 spParam.ParameterName.TrimStart(New Char() {"@"c}) & _
				 "] = " & spParam.ParameterName)
			Next
			' With an empty parameter array the SET list is empty, so the server rejects the
			' statement and the failure surfaces as ApplicationException.
			strSQL = "UPDATE [Customer]" & _
			 " SET " & String.Join(", ", listSetItems.ToArray) & _
			 " WHERE [CustomerID] = @CustomerID"

			' Create a new Command object.
			Using cmdUpdate As New SqlCommand(strSQL, scConnection)
				' Add Parameters to the Command object
				cmdUpdate.Parameters.Add("@CustomerID", SqlDbType.Int).Value = _
				 intCustomerID
				' The caller's own SqlParameter objects are attached here. None may be named
				' "@CustomerID", because that name is already added above and a duplicate name
				' makes the command fail. A SqlParameter can belong to only one command's
				' collection at a time.
				cmdUpdate.Parameters.AddRange(aspParams)

				' Perform the update.
				cmdUpdate.ExecuteNonQuery()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.Update: Error updating record in table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

	End Sub

	''' Summary
	''' Updates a record in the Customer table.
	''' 
	''' Parameters
	''' scConnection: An open SqlConnection object that is to be used to update a record in the Customer table.
	''' stTransaction: A SqlTransaction object that represents the transaction that will be used to update a record in the Customer table.
	''' intCustomerID: The CustomerID of the record to be updated in the Customer table.
	''' strName: The Name of the record to be updated in the Customer table.
	''' intCustomerTypeID: The CustomerTypeID of the record to be updated in the Customer table.
	''' dtUpdatedOn: The UpdatedOn of the record to be updated in the Customer table.
	''' strUpdatedBy: The UpdatedBy of the record to be updated in the Customer table.
	''' dtCreatedOn: The CreatedOn of the record to be updated in the Customer table.
	''' strCreatedBy: The CreatedBy of the record to be updated in the Customer table.
	''' intVersion: The Version of the record to be updated in the Customer table.
	''' bytSystem: The System of the record to be updated in the Customer table.
	''' strExternalReference: The ExternalReference of the record to be updated in the Customer table.
	''' intCurrencyID: The CurrencyID of the record to be updated in the Customer table.
	''' intTaxCodeID: The TaxCodeID of the record to be updated in the Customer table.
	''' intPaymentTermsID: The PaymentTermsID of the record to be updated in the Customer table.
	''' intEDIFileFormat: The EDIFileFormat of the record to be updated in the Customer table.
	''' strEDIReference: The EDIReference of the record to be updated in the Customer table.
	''' strEDIEMail: The EDIEMail of the record to be updated in the Customer table.
	''' strEDISubjectHeaderSuffix: The EDISubjectHeaderSuffix of the record to be updated in the Customer table.
	''' 
	''' Remarks
	''' Failure to open the SqlConnection before calling the Update method or passing in a closed SqlConnection will generate a SqlException error.
	''' 
	''' Throws
	''' SqlException: scConnection is closed, the Update statement failed.
	''' ApplicationException: Other errors occurred
	Friend Shared Sub Update(ByVal scConnection As  _
	 SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCustomerID As  _
	 Integer, ByVal strName As  _
	 String, ByVal intCustomerTypeID As  _
	 Integer?, ByVal dtUpdatedOn As  _
	 DateTime?, ByVal strUpdatedBy As  _
	 String, ByVal dtCreatedOn As  _
	 DateTime?, ByVal strCreatedBy As  _
	 String, ByVal intVersion As  _
	 Integer, ByVal bytSystem As  _
	 Byte?, ByVal strExternalReference As  _
	 String, ByVal intCurrencyID As  _
	 Integer, ByVal intTaxCodeID As  _
	 Integer?, ByVal intPaymentTermsID As  _
	 Integer?, ByVal intEDIFileFormat As  _
	 Integer?, ByVal strEDIReference As  _
	 String, ByVal strEDIEMail As  _
	 String, ByVal strEDISubjectHeaderSuffix As  _
	 String)

		Dim strSQL As String
		' The command is enlisted in stTransaction, which must belong to scConnection. The change
		' becomes permanent only when the caller commits that transaction.
		Try
			' Define the UPDATE SQL statement.
			strSQL = "UPDATE [Customer] SET" & _
			  " [Name] = @Name, [CustomerTypeID] = @CustomerTypeID," & _
			  " [UpdatedOn] = @UpdatedOn, [UpdatedBy] = @UpdatedBy," & _
			  " [CreatedOn] = @CreatedOn, [CreatedBy] = @CreatedBy," & _
			  " [Version] = @Version, [System] = @System," & _
			  " [ExternalReference] = @ExternalReference, [CurrencyID] = @CurrencyID," & _
			  " [TaxCodeID] = @TaxCodeID, [PaymentTermsID] = @PaymentTermsID," & _
			  " [EDIFileFormat] = @EDIFileFormat, [EDIReference] = @EDIReference," & _
			  " [EDIEMail] = @EDIEMail, [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix" & _
			  " WHERE [CustomerID] = @CustomerID"

			' Create a new Command object.
			Using cmdUpdate As New SqlCommand(strSQL, scConnection, stTransaction)
				' Add Parameters to the Command object
				cmdUpdate.Parameters.Add("@CustomerID", SqlDbType.Int).Value = _
					intCustomerID
				' Name is assigned without the Nothing check applied to the other string columns.
				cmdUpdate.Parameters.Add("@Name", SqlDbType.NVarChar).Value = _
					strName
				' A Nullable without a value is sent as DBNull.Value, because a parameter whose
				' Value is Nothing is treated as not supplied and the command fails.
				If Not intCustomerTypeID.HasValue Then
					cmdUpdate.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = _
					  intCustomerTypeID
				End If
				If Not dtUpdatedOn.HasValue Then
					cmdUpdate.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = _
					  dtUpdatedOn
				End If
				' Only Nothing becomes NULL. An empty string is stored as an empty string.
				If strUpdatedBy Is Nothing Then
					cmdUpdate.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = _
					  strUpdatedBy
				End If
				If Not dtCreatedOn.HasValue Then
					cmdUpdate.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = _
					  dtCreatedOn
				End If
				If strCreatedBy Is Nothing Then
					cmdUpdate.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = _
					  strCreatedBy
				End If
				' Version and CurrencyID are plain Integers in this overload, so they are always
				' written as a value and never as NULL.
				cmdUpdate.Parameters.Add("@Version", SqlDbType.Int).Value = _
					intVersion
				If Not bytSystem.HasValue Then
					cmdUpdate.Parameters.Add("@System", SqlDbType.TinyInt).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@System", SqlDbType.TinyInt).Value = _
					  bytSystem
				End If
				If strExternalReference Is Nothing Then
					cmdUpdate.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = _
					  strExternalReference
				End If
				cmdUpdate.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = _
					intCurrencyID
				If Not intTaxCodeID.HasValue Then
					cmdUpdate.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = _
					  intTaxCodeID
				End If
				If Not intPaymentTermsID.HasValue Then
					cmdUpdate.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = _
					  intPaymentTermsID
				End If
				If Not intEDIFileFormat.HasValue Then
					cmdUpdate.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = _
					  intEDIFileFormat
				End If
				If strEDIReference Is Nothing Then
					cmdUpdate.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = _
					  strEDIReference
				End If
				If strEDIEMail Is Nothing Then
					cmdUpdate.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = _
					  strEDIEMail
				End If
				If strEDISubjectHeaderSuffix Is Nothing Then
					cmdUpdate.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = _
					   DBNull.Value
				Else
					cmdUpdate.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = _
					  strEDISubjectHeaderSuffix
				End If

				' Perform the update.
				cmdUpdate.ExecuteNonQuery()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.Update: Error updating record in table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

	End Sub

	''' Summary
	''' Updates a record in the Customer table.
	''' 
	''' Parameters
	''' scConnection: An open SqlConnection object that is to be used to update a record in the Customer table.
	''' stTransaction: A SqlTransaction object that represents the transaction that will be used to update a record in the Customer table.
	''' drRow: The clsDrSMCustomer containing the data to be updated in the Customer table.
	''' 
	''' Remarks
	''' Failure to open the SqlConnection before calling the Update method or passing in a closed SqlConnection will generate a SqlException error.
	''' 
	''' Throws
	''' SqlException: scConnection is closed, the Update statement failed.
	''' ApplicationException: Other errors occurred
	Friend Shared Sub Update(ByVal scConnection As  _
	 SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbSMCustomer.clsDrSMCustomer)

		Dim strSQL As String
		' This follows the same rules as the row-based overload without a transaction, but the
		' statement runs inside stTransaction.
		Try
			' Define the UPDATE SQL statement.
			strSQL = "UPDATE [Customer] SET" & _
			  " [Name] = @Name, [CustomerTypeID] = @CustomerTypeID," & _
			  " [UpdatedOn] = @UpdatedOn, [UpdatedBy] = @UpdatedBy," & _
			  " [CreatedOn] = @CreatedOn, [CreatedBy] = @CreatedBy," & _
			  " [Version] = @Version, [System] = @System," & _
			  " [ExternalReference] = @ExternalReference, [CurrencyID] = @CurrencyID," & _
			  " [TaxCodeID] = @TaxCodeID, [PaymentTermsID] = @PaymentTermsID," & _
			  " [EDIFileFormat] = @EDIFileFormat, [EDIReference] = @EDIReference," & _
			  " [EDIEMail] = @EDIEMail, [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix" & _
			  " WHERE [CustomerID] = @CustomerID"

			' Create a new Command object.
			Using cmdUpdate As New SqlCommand(strSQL, scConnection, stTransaction)
				' Add Parameters to the Command object
				cmdUpdate.Parameters.Add("@CustomerID", _
				 SqlDbType.Int).Value = drRow("CustomerID")
				cmdUpdate.Parameters.Add("@Name", _
				 SqlDbType.NVarChar).Value = drRow("Name")
				cmdUpdate.Parameters.Add("@CustomerTypeID", _
				 SqlDbType.Int).Value = drRow("CustomerTypeID")
				cmdUpdate.Parameters.Add("@UpdatedOn", _
				 SqlDbType.DateTime).Value = drRow("UpdatedOn")
				cmdUpdate.Parameters.Add("@UpdatedBy", _
				 SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				cmdUpdate.Parameters.Add("@CreatedOn", _
				 SqlDbType.DateTime).Value = drRow("CreatedOn")
				cmdUpdate.Parameters.Add("@CreatedBy", _
				 SqlDbType.NVarChar).Value = drRow("CreatedBy")
				cmdUpdate.Parameters.Add("@Version", _
				 SqlDbType.Int).Value = drRow("Version")
				cmdUpdate.Parameters.Add("@System", _
				 SqlDbType.TinyInt).Value = drRow("System")
				cmdUpdate.Parameters.Add("@ExternalReference", _
				 SqlDbType.NVarChar).Value = drRow("ExternalReference")
				cmdUpdate.Parameters.Add("@CurrencyID", _
				 SqlDbType.Int).Value = drRow("CurrencyID")
				cmdUpdate.Parameters.Add("@TaxCodeID", _
				 SqlDbType.Int).Value = drRow("TaxCodeID")
				cmdUpdate.Parameters.Add("@PaymentTermsID", _
				 SqlDbType.Int).Value = drRow("PaymentTermsID")
				cmdUpdate.Parameters.Add("@EDIFileFormat", _
				 SqlDbType.Int).Value = drRow("EDIFileFormat")
				cmdUpdate.Parameters.Add("@EDIReference", _
				 SqlDbType.NVarChar).Value = drRow("EDIReference")
				cmdUpdate.Parameters.Add("@EDIEMail", _
				 SqlDbType.NVarChar).Value = drRow("EDIEMail")
				cmdUpdate.Parameters.Add("@EDISubjectHeaderSuffix", _
				 SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")

				' Perform the update.
				cmdUpdate.ExecuteNonQuery()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.Update: Error updating record in table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

	End Sub

	''' Summary
	''' Updates a record in the Customer table.
	''' 
	''' Parameters
	''' scConnection: An open SqlConnection object that is to be used to update a record in the Customer table.
	''' stTransaction: A SqlTransaction object that represents the transaction that will be used to update a record in the Customer table.
	''' intCustomerID: The CustomerID of the record to be updated in the Customer table.
	''' aspParams: An array of SqlParameters containing the parameters and values to be updated in the Customer table.
	''' 
	''' Remarks
	''' Failure to open the SqlConnection before calling the Update method or passing in a closed SqlConnection will generate a SqlException error.
	''' 
	''' Throws
	''' SqlException: scConnection is closed, the Update statement failed.
	''' ApplicationException: Other errors occurred
	Friend Shared Sub Update(ByVal scConnection As  _
	 SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCustomerID As  _
	 Integer, ByVal ParamArray aspParams() As SqlParameter)

		Dim strSQL As String
		' Declare a List to hold the SET items for the UPDATE statement
		Dim listSetItems As New List(Of String)

		Try
			' Define the UPDATE SQL statement.
			' Dynamically generate the list of SET data items to be updated
			For Each spParam As SqlParameter In aspParams
				' Column names come from parameter names with the "@" stripped, so "@Name" sets
				' "[Name]".
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException( _
					 "Parameter name missing leading '@'. Parameter: " & _
					 spParam.ParameterName)
				End If
				listSetItems.Add("[" & _
				 spParam.ParameterName.TrimStart(New Char() {"@"c}) & _
				 "] = " & spParam.ParameterName)
			Next
			' An empty parameter array leaves no SET items, so the statement fails and surfaces as
			' ApplicationException.
			strSQL = "UPDATE [Customer]" & _
			 " SET " & String.Join(", ", listSetItems.ToArray) & _
			 " WHERE [CustomerID] = @CustomerID"

			' Create a new Command object.
			Using cmdUpdate As New SqlCommand(strSQL, scConnection, stTransaction)
				' Add Parameters to the Command object
				cmdUpdate.Parameters.Add("@CustomerID", SqlDbType.Int).Value = _
				 intCustomerID
				' Parameters named "@CustomerID" clash with the one added above. The attached
				' objects cannot join another command while they are held here.
				cmdUpdate.Parameters.AddRange(aspParams)

				' Perform the update.
				cmdUpdate.ExecuteNonQuery()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.Update: Error updating record in table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

	End Sub

#End Region

#Region " Retrieve Data "

	''' Summary
	''' Retrieves the first record from the Customer table.
	''' 
	''' Returns
	''' A clsDrSMCustomer holding the record, or Nothing if the table is empty.
	''' 
	''' Throws
	''' ApplicationException: An error occurred retrieving the data.
	Friend Shared Function GetDataRow() As clsDbSMCustomer.clsDrSMCustomer

		Dim drRow As clsDbSMCustomer.clsDrSMCustomer = Nothing
		Try
			' Define the SELECT SQL statement.
			Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID]," & _
			  " [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," & _
			  " [Version], [System], [ExternalReference], [CurrencyID]," & _
			  " [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference]," & _
			  " [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

			' Each read opens and closes its own connection from g_strConnectionStringBrivoRix,
			' separate from any connection or transaction a caller passes to Update.
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()
				' Create a new Command object.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						Using dtTable As New clsDbSMCustomer.clsDtSMCustomer
							daAdapter.Fill(dtTable)
							' The SELECT has no ORDER BY, so which row comes first is not fixed.
							' An empty table leaves drRow as Nothing.
							If dtTable.Rows.Count > 0 Then
								' DirectCast requires the table's rows to be clsDrSMCustomer. Any
								' other row type raises InvalidCastException, which is rethrown as
								' ApplicationException.
								drRow = DirectCast(dtTable.Rows(0), clsDbSMCustomer.clsDrSMCustomer)
							End If
						End Using
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.GetDataRow: Error retrieving data from table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

		Return drRow

	End Function

	''' Summary
	''' Retrieves the first record from the Customer table that matches the given parameters.
	''' 
	''' Parameters
	''' aspParams: An array of SqlParameters whose names and values form the WHERE clause.
	''' 
	''' Returns
	''' A clsDrSMCustomer holding the record, or Nothing if no record matches.
	''' 
	''' Throws
	''' ApplicationException: An error occurred retrieving the data.
	Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDbSMCustomer.clsDrSMCustomer

		' Each parameter becomes one equality condition on the column of the same name, and only
		' the first matching row is returned.
		Dim drRow As clsDbSMCustomer.clsDrSMCustomer = Nothing
		Try
			Dim strSQL As String
			Dim spParam As SqlParameter
			' Declare a List to hold the WHERE items for the SELECT statement
			Dim listWhereItems As New List(Of String)

			' Define the SELECT SQL statement.
			strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID]," & _
			  " [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," & _
			  " [Version], [System], [ExternalReference], [CurrencyID]," & _
			  " [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference]," & _
			  " [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

			' Dynamically generate the list of WHERE items
			For Each spParam In aspParams
				' The "@" is required because the column name is derived by removing it.
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException( _
					 "Parameter name missing leading '@'. Parameter: " & _
					 spParam.ParameterName)
				End If
				' Conditions are joined with AND. For example, "@Name" and "@CurrencyID" give
				' "[Name] = @Name AND [CurrencyID] = @CurrencyID". A DBNull value gives "= NULL",
				' which matches no row while ANSI_NULLS is on.
				listWhereItems.Add("[" & _
				 spParam.ParameterName.Trim(New Char() {"@"c}) & _
				 "] = " & spParam.ParameterName)
			Next
			' With no parameters there is no WHERE clause, and the first row of the whole table is
			' returned.
			If listWhereItems.Count > 0 Then
				strSQL = strSQL & " WHERE " & Join(listWhereItems.ToArray, " AND ")
			End If

			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()
				' Create a new Command object.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					' The caller's parameter objects are attached to this command, so they cannot
					' be added to another command while they are held here.
					cmdSelect.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						Using dtTable As New clsDbSMCustomer.clsDtSMCustomer
							daAdapter.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								drRow = DirectCast(dtTable.Rows(0), clsDbSMCustomer.clsDrSMCustomer)
							End If
						End Using
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.GetDataRow: Error retrieving data from table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

		Return drRow

	End Function

	''' Summary
	''' Retrieves the first record from the Customer table that matches the given parameters,
	''' comparing string values with LIKE.
	''' 
	''' Parameters
	''' aspParams: An array of SqlParameters whose names and values form the WHERE clause.
	''' 
	''' Returns
	''' A clsDrSMCustomer holding the record, or Nothing if no record matches.
	''' 
	''' Throws
	''' ApplicationException: An error occurred retrieving the data.
	Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDbSMCustomer.clsDrSMCustomer

		' This works like the parameter-based GetDataRow, except that string values are matched
		' with LIKE.
		Dim drRow As clsDbSMCustomer.clsDrSMCustomer = Nothing
		Try
			Dim strSQL As String
			Dim spParam As SqlParameter
			' Declare a List to hold the WHERE items for the SELECT statement
			Dim listWhereItems As New List(Of String)

			' Define the SELECT SQL statement.
			strSQL = "SELECT [CustomerID], [Name], [CustomerTypeID]," & _
			  " [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," & _
			  " [Version], [System], [ExternalReference], [CurrencyID]," & _
			  " [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference]," & _
			  " [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

			' Dynamically generate the list of WHERE items
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException( _
					 "Parameter name missing leading '@'. Parameter: " & _
					 spParam.ParameterName)
				End If
				' Only a value that is a String at call time is compared with LIKE. Wildcards come
				' from the value itself, so "Acme%" matches every name starting with "Acme".
				If TypeOf spParam.Value Is String Then
					listWhereItems.Add("[" & _
					 spParam.ParameterName.Trim(New Char() {"@"c}) & _
					 "] LIKE " & spParam.ParameterName)
				Else
					' Numbers, dates and DBNull values are compared with "=", as in GetDataRow.
					listWhereItems.Add("[" & _
					 spParam.ParameterName.Trim(New Char() {"@"c}) & _
					 "] = " & spParam.ParameterName)
				End If
			Next
			' With no parameters the first row of the whole table is returned.
			If listWhereItems.Count > 0 Then
				strSQL = strSQL & " WHERE " & Join(listWhereItems.ToArray, " AND ")
			End If

			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()
				' Create a new Command object.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					' As in GetDataRow, the caller's parameter objects stay attached to this
					' command.
					cmdSelect.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						Using dtTable As New clsDbSMCustomer.clsDtSMCustomer
							daAdapter.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								drRow = DirectCast(dtTable.Rows(0), clsDbSMCustomer.clsDrSMCustomer)
							End If
						End Using
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.GetDataRow: Error retrieving data from table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

		Return drRow

	End Function

	''' Summary
	''' Retrieves a record from the Customer table by its CustomerID.
	''' 
	''' Parameters
	''' intCustomerID: The CustomerID of the record to be retrieved from the Customer table.
	''' 
	''' Returns
	''' A clsDrSMCustomer holding the record, or Nothing if no record matches.
	''' 
	''' Throws
	''' ApplicationException: An error occurred retrieving the data.
	Friend Shared Function GetDataRow(ByVal intCustomerID As Integer) As clsDbSMCustomer.clsDrSMCustomer

		' If no row has that CustomerID, the method returns Nothing.
		Dim drRow As clsDbSMCustomer.clsDrSMCustomer = Nothing
		Try
			' Define the SELECT SQL statement.
			Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID]," & _
			  " [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," & _
			  " [Version], [System], [ExternalReference], [CurrencyID]," & _
			  " [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference]," & _
			  " [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]" & _
			  " WHERE [CustomerID] = @CustomerID"

			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()
				' Create a new Command object.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					' AddWithValue infers SqlDbType.Int from the Integer argument.
					cmdSelect.Parameters.AddWithValue("@CustomerID", intCustomerID)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						Using dtTable As New clsDbSMCustomer.clsDtSMCustomer
							daAdapter.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								drRow = DirectCast(dtTable.Rows(0), clsDbSMCustomer.clsDrSMCustomer)
							End If
						End Using
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.GetDataRow: Error retrieving data from table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

		Return drRow

	End Function

	''' Summary
	''' Retrieves all records from the Customer table.
	''' 
	''' Returns
	''' A clsDtSMCustomer holding the records.
	''' 
	''' Throws
	''' ApplicationException: An error occurred retrieving the data.
	Friend Shared Function GetDataTable() As clsDbSMCustomer.clsDtSMCustomer

		' This stays unassigned until the table is created. A failure before or during Fill leaves
		' the method through the Catch, so this variable is never returned unset.
		Dim dtTable As clsDbSMCustomer.clsDtSMCustomer
		Try
			' Define the SELECT SQL statement.
			Dim strSQL As String = "SELECT [CustomerID], [Name], [CustomerTypeID]," & _
			  " [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," & _
			  " [Version], [System], [ExternalReference], [CurrencyID]," & _
			  " [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference]," & _
			  " [EDIEMail], [EDISubjectHeaderSuffix] FROM [Customer]"

			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()
				' Create a new Command object.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						' The table is not in a Using block because it is returned, so the caller
						' owns it. An empty Customer table gives a table with zero rows, not
						' Nothing.
						dtTable = New clsDbSMCustomer.clsDtSMCustomer
						daAdapter.Fill(dtTable)
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch theException As System.Threading.ThreadAbortException
			Throw

		Catch theException As Exception
			Throw New ApplicationException( _
			 "clsDbSMCustomer.GetDataTable: Error retrieving data from table " & _
			 """Customer"": " & theException.Message, _
			 theException)
		End Try

		Return dtTable

	End Function

#End Region

End Class
