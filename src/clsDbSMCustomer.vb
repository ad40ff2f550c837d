' Writes single rows into the Customer table through parameterized INSERT statements, taking
' column values either from individual arguments or from a clsDrSMCustomer row. The five entry
' points differ in two ways: whether CustomerID is supplied by the caller or generated by the
' database, and whether a connection is opened here from g_strConnectionStringBrivoRix or borrowed
' from the caller. The generated-key variants run SELECT @@Identity on the same connection
' straight after the insert. They hand the new key back either as a return value or by writing it
' into the row's CustomerID field. Every failure other than a thread abort is rethrown as an
' ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMCustomer

	#Region "Retrieval (SELECT) Methods"

	#End Region 'Retrieval (SELECT) Methods

	#Region "Manipulation (INSERT/UPDATE/DELETE) Methods"

	''' <summary>
	''' Inserts record to table "Customer" using given values for all fields except key field(s), then returns new identity value (for an Autoincrement key field)
	''' </summary>
	''' <param name="strName"></param>
	''' <param name="intCustomerTypeID"></param>
	''' <param name="dtUpdatedOn"></param>
	''' <param name="strUpdatedBy"></param>
	''' <param name="dtCreatedOn"></param>
	''' <param name="strCreatedBy"></param>
	''' <param name="intVersion"></param>
	''' <param name="bytSystem"></param>
	''' <param name="strExternalReference"></param>
	''' <param name="intCurrencyID"></param>
	''' <param name="intTaxCodeID"></param>
	''' <param name="intPaymentTermsID"></param>
	''' <param name="intEDIFileFormat"></param>
	''' <param name="strEDIReference"></param>
	''' <param name="strEDIEMail"></param>
	''' <param name="strEDISubjectHeaderSuffix"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Friend Shared Function Insert(ByVal strName As String, ByVal intCustomerTypeID As Integer?, ByVal dtUpdatedOn As Date?, ByVal strUpdatedBy As String, ByVal dtCreatedOn As Date?, ByVal strCreatedBy As String, ByVal intVersion As Integer, ByVal bytSystem As Byte?, ByVal strExternalReference As String, ByVal intCurrencyID As Integer, ByVal intTaxCodeID As Integer?, ByVal intPaymentTermsID As Integer?, ByVal intEDIFileFormat As Integer?, ByVal strEDIReference As String, ByVal strEDIEMail As String, ByVal strEDISubjectHeaderSuffix As String) As Integer

		' Builds the INSERT without CustomerID so the database assigns the key, opens a private
		' connection, binds sixteen parameters and executes. It then reads the generated key on
		' that same connection. The connection is disposed before returning, so the caller
		' receives only the integer key.
		Dim strSQL As String
		' Holds the identity read back after the insert; it reaches the Return only when both
		' commands succeed, because any exception leaves through the Catch instead.
		Dim intNewID As Integer

		Try

			' The column list and the VALUES list must stay aligned in order and count, since that
			' alignment is what maps each @name to its column. Parameters are bound by name, so
			' the order of the Add calls below does not matter, but every @name here needs a
			' matching Add or SQL Server rejects the statement.
			strSQL = "INSERT INTO [Customer] ([Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], " & _
					"[Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], " & _
					"[EDISubjectHeaderSuffix]) " & _
					"VALUES (@Name, @CustomerTypeID, @UpdatedOn, @UpdatedBy, @CreatedOn, @CreatedBy, @Version, @System, @ExternalReference" & _
					", @CurrencyID, @TaxCodeID, @PaymentTermsID, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix)"

			'create new connection and command and open connection
			Using cnSQL As New SqlClient.SqlConnection(g_strConnectionStringBrivoRix)
				' Opening one connection for both commands keeps the insert and the identity query
				' in one session, which @@Identity depends on to return this insert's key.
				cnSQL.Open()
				' The Using disposes the insert command even when ExecuteNonQuery throws, before
				' control reaches the Catch.
				Using cmdSQL As New SqlClient.SqlCommand(strSQL, cnSQL)

					'add user-specified parameters
					With cmdSQL
						.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
						' A nullable argument without a value is sent as DBNull.Value, which SQL
						' Server stores as NULL; with a value, assigning the Integer? to Value
						' boxes the underlying Integer. Example: intCustomerTypeID = Nothing
						' stores NULL, intCustomerTypeID = 3 stores 3.
						If intCustomerTypeID.HasValue = False Then
							.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = DBNull.Value
						Else
							.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = intCustomerTypeID
						End If
						If dtUpdatedOn.HasValue = False Then
							.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
						Else
							.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
						End If
						' Only a Nothing string maps to NULL; an empty string is passed through
						' and stored as an empty string, so a caller that wants NULL in UpdatedBy
						' must pass Nothing.
						If strUpdatedBy Is Nothing Then
							.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
						End If
						If dtCreatedOn.HasValue = False Then
							.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
						Else
							.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
						End If
						If strCreatedBy Is Nothing Then
							.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
						End If
						' Version has no null branch because the argument is a plain Integer, so
						' this column always receives a number, and an unset variable arrives as
						' 0, not NULL.
						.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
						' Byte? is bound as TINYINT, whose range of 0 to 255 matches Byte, so a
						' present value always fits the declared type.
						If bytSystem.HasValue = False Then
							.Parameters.Add("@System", SqlDbType.TinyInt).Value = DBNull.Value
						Else
							.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
						End If
						If strExternalReference Is Nothing Then
							.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
						End If
						' CurrencyID, like Version, is a non-nullable Integer and is therefore
						' always sent as a number.
						.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
						If intTaxCodeID.HasValue = False Then
							.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
						Else
							.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
						End If
						If intPaymentTermsID.HasValue = False Then
							.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
						Else
							.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
						End If
						' EDIFileFormat follows the same nullable rule: no value becomes NULL, any
						' value is stored as given with no range check here.
						If intEDIFileFormat.HasValue = False Then
							.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
						Else
							.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
						End If
						If strEDIReference Is Nothing Then
							.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
						End If
						If strEDIEMail Is Nothing Then
							.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
						End If
						' Each of the remaining string columns uses the same rule as UpdatedBy:
						' Nothing becomes NULL, anything else is stored as is.
						If strEDISubjectHeaderSuffix Is Nothing Then
							.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
						End If
						'execute query
						.ExecuteNonQuery()
					End With
				End Using

				'get identity value from database
				Using cmdScalar As New SqlClient.SqlCommand("SELECT @@Identity", cnSQL)
					' @@Identity is the last identity value generated in the session. SQL Server
					' returns it as numeric, which ExecuteScalar hands back as a Decimal and CInt
					' converts; a new key of 42 arrives as 42D and is returned as 42. If no
					' identity value has been generated in the session, the result is DBNull and
					' CInt throws, which the Catch wraps.
					intNewID = CInt(cmdScalar.ExecuteScalar)
				End Using

				'cleanup
				cnSQL.Close()
			End Using

			'return identity value
			Return intNewID

		Catch ex As System.Threading.ThreadAbortException
			' A ThreadAbortException is rethrown unchanged with Throw, so an aborting thread is
			' not reported as an insert failure; the runtime would raise it again at the end of
			' the Catch anyway.
			Throw
		Catch ex As Exception
			' Wrapping prefixes the message with the method name and keeps the original as
			' InnerException, where callers find the SqlException detail. If the insert succeeded
			' but the identity read failed, the row remains in the table even though the caller
			' gets an exception.
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)
		End Try

	End Function

	''' <summary>
	''' Inserts record to table "Customer" using given values for all fields including key field(s)
	''' </summary>
	''' <param name="intCustomerID"></param>
	''' <param name="strName"></param>
	''' <param name="intCustomerTypeID"></param>
	''' <param name="dtUpdatedOn"></param>
	''' <param name="strUpdatedBy"></param>
	''' <param name="dtCreatedOn"></param>
	''' <param name="strCreatedBy"></param>
	''' <param name="intVersion"></param>
	''' <param name="bytSystem"></param>
	''' <param name="strExternalReference"></param>
	''' <param name="intCurrencyID"></param>
	''' <param name="intTaxCodeID"></param>
	''' <param name="intPaymentTermsID"></param>
	''' <param name="intEDIFileFormat"></param>
	''' <param name="strEDIReference"></param>
	''' <param name="strEDIEMail"></param>
	''' <param name="strEDISubjectHeaderSuffix"></param>
	''' <remarks></remarks>
	Friend Shared Sub Insert(ByVal intCustomerID As Integer, ByVal strName As String, ByVal intCustomerTypeID As Integer?, ByVal dtUpdatedOn As Date?, ByVal strUpdatedBy As String, ByVal dtCreatedOn As Date?, ByVal strCreatedBy As String, ByVal intVersion As Integer, ByVal bytSystem As Byte?, ByVal strExternalReference As String, ByVal intCurrencyID As Integer, ByVal intTaxCodeID As Integer?, ByVal intPaymentTermsID As Integer?, ByVal intEDIFileFormat As Integer?, ByVal strEDIReference As String, ByVal strEDIEMail As String, ByVal strEDISubjectHeaderSuffix As String)

		' Same statement as the identity-returning overload plus an explicit CustomerID, so the
		' caller chooses the key and nothing is read back. A key the table rejects surfaces as the
		' wrapped ApplicationException.
		Dim strSQL As String

		Try

			' CustomerID leads both the column list and the VALUES list; keeping the two lists
			' aligned is what ties each parameter to its column.
			strSQL = "INSERT INTO [Customer] ([CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], " & _
					"[CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " & _
					"[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix]) " & _
					"VALUES (@CustomerID, @Name, @CustomerTypeID, @UpdatedOn, @UpdatedBy, @CreatedOn, @CreatedBy, @Version, " & _
					"@System, @ExternalReference, @CurrencyID, @TaxCodeID, @PaymentTermsID, @EDIFileFormat, @EDIReference, " & _
					"@EDIEMail, @EDISubjectHeaderSuffix)"

			'create new connection and command and open connection
			Using cnSQL As New SqlClient.SqlConnection(g_strConnectionStringBrivoRix)
				cnSQL.Open()
				Using cmdSQL As New SqlClient.SqlCommand(strSQL, cnSQL)

					'add user-specified parameters
					With cmdSQL
						' CustomerID is a plain Integer and always sent as a value; since
						' parameters match by name, its position among the Add calls has no
						' effect.
						.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
						.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
						If intCustomerTypeID.HasValue = False Then
							.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = DBNull.Value
						Else
							.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = intCustomerTypeID
						End If
						' The date columns follow the nullable rule: no value is sent as NULL, a
						' value is sent as SQL DATETIME.
						If dtUpdatedOn.HasValue = False Then
							.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
						Else
							.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
						End If
						If strUpdatedBy Is Nothing Then
							.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
						End If
						If dtCreatedOn.HasValue = False Then
							.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
						Else
							.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
						End If
						If strCreatedBy Is Nothing Then
							.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
						End If
						.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
						' System is bound as TINYINT; an absent Byte? becomes NULL.
						If bytSystem.HasValue = False Then
							.Parameters.Add("@System", SqlDbType.TinyInt).Value = DBNull.Value
						Else
							.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
						End If
						If strExternalReference Is Nothing Then
							.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
						End If
						.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
						If intTaxCodeID.HasValue = False Then
							.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
						Else
							.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
						End If
						If intPaymentTermsID.HasValue = False Then
							.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
						Else
							.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
						End If
						If intEDIFileFormat.HasValue = False Then
							.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
						Else
							.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
						End If
						If strEDIReference Is Nothing Then
							.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
						End If
						If strEDIEMail Is Nothing Then
							.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
						End If
						If strEDISubjectHeaderSuffix Is Nothing Then
							.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
						End If
						' The affected-row count from ExecuteNonQuery is discarded; success is
						' signalled only by the absence of an exception.
						.ExecuteNonQuery()
					End With
				End Using

				'cleanup
				cnSQL.Close()
			End Using

		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' Inserts record to table "Customer" using given values for all fields except key field(s), then updates given datarow with new identity value (for an Autoincrement key field)
	''' </summary>
	''' <param name="drRow">a System.Data.DataRow containing values to be inserted</param>
	''' <remarks></remarks>
	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbSMCustomer.clsDrSMCustomer)

		' Row-based counterpart of the identity-returning Insert. Values come from drRow, and the
		' new key is written back into drRow("CustomerID"), so the caller sees it on the same row
		' object rather than as a return value.
		Dim strSQL As String

		Try

			strSQL = "INSERT INTO [Customer] ([Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], " & _
					"[Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], " & _
					"[EDISubjectHeaderSuffix]) " & _
					"VALUES (@Name, @CustomerTypeID, @UpdatedOn, @UpdatedBy, @CreatedOn, @CreatedBy, @Version, @System, @ExternalReference" & _
					", @CurrencyID, @TaxCodeID, @PaymentTermsID, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix)"

			'create new connection and command and open connection
			Using cnSQL As New SqlClient.SqlConnection(g_strConnectionStringBrivoRix)
				cnSQL.Open()
				Using cmdSQL As New SqlClient.SqlCommand(strSQL, cnSQL)

					'add user-specified parameters
					With cmdSQL
						' Row values are assigned as they are, without the Nothing and HasValue
						' branches of the argument overloads. A DBNull.Value already in the row is
						' sent as SQL NULL, and a value of the wrong type fails only when the
						' command is executed.
						.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
						.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = drRow("CustomerTypeID")
						.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
						.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
						.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
						.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
						.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
						' System is declared TINYINT here too, so a row value outside 0 to 255
						' cannot be sent and makes the execution fail.
						.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
						.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
						.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
						.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
						.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
						.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
						.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
						.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
						.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
						'execute query
						.ExecuteNonQuery()
					End With
				End Using

				'get identity value from database
				Using cmdScalar As New SqlClient.SqlCommand("SELECT @@Identity", cnSQL)
					' The raw ExecuteScalar result, a Decimal or DBNull, is stored without CInt;
					' any conversion to the CustomerID column type is left to the row's indexer.
					' The row is changed only after the insert has succeeded.
					drRow("CustomerID") = cmdScalar.ExecuteScalar
				End Using

				'cleanup
				cnSQL.Close()
			End Using

		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			' The message names InsertAutoKeys so a failure can be traced to the row-based path.
			Throw New ApplicationException("clsDbSMCustomer.InsertAutoKeys: Error inserting record to table ""Customer"": " & ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' Inserts row to table "Customer" from given datarow
	''' </summary>
	''' <param name="drRow">System.Data.DataRow containing values to insert</param>
	''' <remarks></remarks>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbSMCustomer.clsDrSMCustomer)

		' Row-based counterpart of the key-supplying Insert: CustomerID is read from drRow and
		' sent like every other column, and no identity is queried, so drRow is only read, never
		' changed.
		Dim strSQL As String

		Try

			strSQL = "INSERT INTO [Customer] ([CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], " & _
					"[CreatedBy], [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " & _
					"[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix]) " & _
					"VALUES (@CustomerID, @Name, @CustomerTypeID, @UpdatedOn, @UpdatedBy, @CreatedOn, @CreatedBy, @Version, " & _
					"@System, @ExternalReference, @CurrencyID, @TaxCodeID, @PaymentTermsID, @EDIFileFormat, @EDIReference, " & _
					"@EDIEMail, @EDISubjectHeaderSuffix)"

			'create new connection and command and open connection
			Using cnSQL As New SqlClient.SqlConnection(g_strConnectionStringBrivoRix)
				cnSQL.Open()
				Using cmdSQL As New SqlClient.SqlCommand(strSQL, cnSQL)

					'add user-specified parameters
					With cmdSQL
						' A DBNull CustomerID in the row is sent as NULL for the key column, which
						' succeeds only if the table accepts it.
						.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow("CustomerID")
						.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
						.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = drRow("CustomerTypeID")
						.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
						.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
						.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
						.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
						.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
						.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
						.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
						.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
						.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
						.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
						.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
						.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
						.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
						.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
						'execute query
						.ExecuteNonQuery()
					End With
				End Using

				'cleanup
				cnSQL.Close()
			End Using

		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' Inserts record to table "Customer" using given connection and values for all fields except key field(s), then returns new identity value (for an Autoincrement key field)
	''' </summary>
	''' <param name="scConnection"></param>
	''' <param name="strName"></param>
	''' <param name="intCustomerTypeID"></param>
	''' <param name="dtUpdatedOn"></param>
	''' <param name="strUpdatedBy"></param>
	''' <param name="dtCreatedOn"></param>
	''' <param name="strCreatedBy"></param>
	''' <param name="intVersion"></param>
	''' <param name="bytSystem"></param>
	''' <param name="strExternalReference"></param>
	''' <param name="intCurrencyID"></param>
	''' <param name="intTaxCodeID"></param>
	''' <param name="intPaymentTermsID"></param>
	''' <param name="intEDIFileFormat"></param>
	''' <param name="strEDIReference"></param>
	''' <param name="strEDIEMail"></param>
	''' <param name="strEDISubjectHeaderSuffix"></param>
	''' <returns></returns>
	''' <remarks>Created from template</remarks>
	Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal strName As String, ByVal intCustomerTypeID As Integer?, ByVal dtUpdatedOn As Date?, ByVal strUpdatedBy As String, ByVal dtCreatedOn As Date?, ByVal strCreatedBy As String, ByVal intVersion As Integer, ByVal bytSystem As Byte?, ByVal strExternalReference As String, ByVal intCurrencyID As Integer, ByVal intTaxCodeID As Integer?, ByVal intPaymentTermsID As Integer?, ByVal intEDIFileFormat As Integer?, ByVal strEDIReference As String, ByVal strEDIEMail As String, ByVal strEDISubjectHeaderSuffix As String) As Integer

		' Performs the same insert and identity read as the first overload, but on scConnection
		' supplied by the caller. The caller must open it beforehand and owns closing and
		' disposing it, because only the commands are disposed here. Keeping one connection open
		' lets several inserts share a session, and each call's identity read runs in that session
		' straight after its own insert.
		Dim strSQL As String
		Dim intNewID As Integer

		Try

			strSQL = "INSERT INTO [Customer] ([Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy], " & _
					"[Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], [EDIFileFormat], [EDIReference], [EDIEMail], " & _
					"[EDISubjectHeaderSuffix]) " & _
					"VALUES (@Name, @CustomerTypeID, @UpdatedOn, @UpdatedBy, @CreatedOn, @CreatedBy, @Version, @System, @ExternalReference" & _
					", @CurrencyID, @TaxCodeID, @PaymentTermsID, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix)"

			'create new command on the given connection
			Using cmdSQL As New SqlClient.SqlCommand(strSQL, scConnection)

				'add user-specified parameters
				With cmdSQL
					' The command gets no Transaction, so if the caller has begun a SqlTransaction
					' on scConnection, SqlClient raises InvalidOperationException on execution,
					' which is wrapped like any other error.
					.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					If intCustomerTypeID.HasValue = False Then
						.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = DBNull.Value
					Else
						.Parameters.Add("@CustomerTypeID", SqlDbType.Int).Value = intCustomerTypeID
					End If
					If dtUpdatedOn.HasValue = False Then
						.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
					Else
						.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
					End If
					If strUpdatedBy Is Nothing Then
						.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
					End If
					If dtCreatedOn.HasValue = False Then
						.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
					Else
						.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
					End If
					If strCreatedBy Is Nothing Then
						.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
					End If
					' Version and CurrencyID are sent unconditionally here as in the other
					' overloads.
					.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
					If bytSystem.HasValue = False Then
						.Parameters.Add("@System", SqlDbType.TinyInt).Value = DBNull.Value
					Else
						.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
					End If
					If strExternalReference Is Nothing Then
						.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
					End If
					.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
					If intTaxCodeID.HasValue = False Then
						.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
					Else
						.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
					End If
					If intPaymentTermsID.HasValue = False Then
						.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
					Else
						.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
					End If
					If intEDIFileFormat.HasValue = False Then
						.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
					Else
						.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
					End If
					If strEDIReference Is Nothing Then
						.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
					End If
					If strEDIEMail Is Nothing Then
						.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
					End If
					If strEDISubjectHeaderSuffix Is Nothing Then
						.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
					End If
					'execute query
					.ExecuteNonQuery()
				End With
			End Using

			'get identity value from database
			Using cmdScalar As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
				' The identity is read in the caller's session immediately after the insert. The
				' same Decimal-to-Integer conversion and DBNull failure apply as in the first
				' overload.
				intNewID = CInt(cmdScalar.ExecuteScalar)
			End Using

			'cleanup
			'connection will be closed by the calling function

			'return identity value
			Return intNewID

		Catch ex As System.Threading.ThreadAbortException
			' On any exception, scConnection is left in whatever state it was, still owned by the
			' caller; this method neither closes it nor undoes a completed insert.
			Throw
		Catch ex As Exception
			' The message reads the same as the other Insert overloads, so the stack trace in
			' InnerException is what tells them apart.
			Throw New ApplicationException("clsDbSMCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)
		End Try

	End Function

	#End Region 'Manipulation (INSERT/UPDATE/DELETE) Methods

End Class
