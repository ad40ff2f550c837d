' Writes one new row into the Customer table through SqlClient, in five variants that differ in
' where the values come from and who supplies the key. Two overloads take each column as a
' separate argument and turn Nothing or an empty Nullable into DBNull before binding. Two methods
' read the columns from a clsDrSMCustomer row and bind them as the row holds them. Variants that
' leave CustomerID out of the INSERT then run SELECT @@Identity on the same connection and either
' write the result back into the row or return it. Only the overloads taking a SqlTransaction
' enlist their commands in it, and no variant opens, closes or disposes the connection.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMCustomer
	
	''' <summary>
	''' Inserts a customer with a CustomerID chosen by the caller, on a connection that is already
	''' open and has no pending local transaction. SqlClient refuses to run a command whose
	''' Transaction is unset while its connection has one open, so inside a transaction the overload
	''' taking stTransaction must be used instead. Nothing is returned, because the caller already
	''' knows the key.
	''' </summary>
	Friend Shared Sub Insert( _
		ByVal scConnection As SqlConnection, _
		ByVal intCustomerID As Integer, _
 _
		ByVal strName As String, _
		ByVal intCustomerTypeID As Integer?, _
 _
		ByVal dtUpdatedOn As DateTime?, _
 _
		ByVal strUpdatedBy As String, _
 _
		ByVal dtCreatedOn As DateTime?, _
 _
		ByVal strCreatedBy As String, _
 _
		ByVal intVersion As Integer, _
 _
		ByVal bytSystem As Byte?, _
 _
		ByVal strExternalReference As String, _
		ByVal intCurrencyID As Integer, _
		ByVal intTaxCodeID As Integer?, _
		ByVal intPaymentTermsID As Integer?, _
		ByVal intEDIFileFormat As Integer?, _
		ByVal strEDIReference As String, _
		ByVal strEDIEMail As String, _
		ByVal strEDISubjectHeaderSuffix As String)
		' Each column in the list has a placeholder at the same position in VALUES. When a column
		' is added or removed, change both lists and the matching Parameters.Add call, because
		' every placeholder needs a parameter of the same name or the server rejects the
		' statement.
		Const strSQL As String = "INSERT INTO [Customer] (" & _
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
				"[EDISubjectHeaderSuffix]" & _
				") VALUES (" & _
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
				"@EDISubjectHeaderSuffix" & _
				")"

		' The Try covers both building and running the command. A bad value, a closed connection
		' or a constraint violation therefore all surface as the ApplicationException below.
		Try
			' Using disposes only the command; the connection stays open and remains owned by the
			' caller.
			Using scCommand As New SqlCommand(strSQL, scConnection)
				'Customer ID
				scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
				'Name
				scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
				'Customer Type ID
				If intCustomerTypeID Is Nothing Then
					' An Integer? without a value is sent as DBNull so the column is stored as
					' NULL. For example, intCustomerTypeID = Nothing writes NULL while 3 writes 3.
					' Assigning Nothing straight to Value would instead leave the parameter
					' counted as not supplied.
					scCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = intCustomerTypeID
				End If
				'Updated On
				If dtUpdatedOn Is Nothing Then
					' SqlDbType.DateTime follows SQL Server's datetime range, so a value before
					' the year 1753 fails at execution and arrives at the caller wrapped as an
					' ApplicationException.
					scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
				Else
					' A DateTime? that has a value is boxed as its plain DateTime, so the
					' parameter receives an ordinary date rather than a Nullable wrapper.
					scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
				End If
				'Updated By
				If strUpdatedBy Is Nothing Then
					' NVarChar is added without a size, so the provider sizes it from the string's
					' length. An empty string is a value, not Nothing, and is therefore stored as
					' an empty string rather than NULL.
					scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
				End If
				'Created On
				If dtCreatedOn Is Nothing Then
					scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
				End If
				'Created By
				If strCreatedBy Is Nothing Then
					scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
				End If
				'Version
				scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
				'System
				If bytSystem Is Nothing Then
					scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = DBNull.Value
				Else
					' TinyInt covers 0 to 255, the same range as Byte, so any bytSystem value fits
					' without overflow.
					scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
				End If
				'External Reference
				If strExternalReference Is Nothing Then
					scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
				End If
				'Currency ID
				scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
				'Tax Code ID
				If intTaxCodeID Is Nothing Then
					scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
				End If
				'Payment Terms ID
				If intPaymentTermsID Is Nothing Then
					scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
				End If
				'EDI File Format
				If intEDIFileFormat Is Nothing Then
					scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
				End If
				'EDI Reference
				If strEDIReference Is Nothing Then
					scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
				End If
				'EDI EMail
				If strEDIEMail Is Nothing Then
					scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
				End If
				'EDI Subject Header Suffix
				If strEDISubjectHeaderSuffix Is Nothing Then
					scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
				End If
				' Parameters are matched by name, so the order of the Add calls need not follow
				' the column list. Any server error, such as a key or constraint violation, is
				' raised here.
				scCommand.ExecuteNonQuery()
			End Using
		Catch Ex As System.Threading.ThreadAbortException
			' ThreadAbortException is rethrown unchanged, so an aborting thread is not reported as
			' an insert failure. Wrapping it would only hide it, since the runtime raises it again
			' at the end of the handler.
			Throw
		Catch Ex As Exception
			' Other failures are wrapped with the method and table named in the message and the
			' original kept as InnerException. Callers therefore catch one type but can still
			' inspect the underlying SqlException.
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & Ex.Message, Ex)
		End Try
	End Sub

	''' <summary>
	''' Inserts the values held in drRow, leaves CustomerID for the server to generate, and then
	''' stores the new key back into drRow("CustomerID"). The row serves as both input and output,
	''' so it must already carry every column read below.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbSMCustomer.clsDrSMCustomer)
		' CustomerID is left out of both lists because its value is read back afterwards from
		' @@Identity rather than supplied.
		Const strSQL As String = "INSERT INTO [Customer] (" & _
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
				"[EDISubjectHeaderSuffix]" & _
				") VALUES (" & _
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
				"@EDISubjectHeaderSuffix" & _
				")"

		' The Try spans both commands. If the identity read fails after a successful insert, the
		' method still reports an error even though, without a transaction, the row is already
		' written.
		Try
			' No transaction is passed, so this method can only run on a connection without a
			' pending local transaction.
			Using scCommand As New SqlCommand(strSQL, scConnection)
				' Row values are bound without the Nothing check the argument-taking overloads
				' use, so a null column must already be DBNull in the row. A value that cannot be
				' converted to the declared SqlDbType fails at ExecuteNonQuery, not here.
				scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				scCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = drRow("CustomerTypeID")
				scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
				' The insert must finish before the identity query, because @@Identity reports the
				' last identity value generated in this connection's session.
				scCommand.ExecuteNonQuery()
			End Using
			' The second command reuses scConnection, which keeps it in the same session as the
			' insert; a different connection would not see the new value.
			Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
				' ExecuteScalar returns @@Identity as a Decimal, and it is assigned to the row as
				' returned, without the CInt the transactional overload applies.
				drRow("CustomerID") = scCommand.ExecuteScalar
			End Using
		Catch Ex As System.Threading.ThreadAbortException
			Throw
		Catch Ex As Exception
			' The message names InsertAutoKeys, so a failure of either the insert or the identity
			' read is reported under this method.
			Throw New ApplicationException("clsDbSMCustomer.InsertAutoKeys: Error inserting record to table ""Customer"": " & Ex.Message, Ex)
		End Try
	End Sub

	''' <summary>
	''' Inserts drRow including its own CustomerID, so the caller must set that key before calling.
	''' Nothing is read back from the server, and the row is left unchanged.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbSMCustomer.clsDrSMCustomer)
		Const strSQL As String = "INSERT INTO [Customer] (" & _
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
				"[EDISubjectHeaderSuffix]" & _
				") VALUES (" & _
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
				"@EDISubjectHeaderSuffix" & _
				")"

		Try
			Using scCommand As New SqlCommand(strSQL, scConnection)
				' The key is taken from the row as it is; a value that the table's constraints
				' reject fails at ExecuteNonQuery.
				scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
				scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				scCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = drRow("CustomerTypeID")
				scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
				' Only one command runs, so a successful return means the row, with the caller's
				' key, is written.
				scCommand.ExecuteNonQuery()
			End Using
		Catch Ex As System.Threading.ThreadAbortException
			Throw
		Catch Ex As Exception
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & Ex.Message, Ex)
		End Try
	End Sub

	''' <summary>
	''' Inserts a customer inside the caller's transaction, lets the server generate CustomerID and
	''' returns it. Both commands join stTransaction, so committing or rolling back that transaction
	''' also keeps or discards the new row; this method does neither.
	''' </summary>
	Friend Shared Function Insert( _
		ByVal scConnection As SqlConnection, _
		ByVal stTransaction As SqlTransaction, _
		ByVal strName As String, _
		ByVal intCustomerTypeID As Integer?, _
 _
		ByVal dtUpdatedOn As DateTime?, _
 _
		ByVal strUpdatedBy As String, _
 _
		ByVal dtCreatedOn As DateTime?, _
 _
		ByVal strCreatedBy As String, _
 _
		ByVal intVersion As Integer, _
 _
		ByVal bytSystem As Byte?, _
 _
		ByVal strExternalReference As String, _
		ByVal intCurrencyID As Integer, _
		ByVal intTaxCodeID As Integer?, _
		ByVal intPaymentTermsID As Integer?, _
		ByVal intEDIFileFormat As Integer?, _
		ByVal strEDIReference As String, _
		ByVal strEDIEMail As String, _
		ByVal strEDISubjectHeaderSuffix As String) As Integer
		' CustomerID is omitted, as in InsertAutoKeys, because the key comes back from @@Identity.
		Const strSQL As String = "INSERT INTO [Customer] (" & _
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
				"[EDISubjectHeaderSuffix]" & _
				") VALUES (" & _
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
				"@EDISubjectHeaderSuffix" & _
				")"

		' Errors from either command are wrapped below. The insert is undone only if the caller
		' rolls back stTransaction.
		Try
			' stTransaction must be the transaction begun on scConnection; a command on a
			' connection with a pending local transaction will not run without it.
			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				'Name
				scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
				'Customer Type ID
				If intCustomerTypeID Is Nothing Then
					scCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = intCustomerTypeID
				End If
				'Updated On
				If dtUpdatedOn Is Nothing Then
					scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
				End If
				'Updated By
				If strUpdatedBy Is Nothing Then
					scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
				End If
				'Created On
				If dtCreatedOn Is Nothing Then
					scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
				End If
				'Created By
				If strCreatedBy Is Nothing Then
					scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
				End If
				'Version
				scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
				'System
				If bytSystem Is Nothing Then
					scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
				End If
				'External Reference
				If strExternalReference Is Nothing Then
					scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
				End If
				'Currency ID
				scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
				'Tax Code ID
				If intTaxCodeID Is Nothing Then
					scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
				End If
				'Payment Terms ID
				If intPaymentTermsID Is Nothing Then
					scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
				End If
				'EDI File Format
				If intEDIFileFormat Is Nothing Then
					scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
				End If
				'EDI Reference
				If strEDIReference Is Nothing Then
					scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
				End If
				'EDI EMail
				If strEDIEMail Is Nothing Then
					scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
				End If
				'EDI Subject Header Suffix
				If strEDISubjectHeaderSuffix Is Nothing Then
					scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
				End If
				' The row exists only inside stTransaction until the caller commits, although
				' later commands in the same transaction can already see it.
				scCommand.ExecuteNonQuery()
			End Using
			' The identity query shares the connection and transaction with the insert, so it
			' reads the key just generated. If the transaction is later rolled back, the returned
			' number no longer names a row.
			Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
				' CInt converts the Decimal that @@Identity yields; for example, 1042D becomes
				' 1042. A value above Integer.MaxValue raises an OverflowException, which is
				' wrapped like any other failure.
				Return CInt(scCommand.ExecuteScalar)
			End Using
		Catch Ex As System.Threading.ThreadAbortException
			Throw
		Catch Ex As Exception
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & Ex.Message, Ex)
		End Try
	End Function

	''' <summary>
	''' Works like the first Insert overload, writing the caller's CustomerID and every other
	''' column, but inside stTransaction. The row therefore becomes permanent only when the caller
	''' commits.
	''' </summary>
	Friend Shared Sub Insert( _
		ByVal scConnection As SqlConnection, _
		ByVal stTransaction As SqlTransaction, _
		ByVal intCustomerID As Integer, _
 _
		ByVal strName As String, _
		ByVal intCustomerTypeID As Integer?, _
 _
		ByVal dtUpdatedOn As DateTime?, _
 _
		ByVal strUpdatedBy As String, _
 _
		ByVal dtCreatedOn As DateTime?, _
 _
		ByVal strCreatedBy As String, _
 _
		ByVal intVersion As Integer, _
 _
		ByVal bytSystem As Byte?, _
 _
		ByVal strExternalReference As String, _
		ByVal intCurrencyID As Integer, _
		ByVal intTaxCodeID As Integer?, _
		ByVal intPaymentTermsID As Integer?, _
		ByVal intEDIFileFormat As Integer?, _
		ByVal strEDIReference As String, _
		ByVal strEDIEMail As String, _
		ByVal strEDISubjectHeaderSuffix As String)
		' Lists the same columns in the same order as the first overload's statement, so a change
		' to the table must be made in both.
		Const strSQL As String = "INSERT INTO [Customer] (" & _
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
				"[EDISubjectHeaderSuffix]" & _
				") VALUES (" & _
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
				"@EDISubjectHeaderSuffix" & _
				")"

		Try
			' The command joins stTransaction. This is what allows it to run while the caller
			' holds a transaction open on scConnection.
			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				'Customer ID
				scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
				'Name
				scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
				'Customer Type ID
				If intCustomerTypeID Is Nothing Then
					' Nullable and string arguments become DBNull exactly as in the
					' non-transactional overload, so both overloads store the same row for the
					' same input.
					scCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = intCustomerTypeID
				End If
				'Updated On
				If dtUpdatedOn Is Nothing Then
					scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
				End If
				'Updated By
				If strUpdatedBy Is Nothing Then
					scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
				End If
				'Created On
				If dtCreatedOn Is Nothing Then
					scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
				End If
				'Created By
				If strCreatedBy Is Nothing Then
					scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
				End If
				'Version
				scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
				'System
				If bytSystem Is Nothing Then
					scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
				End If
				'External Reference
				If strExternalReference Is Nothing Then
					scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
				End If
				'Currency ID
				scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
				'Tax Code ID
				If intTaxCodeID Is Nothing Then
					scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
				End If
				'Payment Terms ID
				If intPaymentTermsID Is Nothing Then
					scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
				End If
				'EDI File Format
				If intEDIFileFormat Is Nothing Then
					scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
				End If
				'EDI Reference
				If strEDIReference Is Nothing Then
					scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
				End If
				'EDI EMail
				If strEDIEMail Is Nothing Then
					scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
				End If
				'EDI Subject Header Suffix
				If strEDISubjectHeaderSuffix Is Nothing Then
					scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
				End If
				' On failure the method does not roll back; whether to roll back stTransaction or
				' continue is left to the caller.
				scCommand.ExecuteNonQuery()
			End Using
		Catch Ex As System.Threading.ThreadAbortException
			' As in the other methods, the abort passes through unwrapped so callers never see it
			' as an insert error.
			Throw
		Catch Ex As Exception
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & Ex.Message, Ex)
		End Try
	End Sub

End Class
