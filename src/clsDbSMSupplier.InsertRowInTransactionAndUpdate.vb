' Writes Supplier rows to SQL Server through parameterized INSERT and UPDATE statements. The two
' insert routines run on a connection and transaction supplied by the caller and read their values
' from a clsDrSMSupplier row by column name. The update routine opens its own connection and takes
' each column as a separate argument. InsertAutoKeys lets the database assign SupplierID and then
' copies that key back into the row inside the same transaction, while InsertManualKeys writes the
' SupplierID already held in the row. All three let ThreadAbortException pass unchanged and wrap
' any other failure in an ApplicationException that carries the method name and the original
' message.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier

#Region "Action Methods"

#Region "Insert Methods"

	''' <summary>
	''' Inserts a new Supplier row without a SupplierID column, so the table's identity supplies the
	''' key, then stores that key in drRow("SupplierID"). The caller must pass an open connection
	''' and a transaction bound to it, and it commits or rolls back that transaction. Both commands
	''' here are enlisted in it, so rolling back also undoes the insert whose key was already copied
	''' into drRow.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSMSupplier)

		Try

			' The column list and the VALUES list must stay in the same order and count, because
			' SQL Server pairs them by position. Each @name must also match a parameter added
			' below. Adding a column means editing both lists and the parameter block, and the
			' same holds in InsertManualKeys.
			Dim strInsertQuery As String = "INSERT INTO [Supplier] ([Name], [SupplierTypeID], [CurrencyID], " & _
				"[ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], " & _
				"[SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], " & _
                "[EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], " & _
                "[RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], " & _
                "[POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier]) VALUES (@Name, @SupplierTypeID, " & _
                "@CurrencyID, @ExternalReference, @TaxCodeID, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @System, " & _
                "@SystemKey, @Version, @PaymentTermsID, @IsMill, @IsTransport, @EDIFileFormat, @EDIReference, @EDIEMail, " & _
                "@EDISubjectHeaderSuffix, @RollRefReference, @RollRefEDIEmail, @RollReferenceInterface, @POEDIReference, " & _
                "@POEDIEmail, @POEDIInterfaceOut, @POEDIInterfaceIn, @POEDIReferenceReturn, @POEDIEmailReturn, @FacilityID, @IsEstimateSupplier)"

			' The command is given the transaction explicitly. SqlClient rejects a command that
			' runs on a connection with a pending local transaction unless the command is enlisted
			' in it.
			Using cmdCommand As New SqlCommand(strInsertQuery, scConnection, stTransaction)

				' Values are copied from drRow unchanged. A DBNull stored in the row is sent as
				' SQL NULL. NVarChar parameters are given no size, so SqlClient infers the size
				' from each value's length.
				cmdCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				cmdCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = drRow("SupplierTypeID")
				cmdCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				cmdCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				cmdCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				cmdCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				' CreatedOn and UpdatedOn use SqlDbType.DateTime, so the stored values are rounded
				' to SQL datetime precision and must fall inside that type's date range.
				cmdCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				cmdCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				cmdCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				' System and SystemKey are sent as TinyInt, so the values held in the row must fit
				' the range 0 to 255 or the conversion fails when the command executes.
				cmdCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				cmdCommand.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = drRow("SystemKey")
				cmdCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				cmdCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				' Bit parameters take a Boolean from the row. For example, True is stored as 1 and
				' False as 0.
				cmdCommand.Parameters.Add("@IsMill", SqlDbType.Bit).Value = drRow("IsMill")
				cmdCommand.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = drRow("IsTransport")
				cmdCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				cmdCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				cmdCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				cmdCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
				cmdCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = drRow("RollRefReference")
				cmdCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = drRow("RollRefEDIEmail")
				cmdCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = drRow("RollReferenceInterface")
				cmdCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = drRow("POEDIReference")
				cmdCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = drRow("POEDIEmail")
				cmdCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = drRow("POEDIInterfaceOut")
				cmdCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = drRow("POEDIInterfaceIn")
                cmdCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = drRow("POEDIReferenceReturn")
                cmdCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = drRow("POEDIEmailReturn")
                cmdCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = drRow("FacilityID")
                cmdCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = drRow("IsEstimateSupplier")

                ' The number of affected rows is not checked. If the database rejects the insert,
                ' for example because of a constraint violation, ExecuteNonQuery throws and the
                ' catch below wraps the error.
                cmdCommand.ExecuteNonQuery()

			End Using

			' The identity query must run on the same connection and transaction as the insert.
			' @@Identity is tracked per session, so a separate connection would not see the value
			' this insert produced.
			Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)

				' @@Identity is typed numeric, so ExecuteScalar returns a boxed Decimal, not an
				' Integer. For example, if the new row gets identity 42, drRow("SupplierID")
				' receives Decimal 42. What the row does with that value depends on its column
				' type.
				drRow("SupplierID") = cmdIdentity.ExecuteScalar()

			End Using

		Catch exAbort As System.Threading.ThreadAbortException

			' This Catch comes before the general one so that a thread abort is rethrown as is and
			' never wrapped in an ApplicationException. The general Catch below would otherwise
			' match it first.
			Throw

		Catch ex As Exception

			' The wrapper keeps the original exception as InnerException and adds its message
			' after a prefix naming the method and table. Callers can read the SqlException
			' details from InnerException.
			Throw New ApplicationException("clsDbSMSupplier.InsertAutoKeys: Error inserting record to table ""Supplier"": " & ex.Message, ex)

		End Try

	End Sub

	''' <summary>
	''' Inserts a Supplier row using the SupplierID already present in drRow instead of letting the
	''' identity assign one. No key is read back. As with InsertAutoKeys, the caller owns the open
	''' connection and the transaction. If SupplierID is an identity column, the database accepts an
	''' explicit value only while the table allows identity insert, and a duplicate key makes the
	''' insert fail.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSMSupplier)

		Try

			' This list matches the one in InsertAutoKeys except that SupplierID is added at the
			' head of both the column and VALUES lists. The positions must stay aligned with each
			' other.
			Dim strInsertQuery As String = "INSERT INTO [Supplier] ([SupplierID], [Name], [SupplierTypeID], " & _
				"[CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
				"[System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], " & _
                "[EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], " & _
                "[POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], " & _
                "[POEDIEmailReturn], [FacilityID], [IsEstimateSupplier]) VALUES (@SupplierID, @Name, @SupplierTypeID, @CurrencyID, " & _
                "@ExternalReference, @TaxCodeID, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @System, @SystemKey, " & _
                "@Version, @PaymentTermsID, @IsMill, @IsTransport, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix, " & _
                "@RollRefReference, @RollRefEDIEmail, @RollReferenceInterface, @POEDIReference, @POEDIEmail, @POEDIInterfaceOut, " & _
                "@POEDIInterfaceIn, @POEDIReferenceReturn, @POEDIEmailReturn, @FacilityID, @IsEstimateSupplier)"

			Using cmdCommand As New SqlCommand(strInsertQuery, scConnection, stTransaction)

				' SupplierID is sent as Int from the row. A DBNull in the row is passed as NULL,
				' and a value outside the Int range fails when the command executes.
				cmdCommand.Parameters.Add("@SupplierID", SqlDbType.Int).Value = drRow("SupplierID")
				cmdCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				cmdCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = drRow("SupplierTypeID")
				cmdCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				cmdCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				cmdCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				cmdCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				cmdCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				cmdCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				cmdCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				cmdCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				cmdCommand.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = drRow("SystemKey")
				cmdCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				cmdCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				cmdCommand.Parameters.Add("@IsMill", SqlDbType.Bit).Value = drRow("IsMill")
				cmdCommand.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = drRow("IsTransport")
				cmdCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				cmdCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				cmdCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				cmdCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
				cmdCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = drRow("RollRefReference")
				cmdCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = drRow("RollRefEDIEmail")
				cmdCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = drRow("RollReferenceInterface")
				cmdCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = drRow("POEDIReference")
				cmdCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = drRow("POEDIEmail")
				cmdCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = drRow("POEDIInterfaceOut")
				cmdCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = drRow("POEDIInterfaceIn")
                cmdCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = drRow("POEDIReferenceReturn")
                cmdCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = drRow("POEDIEmailReturn")
                cmdCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = drRow("FacilityID")
                cmdCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = drRow("IsEstimateSupplier")

                ' Success is assumed when no exception is raised. The affected-row count is
                ' ignored.
                cmdCommand.ExecuteNonQuery()

			End Using

		Catch exAbort As System.Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			' The prefix reads "clsDbSMSupplier.Insert", not the method's full name. Anything that
			' searches logs by method name needs to match this text.
			Throw New ApplicationException("clsDbSMSupplier.Insert: Error inserting record to table ""Supplier"": " & ex.Message, ex)

		End Try

	End Sub

#End Region

#Region "Update Methods"

        ''' <summary>
        ''' Overwrites every non-key column of the Supplier row whose SupplierID equals
        ''' intSupplierID, so callers must pass the full current state, including CreatedBy and
        ''' CreatedOn. The update runs on its own new connection with no transaction, so it commits
        ''' as a single statement as soon as it executes. It cannot join an insert transaction that
        ''' is still open.
        ''' </summary>
        Friend Shared Sub Update(ByVal intSupplierID As Integer, ByVal strName As String, ByVal intSupplierTypeID As System.Nullable(Of Integer), ByVal intCurrencyID As Integer, ByVal strExternalReference As String, ByVal intTaxCodeID As System.Nullable(Of Integer), ByVal strCreatedBy As String, ByVal dtCreatedOn As System.Nullable(Of Date), ByVal strUpdatedBy As String, ByVal dtUpdatedOn As System.Nullable(Of Date), ByVal bytSystem As Byte, ByVal bytSystemKey As Byte, ByVal intVersion As Integer, ByVal intPaymentTermsID As System.Nullable(Of Integer), ByVal blnIsMill As Boolean, ByVal blnIsTransport As Boolean, ByVal intEDIFileFormat As System.Nullable(Of Integer), ByVal strEDIReference As String, ByVal strEDIEMail As String, ByVal strEDISubjectHeaderSuffix As String, ByVal strRollRefReference As String, ByVal strRollRefEDIEmail As String, ByVal intRollReferenceInterface As System.Nullable(Of Integer), ByVal strPOEDIReference As String, ByVal strPOEDIEmail As String, ByVal intPOEDIInterfaceOut As System.Nullable(Of Integer), ByVal intPOEDIInterfaceIn As System.Nullable(Of Integer), ByVal strPOEDIReferenceReturn As String, ByVal strPOEDIEmailReturn As String, ByVal intFacilityID As System.Nullable(Of Integer), ByVal blnIsEstimateSupplier As System.Nullable(Of Boolean))

		Try

			' The WHERE clause matches only on SupplierID. No Version or UpdatedOn comparison is
			' made, so the last caller to write wins, and Version is stored exactly as passed in.
			Dim strUpdateQuery As String = "UPDATE [Supplier] SET [Name] = @Name, [SupplierTypeID] = @SupplierTypeID, " & _
				"[CurrencyID] = @CurrencyID, [ExternalReference] = @ExternalReference, [TaxCodeID] = @TaxCodeID, " & _
				"[CreatedBy] = @CreatedBy, [CreatedOn] = @CreatedOn, [UpdatedBy] = @UpdatedBy, [UpdatedOn] = @UpdatedOn, " & _
				"[System] = @System, [SystemKey] = @SystemKey, [Version] = @Version, [PaymentTermsID] = @PaymentTermsID, " & _
                "[IsMill] = @IsMill, [IsTransport] = @IsTransport, [EDIFileFormat] = @EDIFileFormat, " & _
                "[EDIReference] = @EDIReference, [EDIEMail] = @EDIEMail, [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix, " & _
                "[RollRefReference] = @RollRefReference, [RollRefEDIEmail] = @RollRefEDIEmail, " & _
                "[RollReferenceInterface] = @RollReferenceInterface, [POEDIReference] = @POEDIReference, " & _
                "[POEDIEmail] = @POEDIEmail, [POEDIInterfaceOut] = @POEDIInterfaceOut, [POEDIInterfaceIn] = @POEDIInterfaceIn, " & _
                "[POEDIReferenceReturn] = @POEDIReferenceReturn, [POEDIEmailReturn] = @POEDIEmailReturn, [FacilityID] = @FacilityID, " & _
                "[IsEstimateSupplier] = @IsEstimateSupplier WHERE [SupplierID] = @SupplierID"

			' The module-level connection string chooses the database. The Using block disposes
			' the connection even when the command throws, which returns it to the pool.
			Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

				' The connection is opened here, just before use, and stays open only for this one
				' statement.
				scConnection.Open()

				' The command is built without a transaction, unlike the insert routines.
				Using cmdCommand As New SqlCommand(strUpdateQuery, scConnection)

					' The key parameter is always sent. It is the only value that chooses which
					' row is changed.
					cmdCommand.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
					' strName is sent without the Nothing-to-DBNull check the other strings
					' receive. A parameter whose Value is Nothing counts as not supplied, so
					' callers must pass a real string here.
					cmdCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					' Each nullable argument follows the same pattern: Nothing becomes
					' DBNull.Value, which writes SQL NULL, and any other value is sent boxed. For
					' example, intSupplierTypeID = Nothing sets SupplierTypeID to NULL, while
					' intSupplierTypeID = 5 sets it to 5.
					If intSupplierTypeID Is Nothing Then
						cmdCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = System.DBNull.Value
					Else
						cmdCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = intSupplierTypeID
					End If
					' CurrencyID is a plain Integer, so it can never be written as NULL through
					' this method. An unset argument arrives as 0 and is stored as 0.
					cmdCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
					If strExternalReference Is Nothing Then
						cmdCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						cmdCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
					End If
					If intTaxCodeID Is Nothing Then
						cmdCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = System.DBNull.Value
					Else
						cmdCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
					End If
					If strCreatedBy Is Nothing Then
						cmdCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						cmdCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
					End If
					If dtCreatedOn Is Nothing Then
						cmdCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = System.DBNull.Value
					Else
						cmdCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
					End If
					If strUpdatedBy Is Nothing Then
						cmdCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						cmdCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
					End If
					If dtUpdatedOn Is Nothing Then
						cmdCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = System.DBNull.Value
					Else
						cmdCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
					End If
					' System, SystemKey and Version are non-nullable arguments and are always
					' written. The Byte type limits System and SystemKey to the range 0 to 255.
					cmdCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
					cmdCommand.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = bytSystemKey
					cmdCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
					If intPaymentTermsID Is Nothing Then
						cmdCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = System.DBNull.Value
					Else
						cmdCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
					End If
                    ' IsMill and IsTransport are plain Booleans and cannot be set to NULL.
                    ' IsEstimateSupplier, further down, is nullable and can be.
                    cmdCommand.Parameters.Add("@IsMill", SqlDbType.Bit).Value = blnIsMill
                    cmdCommand.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = blnIsTransport
                    If intEDIFileFormat Is Nothing Then
                        cmdCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
                    End If
                    If strEDIReference Is Nothing Then
                        cmdCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
                    End If
                    If strEDIEMail Is Nothing Then
                        cmdCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
                    End If
                    If strEDISubjectHeaderSuffix Is Nothing Then
                        cmdCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
                    End If
                    If strRollRefReference Is Nothing Then
                        cmdCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = strRollRefReference
                    End If
                    If strRollRefEDIEmail Is Nothing Then
                        cmdCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = strRollRefEDIEmail
                    End If
                    If intRollReferenceInterface Is Nothing Then
                        cmdCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = intRollReferenceInterface
                    End If
                    If strPOEDIReference Is Nothing Then
                        cmdCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = strPOEDIReference
                    End If
                    If strPOEDIEmail Is Nothing Then
                        cmdCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = strPOEDIEmail
                    End If
                    If intPOEDIInterfaceOut Is Nothing Then
                        cmdCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = intPOEDIInterfaceOut
                    End If
                    If intPOEDIInterfaceIn Is Nothing Then
                        cmdCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = intPOEDIInterfaceIn
                    End If
                    If strPOEDIReferenceReturn Is Nothing Then
                        cmdCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = strPOEDIReferenceReturn
                    End If
                    If strPOEDIEmailReturn Is Nothing Then
                        cmdCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = strPOEDIEmailReturn
                    End If
                    If intFacilityID Is Nothing Then
                        cmdCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = intFacilityID
                    End If
                    ' A nullable Boolean set to Nothing clears IsEstimateSupplier to NULL. True or
                    ' False is stored as 1 or 0.
                    If blnIsEstimateSupplier Is Nothing Then
                        cmdCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = blnIsEstimateSupplier
                    End If

                    ' The affected-row count is discarded. If no row has this SupplierID, the
                    ' statement changes nothing and returns normally without error.
                    cmdCommand.ExecuteNonQuery()

				End Using

				' Close ends the connection on the normal path. On an exception, the enclosing
				' Using still disposes it before the Catch blocks run.
				scConnection.Close()

			End Using

		Catch exAbort As System.Threading.ThreadAbortException

			' A thread abort is rethrown unchanged, the same as in the insert routines.
			Throw

		Catch ex As Exception

			' Any failure, including a failure to open the connection, reaches the caller as an
			' ApplicationException with the original exception kept as InnerException.
			Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table ""Supplier"": " & ex.Message, ex)

		End Try

	End Sub

#End Region

#End Region

End Class
