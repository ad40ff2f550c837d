' Writes one new row to the Supplier table over a caller-supplied SqlConnection, through three
' parameterised INSERT paths. One path takes each column as a separate argument, another copies a
' supplier row object and lets the database assign SupplierID before reading it back, and the
' third copies the row including its own SupplierID. All three bind the same thirty-odd columns
' with explicit SqlDbType values. None of them opens, closes or disposes the connection, and all
' wrap any failure except a thread abort in an ApplicationException that carries the original as
' InnerException.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier

#Region " INSERT METHODS "

	''' <summary>
	''' Inserts a Supplier row from discrete arguments, with SupplierID chosen by the caller.
	''' Non-nullable arguments such as intCurrencyID, bytSystem and blnIsMill are always sent as
	''' values. Nullable value types and strings are sent as SQL NULL when they are Nothing. For
	''' example, intTaxCodeID = Nothing stores NULL in TaxCodeID, while intTaxCodeID = 7 stores 7.
	''' The connection must already be open, because ExecuteNonQuery runs on it directly. It also
	''' picks up whatever transaction state the caller has set up on it.
	''' </summary>
	Friend Overloads Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal intSupplierID As Integer, ByVal strName As String, ByVal intSupplierTypeID As Int32?, ByVal intCurrencyID As Integer, ByVal strExternalReference As String, ByVal intTaxCodeID As Int32?, ByVal strCreatedBy As String, ByVal dtCreatedOn As DateTime?, ByVal strUpdatedBy As String, ByVal dtUpdatedOn As DateTime?, ByVal bytSystem As Byte, ByVal bytSystemKey As Byte, ByVal intVersion As Integer, ByVal intPaymentTermsID As Int32?, ByVal blnIsMill As Boolean, ByVal blnIsTransport As Boolean, ByVal intEDIFileFormat As Int32?, ByVal strEDIReference As String, ByVal strEDIEMail As String, ByVal strEDISubjectHeaderSuffix As String, ByVal strRollRefReference As String, ByVal strRollRefEDIEmail As String, ByVal intRollReferenceInterface As Int32?, ByVal strPOEDIReference As String, ByVal strPOEDIEmail As String, ByVal intPOEDIInterfaceOut As Int32?, ByVal intPOEDIInterfaceIn As Int32?, ByVal strPOEDIReferenceReturn As String, ByVal strPOEDIEmailReturn As String, ByVal intFacilityID As Int32?, ByVal blnIsEstimateSupplier As Boolean?)

		Try

			' The column list and the VALUES placeholder list must stay the same length and in the
			' same order. Parameters are matched to placeholders by name, so the order of the Add
			' calls below does not matter. Each placeholder still needs exactly one Add, or the
			' server rejects the statement. Adding a column means editing the column list, the
			' VALUES list and the parameter block in all three methods of this file.
			Dim strSQL As String = "INSERT INTO [Supplier] " & _
				 "([SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier]) " & _
				 "VALUES (@SupplierID, @Name, @SupplierTypeID, @CurrencyID, @ExternalReference, @TaxCodeID, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @System, @SystemKey, @Version, @PaymentTermsID, @IsMill, @IsTransport, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix, @RollRefReference, @RollRefEDIEmail, @RollReferenceInterface, @POEDIReference, @POEDIEmail, @POEDIInterfaceOut, @POEDIInterfaceIn, @POEDIReferenceReturn, @POEDIEmailReturn, @FacilityID, @IsEstimateSupplier)"

			' Using disposes only the command. The connection passed in stays open and remains
			' owned by the caller.
			Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)

				' SupplierID is bound from the argument, so the key comes from the caller here, in
				' contrast to InsertAutoKeys, which leaves it to the database.
				cmdToExecute.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
				' Name gets no Nothing-to-DBNull substitution, unlike the optional string columns
				' that follow, so callers are expected to pass a real value.
				cmdToExecute.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
				' Each optional column uses the same one-line If/Else. If the argument is Nothing,
				' the parameter is bound to DBNull.Value, otherwise to the argument itself. Only
				' one branch runs, so each name is added to the collection exactly once.
				If (intSupplierTypeID Is Nothing) Then cmdToExecute.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = intSupplierTypeID
				cmdToExecute.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
				If (strExternalReference Is Nothing) Then cmdToExecute.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
				If (intTaxCodeID Is Nothing) Then cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
				If (strCreatedBy Is Nothing) Then cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
				' DateTime? is bound as SqlDbType.DateTime. A date outside the SQL datetime range
				' fails at execution, and the outer catch wraps that failure.
				If (dtCreatedOn Is Nothing) Then cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
				If (strUpdatedBy Is Nothing) Then cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
				If (dtUpdatedOn Is Nothing) Then cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
				' Byte maps to TinyInt, so the 0 to 255 range of bytSystem and bytSystemKey
				' matches the column type exactly.
				cmdToExecute.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
				cmdToExecute.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = bytSystemKey
				cmdToExecute.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
				If (intPaymentTermsID Is Nothing) Then cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
				' Plain Boolean arguments always bind as Bit 1 or 0, so IsMill and IsTransport can
				' never be NULL on this path.
				cmdToExecute.Parameters.Add("@IsMill", SqlDbType.Bit).Value = blnIsMill
				cmdToExecute.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = blnIsTransport
				If (intEDIFileFormat Is Nothing) Then cmdToExecute.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
				If (strEDIReference Is Nothing) Then cmdToExecute.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
				If (strEDIEMail Is Nothing) Then cmdToExecute.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
				If (strEDISubjectHeaderSuffix Is Nothing) Then cmdToExecute.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
				If (strRollRefReference Is Nothing) Then cmdToExecute.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = strRollRefReference
				If (strRollRefEDIEmail Is Nothing) Then cmdToExecute.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = strRollRefEDIEmail
				If (intRollReferenceInterface Is Nothing) Then cmdToExecute.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = intRollReferenceInterface
				If (strPOEDIReference Is Nothing) Then cmdToExecute.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = strPOEDIReference
				If (strPOEDIEmail Is Nothing) Then cmdToExecute.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = strPOEDIEmail
				If (intPOEDIInterfaceOut Is Nothing) Then cmdToExecute.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = intPOEDIInterfaceOut
				If (intPOEDIInterfaceIn Is Nothing) Then cmdToExecute.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = intPOEDIInterfaceIn
				If (strPOEDIReferenceReturn Is Nothing) Then cmdToExecute.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = strPOEDIReferenceReturn
				If (strPOEDIEmailReturn Is Nothing) Then cmdToExecute.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = strPOEDIEmailReturn
				If (intFacilityID Is Nothing) Then cmdToExecute.Parameters.Add("@FacilityID", SqlDbType.Int).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@FacilityID", SqlDbType.Int).Value = intFacilityID
				' IsEstimateSupplier is the one nullable Boolean. Nothing stores NULL, True stores
				' 1 and False stores 0.
				If (blnIsEstimateSupplier Is Nothing) Then cmdToExecute.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = DBNull.Value Else cmdToExecute.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = blnIsEstimateSupplier
				' Exactly one row is written. The affected-row count returned by ExecuteNonQuery
				' is not checked.
				cmdToExecute.ExecuteNonQuery()

			End Using

		Catch ex As System.Threading.ThreadAbortException

			' A thread abort is rethrown unchanged so that it is not wrapped in an
			' ApplicationException, which would hide its type from callers.
			Throw

		Catch ex As Exception

			' Every other failure is wrapped with the method and table name prepended to the
			' original message. The original exception is kept as InnerException so its
			' SqlException details, such as a key or constraint violation, can still be inspected.
			' For example, a duplicate SupplierID surfaces as an ApplicationException whose
			' InnerException is the server error.
			Throw New ApplicationException("clsDbSMSupplier.Insert: Error inserting record to table ""Supplier"": " & ex.Message, ex)

		End Try

	End Sub

	''' <summary>
	''' Inserts a supplier row taken from a row object and lets the database generate SupplierID. It
	''' then writes the new key back into drRow("SupplierID"), so the caller's row holds the stored
	''' key when the method returns. The connection must be open, and both commands must run on this
	''' same connection for the key lookup to work.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbSMSupplier.clsDrSMSupplier)

		Try

			' SupplierID is left out of both the column list and the VALUES list, so the server
			' supplies the key.
			Dim strSQL As String = "INSERT INTO [Supplier] " & _
				 "([Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier]) " & _
				 "VALUES (@Name, @SupplierTypeID, @CurrencyID, @ExternalReference, @TaxCodeID, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @System, @SystemKey, @Version, @PaymentTermsID, @IsMill, @IsTransport, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix, @RollRefReference, @RollRefEDIEmail, @RollReferenceInterface, @POEDIReference, @POEDIEmail, @POEDIInterfaceOut, @POEDIInterfaceIn, @POEDIReferenceReturn, @POEDIEmailReturn, @FacilityID, @IsEstimateSupplier)"

			Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)

				' Values are copied from the row by column name with no Nothing checks. A column
				' holding DBNull in the row is passed straight through and stored as SQL NULL, so
				' the row's own nulls decide which columns end up empty.
				cmdToExecute.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				cmdToExecute.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = drRow("SupplierTypeID")
				cmdToExecute.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				cmdToExecute.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				' System and SystemKey are bound as TinyInt, so the row must hold values in the 0
				' to 255 range.
				cmdToExecute.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				cmdToExecute.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = drRow("SystemKey")
				cmdToExecute.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				' IsMill and IsTransport are bound as Bit from whatever the row holds, including
				' DBNull.
				cmdToExecute.Parameters.Add("@IsMill", SqlDbType.Bit).Value = drRow("IsMill")
				cmdToExecute.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = drRow("IsTransport")
				cmdToExecute.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				cmdToExecute.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				cmdToExecute.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				cmdToExecute.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
				cmdToExecute.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = drRow("RollRefReference")
				cmdToExecute.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = drRow("RollRefEDIEmail")
				cmdToExecute.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = drRow("RollReferenceInterface")
				cmdToExecute.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = drRow("POEDIReference")
				cmdToExecute.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = drRow("POEDIEmail")
				cmdToExecute.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = drRow("POEDIInterfaceOut")
				cmdToExecute.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = drRow("POEDIInterfaceIn")
				cmdToExecute.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = drRow("POEDIReferenceReturn")
				cmdToExecute.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = drRow("POEDIEmailReturn")
				cmdToExecute.Parameters.Add("@FacilityID", SqlDbType.Int).Value = drRow("FacilityID")
				' IsEstimateSupplier is the last of the thirty bound columns, matching the end of
				' the VALUES list.
				cmdToExecute.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = drRow("IsEstimateSupplier")
				' The INSERT must finish before the identity lookup below runs, because that
				' lookup reports the last identity value generated on this session.
				cmdToExecute.ExecuteNonQuery()

			End Using

			' Get last IDENTITY inserted
			Using cmdSelect As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection)
				' SELECT @@Identity runs as a separate command on the same connection, and
				' therefore in the same session, as the INSERT. That session scope is why the same
				' connection object must be used for both commands. The scalar result is assigned
				' through the row indexer into SupplierID. For example, if the server generated
				' 1042 for the new row, drRow("SupplierID") holds that value afterwards.
				drRow("SupplierID") = cmdSelect.ExecuteScalar()
			End Using

		Catch ex As System.Threading.ThreadAbortException

			' A thread abort passes through unwrapped here as well. The row may already have been
			' inserted at that point even if SupplierID was not yet written back.
			Throw

		Catch ex As Exception

			' The wrapped message names InsertAutoKeys. A failure in either the INSERT or the
			' identity read surfaces through this handler.
			Throw New ApplicationException("clsDbSMSupplier.InsertAutoKeys: Error inserting record to table ""Supplier"": " & ex.Message, ex)

		End Try

	End Sub

	''' <summary>
	''' Inserts a supplier row taken from a row object, using the SupplierID already present in that
	''' row. No key is read back and the row is not modified. This is the row-based counterpart of
	''' the argument-based Insert overload. The connection must already be open.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbSMSupplier.clsDrSMSupplier)

		Try

			' The column list includes SupplierID, unlike InsertAutoKeys, so both lists here have
			' thirty-one entries.
			Dim strSQL As String = "INSERT INTO [Supplier] " & _
				 "([SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier]) " & _
				 "VALUES (@SupplierID, @Name, @SupplierTypeID, @CurrencyID, @ExternalReference, @TaxCodeID, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @System, @SystemKey, @Version, @PaymentTermsID, @IsMill, @IsTransport, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix, @RollRefReference, @RollRefEDIEmail, @RollReferenceInterface, @POEDIReference, @POEDIEmail, @POEDIInterfaceOut, @POEDIInterfaceIn, @POEDIReferenceReturn, @POEDIEmailReturn, @FacilityID, @IsEstimateSupplier)"

			Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)

				' The key is taken from the row as is. If the row holds DBNull, the statement
				' tries to store NULL in SupplierID, and the outcome depends on the column's
				' constraints on the server.
				cmdToExecute.Parameters.Add("@SupplierID", SqlDbType.Int).Value = drRow("SupplierID")
				' The remaining columns are bound exactly as in InsertAutoKeys: values are copied
				' by column name and DBNull stays DBNull.
				cmdToExecute.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				cmdToExecute.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = drRow("SupplierTypeID")
				cmdToExecute.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				cmdToExecute.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				cmdToExecute.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				cmdToExecute.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				cmdToExecute.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				cmdToExecute.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				cmdToExecute.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				cmdToExecute.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				cmdToExecute.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = drRow("SystemKey")
				cmdToExecute.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				cmdToExecute.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				cmdToExecute.Parameters.Add("@IsMill", SqlDbType.Bit).Value = drRow("IsMill")
				cmdToExecute.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = drRow("IsTransport")
				cmdToExecute.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				cmdToExecute.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				cmdToExecute.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				cmdToExecute.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
				cmdToExecute.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = drRow("RollRefReference")
				cmdToExecute.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = drRow("RollRefEDIEmail")
				cmdToExecute.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = drRow("RollReferenceInterface")
				cmdToExecute.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = drRow("POEDIReference")
				cmdToExecute.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = drRow("POEDIEmail")
				cmdToExecute.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = drRow("POEDIInterfaceOut")
				cmdToExecute.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = drRow("POEDIInterfaceIn")
				cmdToExecute.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = drRow("POEDIReferenceReturn")
				cmdToExecute.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = drRow("POEDIEmailReturn")
				cmdToExecute.Parameters.Add("@FacilityID", SqlDbType.Int).Value = drRow("FacilityID")
				cmdToExecute.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = drRow("IsEstimateSupplier")
				' Only the INSERT runs. drRow is left as it was, because its SupplierID already
				' matches what was written.
				cmdToExecute.ExecuteNonQuery()

			End Using

		Catch ex As System.Threading.ThreadAbortException

			' A thread abort passes through unwrapped, in the same way as the other two methods.
			Throw

		Catch ex As Exception

			' Other errors are wrapped with the same message prefix text used by the
			' argument-based Insert overload, with the original exception kept as InnerException.
			Throw New ApplicationException("clsDbSMSupplier.Insert: Error inserting record to table ""Supplier"": " & ex.Message, ex)

		End Try

	End Sub

#End Region

End Class
