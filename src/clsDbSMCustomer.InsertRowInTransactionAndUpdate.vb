' Writes rows of the Customer table in SQL Server through parameterised INSERT and UPDATE
' statements. InsertAutoKeys and InsertManualKeys run on a connection and transaction the caller
' supplies. InsertAutoKeys leaves CustomerID to the database and then reads the generated value
' back into the row. InsertManualKeys sends the row's own CustomerID. The four Update overloads
' take values from typed arguments, from a clsDrSMCustomer row or from a free list of SqlParameter
' objects; two of them open their own connection from g_strConnectionStringBrivoRix, and one uses
' the caller's connection without a transaction. Every method rethrows ThreadAbortException
' unchanged and wraps any other exception in an ApplicationException that keeps the original as
' InnerException.
Option Explicit On
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMCustomer

	'---------------------------------------------------------------------------------------------------------------------------------------------
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, _
																	 ByVal stTransaction As SqlTransaction, _
																	 ByVal drRow As clsDrSMCustomer)

		'Assumes that the drRow.CustomerID is DbNull, and will update this with the new 
		'Returns the Value of the new CustomerID in the drRow object

		Try

			' CustomerID is left out of both lists so the database supplies it, which the SELECT
			' @@Identity below relies on; the column list and the VALUES list must keep the same
			' count and order.
			Dim strInsert As String = _
						"INSERT INTO [Customer] (" & _
									"[Name], " & _
									"[CustomerTypeID], " & _
									"[UpdatedOn], " & _
									"[UpdatedBy], " & _
									"[CreatedOn], " & _
									"[CreatedBy], " & _
									"[Version], " & _
									"[System], " & _
									"[ExternalReference], " & _
									"[CurrencyID], " & _
									"[TaxCodeID], " & _
									"[PaymentTermsID], " & _
									"[EDIFileFormat], " & _
									"[EDIReference], " & _
									"[EDIEMail], " & _
									"[EDISubjectHeaderSuffix]) " & _
								"VALUES (" & _
									"@Name, " & _
									"@CustomerTypeID, " & _
									"@UpdatedOn, " & _
									"@UpdatedBy, " & _
									"@CreatedOn, " & _
									"@CreatedBy, " & _
									"@Version, " & _
									"@System, " & _
									"@ExternalReference, " & _
									"@CurrencyID, " & _
									"@TaxCodeID, " & _
									"@PaymentTermsID, " & _
									"@EDIFileFormat, " & _
									"@EDIReference, " & _
									"@EDIEMail, " & _
									"@EDISubjectHeaderSuffix)"

			' The command is bound to the caller's connection and transaction, so the connection
			' must already be open and stTransaction must belong to it. The insert commits or
			' rolls back only with that transaction.
			Using csCommand As New SqlCommand(strInsert, scConnection, stTransaction)
				' Each value is taken straight from the row by column name with no Nothing check,
				' so the row must hold DBNull (sent as SQL NULL) rather than Nothing for empty
				' fields.
				csCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				csCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = drRow("CustomerTypeID")
				csCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				csCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				csCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				csCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				csCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				' TinyInt holds 0 to 255, so the row's System value must fit that range or the
				' command fails.
				csCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				csCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				csCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				csCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				csCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				csCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				csCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				csCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				csCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")

				' The affected-row count is not checked; any failure surfaces as an exception and
				' goes to the Catch below.
				csCommand.ExecuteNonQuery()
			End Using

			' @@Identity returns the last identity value produced on this connection in any scope,
			' so this must run on the same connection and transaction directly after the insert;
			' an identity created by a trigger fired by that insert would be returned instead.
			Using csCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
				' @@Identity is numeric, so ExecuteScalar returns a Decimal, and that is what the
				' row's indexer receives as the new CustomerID.
				drRow("CustomerID") = csCommand.ExecuteScalar()
			End Using

		Catch Exp As System.Threading.ThreadAbortException
			' An aborting thread is rethrown as is rather than wrapped, so callers still see the
			' abort itself.
			Throw
		Catch Exp As Exception
			' Neither commits nor rolls back; after this exception the caller who owns
			' stTransaction decides what happens to the open transaction. For example, a failed
			' insert gives "clsDbSMCustomer.InsertAutoKeys: Error inserting record to table
			' "Customer": " followed by the SQL error text.
			Throw New ApplicationException("clsDbSMCustomer.InsertAutoKeys: Error inserting record to table ""Customer"": " & Exp.Message, Exp)
		End Try

	End Sub

	'---------------------------------------------------------------------------------------------------------------------------------------------
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
																		 ByVal stTransaction As SqlTransaction, _
																		 ByVal drRow As clsDrSMCustomer)
		'Assumes that drRow.CustomerIDis not DbNull, and uses this as the new CustomerID

		Try

			' The same columns as InsertAutoKeys plus CustomerID, whose value comes from the row;
			' no identity value is read back afterwards.
			Dim strInsert As String = _
						"INSERT INTO [Customer] (" & _
									"[CustomerID], " & _
									"[Name], " & _
									"[CustomerTypeID], " & _
									"[UpdatedOn], " & _
									"[UpdatedBy], " & _
									"[CreatedOn], " & _
									"[CreatedBy], " & _
									"[Version], " & _
									"[System], " & _
									"[ExternalReference], " & _
									"[CurrencyID], " & _
									"[TaxCodeID], " & _
									"[PaymentTermsID], " & _
									"[EDIFileFormat], " & _
									"[EDIReference], " & _
									"[EDIEMail], " & _
									"[EDISubjectHeaderSuffix]) " & _
								"VALUES (" & _
									"@CustomerID, " & _
									"@Name, " & _
									"@CustomerTypeID, " & _
									"@UpdatedOn, " & _
									"@UpdatedBy, " & _
									"@CreatedOn, " & _
									"@CreatedBy, " & _
									"@Version, " & _
									"@System, " & _
									"@ExternalReference, " & _
									"@CurrencyID, " & _
									"@TaxCodeID, " & _
									"@PaymentTermsID, " & _
									"@EDIFileFormat, " & _
									"@EDIReference, " & _
									"@EDIEMail, " & _
									"@EDISubjectHeaderSuffix)"

			Using csCommand As New SqlCommand(strInsert, scConnection, stTransaction)
				' The row's CustomerID is sent as given; if it is DBNull, the insert sends NULL
				' for the key column.
				csCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
				csCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				csCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = drRow("CustomerTypeID")
				csCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				csCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				csCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				csCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				csCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				csCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				csCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				csCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				csCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				csCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				csCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				csCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				csCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				csCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")

				csCommand.ExecuteNonQuery()
			End Using

		Catch Exp As System.Threading.ThreadAbortException
			Throw
		Catch Exp As Exception
			' As in InsertAutoKeys, the transaction is left to the caller, and the original
			' exception stays available as InnerException.
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & Exp.Message, Exp)
		End Try

	End Sub

	'--------------------------------------------------------------------------------------------------------------------------------------------
	Friend Shared Sub Update(ByVal intCustomerID As Integer, _
													 ByVal strName As String, _
													 ByVal intCustomerTypeID As Nullable(Of Integer), _
													 ByVal dtUpdatedOn As Nullable(Of Date), _
													 ByVal strUpdatedBy As String, _
													 ByVal dtCreatedOn As Nullable(Of Date), _
													 ByVal strCreatedBy As String, _
													 ByVal intVersion As Integer, _
													 ByVal bytSystem As Nullable(Of Byte), _
													 ByVal strExternalReference As String, _
													 ByVal intCurrencyID As Integer, _
													 ByVal intTaxCodeID As Nullable(Of Integer), _
													 ByVal intPaymentTermsID As Nullable(Of Integer), _
													 ByVal intEDIFileFormat As Nullable(Of Integer), _
													 ByVal strEDIReference As String, _
													 ByVal strEDIEMail As String, _
													 ByVal strEDISubjectHeaderSuffix As String)

		' Every column except CustomerID is overwritten, so callers must pass current values for
		' fields they do not mean to change. A CustomerID that matches no row updates nothing and
		' raises no error, because the affected-row count is ignored.
		Try

			' Only CustomerID is in the WHERE clause, so Version is written as given and is not
			' compared against the stored value.
			Dim strUpdate As String = _
						"UPDATE [Customer] SET" & _
									" [Name] = @Name," & _
									" [CustomerTypeID] = @CustomerTypeID," & _
									" [UpdatedOn] = @UpdatedOn," & _
									" [UpdatedBy] = @UpdatedBy," & _
									" [CreatedOn] = @CreatedOn," & _
									" [CreatedBy] = @CreatedBy," & _
									" [Version] = @Version," & _
									" [System] = @System," & _
									" [ExternalReference] = @ExternalReference," & _
									" [CurrencyID] = @CurrencyID," & _
									" [TaxCodeID] = @TaxCodeID," & _
									" [PaymentTermsID] = @PaymentTermsID," & _
									" [EDIFileFormat] = @EDIFileFormat," & _
									" [EDIReference] = @EDIReference," & _
									" [EDIEMail] = @EDIEMail," & _
									" [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix" & _
								" WHERE [CustomerID] = @CustomerID"

			' Opens its own connection rather than joining a caller's transaction, so this update
			' commits on its own as soon as it executes.
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()

				Using csCommand As New SqlCommand(strUpdate, scConnection)
					csCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
					' strName gets no Nothing check. SqlClient treats a parameter whose Value is
					' Nothing as not supplied, so a Nothing name makes the command fail instead of
					' storing NULL.
					csCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					' Each nullable argument that is Nothing becomes DBNull.Value and is stored as
					' SQL NULL. For example, intTaxCodeID = Nothing leaves TaxCodeID NULL, while
					' intTaxCodeID = 7 stores 7.
					If intCustomerTypeID Is Nothing Then csCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = DBNull.Value Else csCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = intCustomerTypeID
					If dtUpdatedOn Is Nothing Then csCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value Else csCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
					If strUpdatedBy Is Nothing Then csCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
					If dtCreatedOn Is Nothing Then csCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value Else csCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
					If strCreatedBy Is Nothing Then csCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
					' intVersion and intCurrencyID are plain Integers, so these two columns can
					' never be set to NULL through this overload.
					csCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
					' A Byte always fits TinyInt (0 to 255), so no range check is needed here.
					If bytSystem Is Nothing Then csCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = DBNull.Value Else csCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
					If strExternalReference Is Nothing Then csCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
					csCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
					If intTaxCodeID Is Nothing Then csCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value Else csCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
					If intPaymentTermsID Is Nothing Then csCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value Else csCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
					If intEDIFileFormat Is Nothing Then csCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value Else csCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
					If strEDIReference Is Nothing Then csCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
					If strEDIEMail Is Nothing Then csCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
					If strEDISubjectHeaderSuffix Is Nothing Then csCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix

					' Any SQL error, such as a foreign key rejecting CurrencyID, is raised here
					' and wrapped by the Catch below.
					csCommand.ExecuteNonQuery()
				End Using
				' End Using would also dispose the connection; either call returns it to the pool.
				scConnection.Close()
			End Using

		Catch Exp As System.Threading.ThreadAbortException
			' Rethrown unchanged so the abort is not hidden inside an ApplicationException.
			Throw
		Catch Exp As Exception
			' The message prefix is shared by all four Update overloads, so only the stack trace
			' shows which overload failed.
			Throw New ApplicationException("clsDbSMCustomer.Update: Error updating record in table ""Customer"": " & Exp.Message, Exp)
		End Try

	End Sub

	'---------------------------------------------------------------------------------------------------------------------------------------------
	Friend Shared Sub Update(ByVal drRow As clsDrSMCustomer)

		' Writes every column from the row in one autocommitted statement on a new connection;
		' nothing from the database is read back into the row.
		Try

			' The same statement as the typed overload, so both must be changed together when a
			' column is added.
			Dim strUpdate As String = _
						"UPDATE [Customer] SET" & _
									" [Name] = @Name," & _
									" [CustomerTypeID] = @CustomerTypeID," & _
									" [UpdatedOn] = @UpdatedOn," & _
									" [UpdatedBy] = @UpdatedBy," & _
									" [CreatedOn] = @CreatedOn," & _
									" [CreatedBy] = @CreatedBy," & _
									" [Version] = @Version," & _
									" [System] = @System," & _
									" [ExternalReference] = @ExternalReference," & _
									" [CurrencyID] = @CurrencyID," & _
									" [TaxCodeID] = @TaxCodeID," & _
									" [PaymentTermsID] = @PaymentTermsID," & _
									" [EDIFileFormat] = @EDIFileFormat," & _
									" [EDIReference] = @EDIReference," & _
									" [EDIEMail] = @EDIEMail," & _
									" [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix" & _
								" WHERE [CustomerID] = @CustomerID"

			' Uses its own connection, so this update cannot be rolled back together with an
			' insert made through InsertAutoKeys or InsertManualKeys.
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()

				Using csCommand As New SqlCommand(strUpdate, scConnection)
					' The row's CustomerID picks the target row. If it is DBNull, the WHERE
					' compares against NULL, which matches no row under default ANSI_NULLS, and
					' nothing is updated.
					csCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
					' Row values are passed through unchanged, so empty fields must be DBNull in
					' the row, as in the insert methods.
					csCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
					csCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = drRow("CustomerTypeID")
					csCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
					csCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
					csCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
					csCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
					csCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
					csCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
					csCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
					csCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
					csCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
					csCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
					csCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
					csCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
					csCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
					csCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")

					' The affected-row count is ignored here too; a missing customer is not
					' reported.
					csCommand.ExecuteNonQuery()
				End Using
				scConnection.Close()
			End Using

		Catch Exp As System.Threading.ThreadAbortException
			' Rethrown unchanged, as in the other methods.
			Throw
		Catch Exp As Exception
			' The original error stays available as InnerException.
			Throw New ApplicationException("clsDbSMCustomer.Update: Error updating record in table ""Customer"": " & Exp.Message, Exp)
		End Try

	End Sub

	'----------------------------------------------------------------------------------------------------------------------------------------------
	Friend Shared Sub Update(ByVal intCustomerID As Integer, ByVal ParamArray aspParams() As SqlParameter)
		'e.g. clsDbSMCustomer.Update(3, New SqlParameter("@Column1", strValue1), New SqlParameter("@Column2", strValue2))

		Dim strUpdate As String

		' Collects one "[Column] = @Column" fragment per caller parameter; these are joined into
		' the SET clause.
		Dim lsColNames As New List(Of String)

		Try

			' Each parameter name, without its leading @, is used as the column name. For example,
			' @Name gives "[Name] = @Name". Names are not checked against the table, so an unknown
			' column fails only when the command executes.
			For Each spParam As SqlParameter In aspParams
				' This throw is inside the Try, so it is caught below and wrapped again. A
				' parameter named "Name" therefore ends as "clsDbSMCustomer.Update: Error updating
				' record in table "Customer": Parameter name missing leading '@'. Parameter:
				' Name".
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				Else
					lsColNames.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				End If
			Next spParam

			' With @Name and @EDIEMail this builds "UPDATE [Customer] SET [Name] = @Name,
			' [EDIEMail] = @EDIEMail WHERE [CustomerID] = @CustomerID". With no parameters the SET
			' clause is empty, the SQL is invalid, and execution throws.
			strUpdate = "UPDATE [Customer] SET " & String.Join(", ", lsColNames.ToArray) & " WHERE [CustomerID] = @CustomerID"

			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
				scConnection.Open()

				Using csCommand As New SqlCommand(strUpdate, scConnection)
					' @CustomerID is added by the method itself for the WHERE clause, so callers
					' pass the key as intCustomerID and not as a parameter.
					csCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
					' The caller's own SqlParameter objects are added, not copies. A SqlParameter
					' may belong to only one parameter collection at a time, so the objects passed
					' in must not already be attached to another command.
					csCommand.Parameters.AddRange(aspParams)

					' Runs on a fresh connection and commits on its own; the row count is not
					' checked.
					csCommand.ExecuteNonQuery()
				End Using
				scConnection.Close()
			End Using

		Catch Exp As System.Threading.ThreadAbortException
			' Rethrown unchanged, as in the other methods.
			Throw
		Catch Exp As Exception
			' Also wraps the missing-'@' error thrown above, which is why that message appears
			' twice nested.
			Throw New ApplicationException("clsDbSMCustomer.Update: Error updating record in table ""Customer"": " & Exp.Message, Exp)
		End Try

	End Sub

	'--------------------------------------------------------------------------------------------------------------------------------------------
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
													 ByVal intCustomerID As Integer, _
													 ByVal strName As String, _
													 ByVal intCustomerTypeID As Nullable(Of Integer), _
													 ByVal dtUpdatedOn As Nullable(Of Date), _
													 ByVal strUpdatedBy As String, _
													 ByVal dtCreatedOn As Nullable(Of Date), _
													 ByVal strCreatedBy As String, _
													 ByVal intVersion As Integer, _
													 ByVal bytSystem As Nullable(Of Byte), _
													 ByVal strExternalReference As String, _
													 ByVal intCurrencyID As Integer, _
													 ByVal intTaxCodeID As Nullable(Of Integer), _
													 ByVal intPaymentTermsID As Nullable(Of Integer), _
													 ByVal intEDIFileFormat As Nullable(Of Integer), _
													 ByVal strEDIReference As String, _
													 ByVal strEDIEMail As String, _
													 ByVal strEDISubjectHeaderSuffix As String)

		' Uses the caller's connection, which must already be open; the method neither opens nor
		' closes it. No transaction is set on the command, so it cannot run while that connection
		' has a pending local transaction.
		Try

			' The same statement as the other typed overload, so both texts must stay in step.
			Dim strUpdate As String = _
						"UPDATE [Customer] SET" & _
									" [Name] = @Name," & _
									" [CustomerTypeID] = @CustomerTypeID," & _
									" [UpdatedOn] = @UpdatedOn," & _
									" [UpdatedBy] = @UpdatedBy," & _
									" [CreatedOn] = @CreatedOn," & _
									" [CreatedBy] = @CreatedBy," & _
									" [Version] = @Version," & _
									" [System] = @System," & _
									" [ExternalReference] = @ExternalReference," & _
									" [CurrencyID] = @CurrencyID," & _
									" [TaxCodeID] = @TaxCodeID," & _
									" [PaymentTermsID] = @PaymentTermsID," & _
									" [EDIFileFormat] = @EDIFileFormat," & _
									" [EDIReference] = @EDIReference," & _
									" [EDIEMail] = @EDIEMail," & _
									" [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix" & _
								" WHERE [CustomerID] = @CustomerID"

			' The command joins no transaction and commits on its own as soon as it executes.
			Using csCommand As New SqlCommand(strUpdate, scConnection)
				csCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
				csCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
				' Nothing becomes DBNull.Value, exactly as in the overload that opens its own
				' connection.
				If intCustomerTypeID Is Nothing Then csCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = DBNull.Value Else csCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = intCustomerTypeID
				If dtUpdatedOn Is Nothing Then csCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value Else csCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
				If strUpdatedBy Is Nothing Then csCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
				If dtCreatedOn Is Nothing Then csCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value Else csCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
				If strCreatedBy Is Nothing Then csCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
				' intVersion is written as given; nothing here increments it or checks it.
				csCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
				If bytSystem Is Nothing Then csCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = DBNull.Value Else csCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
				If strExternalReference Is Nothing Then csCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
				csCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
				If intTaxCodeID Is Nothing Then csCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value Else csCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
				If intPaymentTermsID Is Nothing Then csCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value Else csCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
				If intEDIFileFormat Is Nothing Then csCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value Else csCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
				If strEDIReference Is Nothing Then csCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
				If strEDIEMail Is Nothing Then csCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
				If strEDISubjectHeaderSuffix Is Nothing Then csCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value Else csCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix

				' A CustomerID that matches no row is not reported, because the affected-row count
				' is ignored.
				csCommand.ExecuteNonQuery()
			End Using

		Catch Exp As System.Threading.ThreadAbortException
			' Rethrown unchanged so the abort is not wrapped.
			Throw
		Catch Exp As Exception
			' The caller's connection stays open after a failure; the caller still owns it and
			' must close it.
			Throw New ApplicationException("clsDbSMCustomer.Update: Error updating record in table ""Customer"": " & Exp.Message, Exp)
		End Try

	End Sub

End Class
