' Writes one Supplier row back to SQL Server by its SupplierID, through four overloads of Update
' that differ in where the values and the connection come from. Two overloads read every column
' from a clsDrSMSupplier row and one takes each column as its own argument; these three send the
' same fixed UPDATE that overwrites every listed column. The ParamArray overload builds its SET
' list from only the parameters it is given. The first two overloads open and dispose their own
' connection from g_strConnectionStringBrivoRix, while the last two run on an open connection the
' caller owns. Every overload wraps failures in an ApplicationException that keeps the original as
' its inner exception, except thread aborts.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier
#Region " Methods "

#Region " Update "
    ''' <summary>
    ''' Updates a record in the Supplier table.
    ''' </summary>
    ''' <param name="drRow">The datarow containing values to update the database with.</param> 
    Friend Shared Sub Update(ByVal drRow As clsDrSMSupplier)
        ' Failures from opening the connection, binding a row value or running the statement all
        ' land in the catch blocks below, so callers see one ApplicationException for each of them
        ' except a thread abort.
        Try
#Region " SQL Statement "
            ' Every column except the key is overwritten, so drRow must hold current values even
            ' for columns the caller does not mean to change, including CreatedBy, CreatedOn and
            ' Version. The WHERE clause matches on SupplierID alone, so Version is written as
            ' supplied and never compared.
            Const csSQL As String = _
			 "UPDATE [Supplier] " & _
			 "SET [Name] = @Name, [SupplierTypeID] = @SupplierTypeID, [CurrencyID] = @CurrencyID, [ExternalReference] = @ExternalReference, [TaxCodeID] = @TaxCodeID, [CreatedBy] = @CreatedBy, [CreatedOn] = @CreatedOn, [UpdatedBy] = @UpdatedBy, [UpdatedOn] = @UpdatedOn, [System] = @System, [SystemKey] = @SystemKey, [Version] = @Version, [PaymentTermsID] = @PaymentTermsID, [IsMill] = @IsMill, [IsTransport] = @IsTransport, [EDIFileFormat] = @EDIFileFormat, [EDIReference] = @EDIReference, [EDIEMail] = @EDIEMail, [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix, [RollRefReference] = @RollRefReference, [RollRefEDIEmail] = @RollRefEDIEmail, [RollReferenceInterface] = @RollReferenceInterface, [POEDIReference] = @POEDIReference, [POEDIEmail] = @POEDIEmail, [POEDIInterfaceOut] = @POEDIInterfaceOut, [POEDIInterfaceIn] = @POEDIInterfaceIn, [POEDIReferenceReturn] = @POEDIReferenceReturn, [POEDIEmailReturn] = @POEDIEmailReturn, [FacilityID] = @FacilityID, [IsEstimateSupplier] = @IsEstimateSupplier " & _
			 "WHERE [SupplierID] = @SupplierID"
#End Region

            ' Works on a connection of its own rather than one the caller holds; the scConnection
            ' overloads cover that case.
            Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
                cnDB.Open()

                Using cmdTemp As New SqlCommand(csSQL, cnDB)
                    ' Each value is read from drRow by column name and passed as it stands, with
                    ' no conversion or null mapping, so the server receives whatever the row
                    ' returns for an empty column. A Nothing there, unlike DBNull.Value, makes
                    ' SqlClient treat the parameter as not supplied.
                    cmdTemp.Parameters.Add("@SupplierID", SqlDbType.Int).Value = drRow("SupplierID")
                    ' NVarChar is given no size, so SqlClient sizes the parameter from the length
                    ' of the value it holds.
                    cmdTemp.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
                    cmdTemp.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = drRow("SupplierTypeID")
                    cmdTemp.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
                    cmdTemp.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
                    cmdTemp.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
                    cmdTemp.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
                    ' SqlDbType.DateTime carries the SQL datetime range, so a value outside it,
                    ' such as DateTime.MinValue, fails when the command runs.
                    cmdTemp.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
                    cmdTemp.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
                    cmdTemp.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
                    ' TinyInt holds 0 to 255, which matches a .NET Byte; a row value outside that
                    ' range fails at execution.
                    cmdTemp.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
                    cmdTemp.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = drRow("SystemKey")
                    ' Version is only assigned here; nothing in this statement checks or
                    ' increments it.
                    cmdTemp.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
                    cmdTemp.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
                    cmdTemp.Parameters.Add("@IsMill", SqlDbType.Bit).Value = drRow("IsMill")
                    cmdTemp.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = drRow("IsTransport")
                    cmdTemp.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
                    cmdTemp.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
                    cmdTemp.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
                    cmdTemp.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
                    cmdTemp.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = drRow("RollRefReference")
                    cmdTemp.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = drRow("RollRefEDIEmail")
                    cmdTemp.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = drRow("RollReferenceInterface")
                    cmdTemp.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = drRow("POEDIReference")
                    cmdTemp.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = drRow("POEDIEmail")
                    cmdTemp.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = drRow("POEDIInterfaceOut")
                    cmdTemp.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = drRow("POEDIInterfaceIn")
                    cmdTemp.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = drRow("POEDIReferenceReturn")
                    cmdTemp.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = drRow("POEDIEmailReturn")
                    cmdTemp.Parameters.Add("@FacilityID", SqlDbType.Int).Value = drRow("FacilityID")
                    cmdTemp.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = drRow("IsEstimateSupplier")

                    ' The affected-row count is discarded, so an ID that matches no row completes
                    ' without error and changes nothing.
                    cmdTemp.ExecuteNonQuery()
                End Using

                ' The Using block also closes the connection when it disposes it, and that still
                ' happens when an exception skips this Close.
                cnDB.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' A thread abort is rethrown unchanged so that the handler below does not turn it into
            ' an ApplicationException.
            Throw
        Catch ex As Exception
            ' The message names the method and the table and appends the original message, and ex
            ' is kept as InnerException so the underlying details stay reachable.
            Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table ""Supplier"": " & ex.Message, ex)
        End Try
    End Sub

	''' <summary>
	''' Updates a record in the Supplier table.
	''' </summary>
	''' <param name="intSupplierID">A value to update the record with. This cannot be set to DBNull or Nothing.</param>
	''' <param name="aspParams">An array of SqlParameters specifying column names and values to update.</param>
	Friend Shared Sub Update(ByVal intSupplierID As Integer, ByVal ParamArray aspParams() As SqlParameter)
		' Holds statement text built on each call from the parameter names, not fixed as in the
		' other overloads.
		Dim strSQl As String
		' Collects one "[Column] = @Column" fragment per supplied parameter, in the order the
		' caller passed them.
		Dim alUpdateParams As New List(Of String)

		Try
			' Parameter names double as column names, so each must match a Supplier column once
			' the @ is removed. An empty aspParams leaves the SET list empty; the server rejects
			' that, and the rejection comes back through the wrapped exception below.
			For Each spdTemp As SqlParameter In aspParams
				' The check runs before any connection is opened, so a badly named parameter costs
				' no round trip; its ApplicationException is then wrapped again by the catch
				' below.
				If Not spdTemp.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spdTemp.ParameterName)
				End If

				' Example: a parameter named @Name yields "[Name] = @Name". TrimStart removes
				' every leading @, so @@Name would give "[Name] = @@Name".
				alUpdateParams.Add("[" & spdTemp.ParameterName.TrimStart("@"c) & "] = " & spdTemp.ParameterName)
			Next

#Region " SQL Statement "
			' Example: parameters @Name and @IsMill give UPDATE [Supplier] SET [Name] = @Name,
			' [IsMill] = @IsMill WHERE [SupplierID] = @SupplierID, and columns not named keep
			' their stored values.
			strSQl = "UPDATE [Supplier] " & _
			 "SET " & String.Join(", ", alUpdateParams.ToArray) & " " & _
			 "WHERE [SupplierID] = @SupplierID"
#End Region

			Using cnDB As New SqlConnection(g_strConnectionStringBrivoRix)
				cnDB.Open()

				Using cmdTemp As New SqlCommand(strSQl, cnDB)
					' The key is bound separately from aspParams, so callers pass only the columns
					' to change and the row is chosen by intSupplierID.
					cmdTemp.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
					' AddRange attaches the caller's SqlParameter objects themselves, with the
					' SqlDbType and Value the caller set. A SqlParameter can belong to only one
					' parameter collection at a time, so an object still attached to another
					' command is rejected here.
					cmdTemp.Parameters.AddRange(aspParams)

					' As in the other overloads, the row count is not checked, so an unknown ID
					' updates nothing.
					cmdTemp.ExecuteNonQuery()
				End Using

				cnDB.Close()
			End Using

		Catch ex As System.Threading.ThreadAbortException
			' Rethrown unchanged for the same reason as in the first overload.
			Throw
		Catch ex As Exception
			' Wraps with the same message as the other overloads, so callers cannot tell from the
			' text which overload failed.
			Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table ""Supplier"": " & ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Updates a record in the Supplier table.
	''' Do not call with open transaction
	''' </summary>
	''' <param name="scConnection">A connection to use. This must be already open.</param>
	''' <param name="intSupplierID">A value to update the record with. This cannot be set to DBNull or Nothing.</param>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intSupplierID As Integer, ByVal strName As String, ByVal intSupplierTypeID As System.Nullable(Of Integer), ByVal intCurrencyID As Integer, ByVal strExternalReference As String, ByVal intTaxCodeID As System.Nullable(Of Integer), ByVal strCreatedBy As String, ByVal dtCreatedOn As System.Nullable(Of DateTime), ByVal strUpdatedBy As String, ByVal dtUpdatedOn As System.Nullable(Of DateTime), ByVal bytSystem As Byte, ByVal bytSystemKey As Byte, ByVal intVersion As Integer, ByVal intPaymentTermsID As System.Nullable(Of Integer), ByVal blnIsMill As Boolean, ByVal blnIsTransport As Boolean, ByVal intEDIFileFormat As System.Nullable(Of Integer), ByVal strEDIReference As String, ByVal strEDIEMail As String, ByVal strEDISubjectHeaderSuffix As String, ByVal strRollRefReference As String, ByVal strRollRefEDIEmail As String, ByVal intRollReferenceInterface As System.Nullable(Of Integer), ByVal strPOEDIReference As String, ByVal strPOEDIEmail As String, ByVal intPOEDIInterfaceOut As System.Nullable(Of Integer), ByVal intPOEDIInterfaceIn As System.Nullable(Of Integer), ByVal strPOEDIReferenceReturn As String, ByVal strPOEDIEmailReturn As String, ByVal intFacilityID As System.Nullable(Of Integer), ByVal blnIsEstimateSupplier As System.Nullable(Of Boolean))
		' Opens nothing and closes nothing: scConnection must already be open, and it stays open
		' for the caller afterwards whatever the outcome.
		Try
#Region " SQL Statement "
			Const csSQL As String = _
			 "UPDATE [Supplier] " & _
			 "SET [Name] = @Name, [SupplierTypeID] = @SupplierTypeID, [CurrencyID] = @CurrencyID, [ExternalReference] = @ExternalReference, [TaxCodeID] = @TaxCodeID, [CreatedBy] = @CreatedBy, [CreatedOn] = @CreatedOn, [UpdatedBy] = @UpdatedBy, [UpdatedOn] = @UpdatedOn, [System] = @System, [SystemKey] = @SystemKey, [Version] = @Version, [PaymentTermsID] = @PaymentTermsID, [IsMill] = @IsMill, [IsTransport] = @IsTransport, [EDIFileFormat] = @EDIFileFormat, [EDIReference] = @EDIReference, [EDIEMail] = @EDIEMail, [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix, [RollRefReference] = @RollRefReference, [RollRefEDIEmail] = @RollRefEDIEmail, [RollReferenceInterface] = @RollReferenceInterface, [POEDIReference] = @POEDIReference, [POEDIEmail] = @POEDIEmail, [POEDIInterfaceOut] = @POEDIInterfaceOut, [POEDIInterfaceIn] = @POEDIInterfaceIn, [POEDIReferenceReturn] = @POEDIReferenceReturn, [POEDIEmailReturn] = @POEDIEmailReturn, [FacilityID] = @FacilityID, [IsEstimateSupplier] = @IsEstimateSupplier " & _
			 "WHERE [SupplierID] = @SupplierID"
#End Region

			' No Transaction is assigned to the command, so if scConnection has a pending local
			' transaction SqlClient refuses to execute it; that is why the summary warns against
			' calling this with an open transaction.
			Using cmdTemp As New SqlCommand(csSQL, scConnection)
				' intSupplierID is a plain Integer that selects the row; it is never written.
				cmdTemp.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
				' strName is bound without a Nothing check. Nothing here leaves the parameter
				' without a value, the command fails as a not-supplied parameter, and the caller
				' gets the wrapped ApplicationException.
				cmdTemp.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
				' A Nothing value cannot be bound directly because SqlClient treats a parameter
				' whose Value is Nothing as not supplied. Each optional argument is therefore
				' mapped to DBNull.Value, which writes SQL NULL, while a Nullable that holds a
				' value is boxed to its underlying value.
				If intSupplierTypeID Is Nothing Then
					cmdTemp.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = intSupplierTypeID
				End If
				' CurrencyID, System, SystemKey, Version, IsMill and IsTransport come in as
				' non-nullable arguments, so this overload cannot write NULL to those columns.
				cmdTemp.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
				' String arguments follow the same rule: only Nothing becomes NULL, and any other
				' string is written as given.
				If strExternalReference Is Nothing Then
					cmdTemp.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
				End If
				If intTaxCodeID Is Nothing Then
					cmdTemp.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
				End If
				If strCreatedBy Is Nothing Then
					cmdTemp.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
				End If
				' Example: a dtCreatedOn with no value writes NULL to CreatedOn; one with a value
				' must fall within the SQL datetime range or execution fails.
				If dtCreatedOn Is Nothing Then
					cmdTemp.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
				End If
				If strUpdatedBy Is Nothing Then
					cmdTemp.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
				End If
				If dtUpdatedOn Is Nothing Then
					cmdTemp.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
				End If
				' Byte arguments map to TinyInt with the same 0 to 255 range, so no range check is
				' needed here.
				cmdTemp.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
				cmdTemp.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = bytSystemKey
				cmdTemp.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
				If intPaymentTermsID Is Nothing Then
					cmdTemp.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
				End If
				cmdTemp.Parameters.Add("@IsMill", SqlDbType.Bit).Value = blnIsMill
				cmdTemp.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = blnIsTransport
				If intEDIFileFormat Is Nothing Then
					cmdTemp.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
				End If
				If strEDIReference Is Nothing Then
					cmdTemp.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
				End If
				If strEDIEMail Is Nothing Then
					cmdTemp.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
				End If
				If strEDISubjectHeaderSuffix Is Nothing Then
					cmdTemp.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
				End If
				If strRollRefReference Is Nothing Then
					cmdTemp.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = strRollRefReference
				End If
				If strRollRefEDIEmail Is Nothing Then
					cmdTemp.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = strRollRefEDIEmail
				End If
				If intRollReferenceInterface Is Nothing Then
					cmdTemp.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = intRollReferenceInterface
				End If
				If strPOEDIReference Is Nothing Then
					cmdTemp.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = strPOEDIReference
				End If
				If strPOEDIEmail Is Nothing Then
					cmdTemp.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = strPOEDIEmail
				End If
				If intPOEDIInterfaceOut Is Nothing Then
					cmdTemp.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = intPOEDIInterfaceOut
				End If
				If intPOEDIInterfaceIn Is Nothing Then
					cmdTemp.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = intPOEDIInterfaceIn
				End If
				If strPOEDIReferenceReturn Is Nothing Then
					cmdTemp.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = strPOEDIReferenceReturn
				End If
				If strPOEDIEmailReturn Is Nothing Then
					cmdTemp.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = strPOEDIEmailReturn
				End If
				If intFacilityID Is Nothing Then
					cmdTemp.Parameters.Add("@FacilityID", SqlDbType.Int).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@FacilityID", SqlDbType.Int).Value = intFacilityID
				End If
				' IsEstimateSupplier takes a Nullable(Of Boolean), unlike IsMill and IsTransport,
				' so it is the only bit column this overload can set to NULL.
				If blnIsEstimateSupplier Is Nothing Then
					cmdTemp.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = DBNull.Value
				Else
					cmdTemp.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = blnIsEstimateSupplier
				End If

				' Runs on the caller's connection; the Using block disposes only the command.
				cmdTemp.ExecuteNonQuery()
			End Using

		Catch ex As System.Threading.ThreadAbortException
			' Rethrown unchanged so a thread abort is not wrapped.
			Throw
		Catch ex As Exception
			' The caller's connection is untouched by this handler, so after a failure it is still
			' open and still the caller's to close.
			Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table ""Supplier"": " & ex.Message, ex)
		End Try
	End Sub


	''' <summary>
	''' Updates a record in the Supplier table.
	''' </summary>
	''' <param name="scConnection">A connection to use. This must be already open.</param>
	''' <param name="drRow">The datarow containing values to update the database with.</param> 
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSMSupplier)
		' Takes its values from a row like the first overload and its connection from the caller
		' like the third: there is no open or close here, and the same pending-transaction limit
		' applies because the command gets no Transaction.
		Try
#Region " SQL Statement "
			' The statement text is the same as the constants in the other two fixed overloads, so
			' a change to the column list has to be made in all three along with their parameter
			' bindings.
			Const csSQL As String = _
			 "UPDATE [Supplier] " & _
			 "SET [Name] = @Name, [SupplierTypeID] = @SupplierTypeID, [CurrencyID] = @CurrencyID, [ExternalReference] = @ExternalReference, [TaxCodeID] = @TaxCodeID, [CreatedBy] = @CreatedBy, [CreatedOn] = @CreatedOn, [UpdatedBy] = @UpdatedBy, [UpdatedOn] = @UpdatedOn, [System] = @System, [SystemKey] = @SystemKey, [Version] = @Version, [PaymentTermsID] = @PaymentTermsID, [IsMill] = @IsMill, [IsTransport] = @IsTransport, [EDIFileFormat] = @EDIFileFormat, [EDIReference] = @EDIReference, [EDIEMail] = @EDIEMail, [EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix, [RollRefReference] = @RollRefReference, [RollRefEDIEmail] = @RollRefEDIEmail, [RollReferenceInterface] = @RollReferenceInterface, [POEDIReference] = @POEDIReference, [POEDIEmail] = @POEDIEmail, [POEDIInterfaceOut] = @POEDIInterfaceOut, [POEDIInterfaceIn] = @POEDIInterfaceIn, [POEDIReferenceReturn] = @POEDIReferenceReturn, [POEDIEmailReturn] = @POEDIEmailReturn, [FacilityID] = @FacilityID, [IsEstimateSupplier] = @IsEstimateSupplier " & _
			 "WHERE [SupplierID] = @SupplierID"
#End Region

			Using cmdTemp As New SqlCommand(csSQL, scConnection)
				' Values are bound straight from drRow as in the first overload, without the
				' Nothing-to-DBNull mapping the argument overload performs.
				cmdTemp.Parameters.Add("@SupplierID", SqlDbType.Int).Value = drRow("SupplierID")
				cmdTemp.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
				cmdTemp.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = drRow("SupplierTypeID")
				cmdTemp.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
				cmdTemp.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
				cmdTemp.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
				cmdTemp.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
				cmdTemp.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
				cmdTemp.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
				cmdTemp.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
				cmdTemp.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
				cmdTemp.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = drRow("SystemKey")
				cmdTemp.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
				cmdTemp.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
				cmdTemp.Parameters.Add("@IsMill", SqlDbType.Bit).Value = drRow("IsMill")
				cmdTemp.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = drRow("IsTransport")
				cmdTemp.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
				cmdTemp.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
				cmdTemp.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
				cmdTemp.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
				cmdTemp.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = drRow("RollRefReference")
				cmdTemp.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = drRow("RollRefEDIEmail")
				cmdTemp.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = drRow("RollReferenceInterface")
				cmdTemp.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = drRow("POEDIReference")
				cmdTemp.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = drRow("POEDIEmail")
				cmdTemp.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = drRow("POEDIInterfaceOut")
				cmdTemp.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = drRow("POEDIInterfaceIn")
				cmdTemp.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = drRow("POEDIReferenceReturn")
				cmdTemp.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = drRow("POEDIEmailReturn")
				cmdTemp.Parameters.Add("@FacilityID", SqlDbType.Int).Value = drRow("FacilityID")
				cmdTemp.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = drRow("IsEstimateSupplier")

				' The connection is left open afterwards, for the caller to reuse or close.
				cmdTemp.ExecuteNonQuery()
			End Using

		Catch ex As System.Threading.ThreadAbortException
			' Rethrown unchanged so a thread abort is not wrapped.
			Throw
		Catch ex As Exception
			' Same wrapping as the other overloads, with the original exception kept as
			' InnerException.
			Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table ""Supplier"": " & ex.Message, ex)
		End Try
	End Sub

#End Region

#End Region

End Class
