' Writes one row into the SQL Server table Supplier per call, using the connection string held in
' g_strConnectionStringBrivoRix. Both Insert overloads build the same column list and the same
' parameter mappings. The Function lets the server produce the key and reads it back on the same
' connection, while the Sub writes a caller-supplied SupplierID and returns nothing. In both, each
' call opens and disposes its own connection, and Nothing strings and empty Nullable values become
' SQL NULL. Any failure other than a thread abort is rethrown as an ApplicationException that
' keeps the original exception as InnerException.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier

#Region "Inserts"
    ''' =====================================================================================================================================
    ''' <summary>
    ''' Insert Supplier to SMSuppplier, no ID is specified
    ''' </summary>
    '''<exception cref="ApplicationException">SQL Server error returned by query.</exception>
    Friend Overloads Shared Function Insert(strName As String, intSupplierTypeID As Integer?, intCurrencyID As Integer, strExternalReference As String, intTaxCodeID As Integer?, strCreatedBy As String, dtCreatedOn As Date?, strUpdatedBy As String, dtUpdatedOn As Date?, bytSystem As Byte, bytSystemKey As Byte, intVersion As Integer, intPaymentTermsID As Integer?, blnIsMill As Boolean, blnIsTransport As Boolean, intEDIFileFormat As Integer?, strEDIReference As String, strEDIEMail As String, strEDISubjectHeaderSuffix As String, strRollRefReference As String, strRollRefEDIEmail As String, intRollReferenceInterface As Integer?, strPOEDIReference As String, strPOEDIEmail As String, intPOEDIInterfaceOut As Integer?, intPOEDIInterfaceIn As Integer?, strPOEDIReferenceReturn As String, strPOEDIEmailReturn As String, intFacilityID As Integer?, blnIsEstimateSupplier As Boolean?) As Integer
        ' The column list and the VALUES placeholders line up one for one, thirty each, and
        ' SupplierID is not among them, so its value is left to the server. Adding a column needs
        ' three matching edits: the column name, its @ placeholder, and a Parameters.Add below
        ' with the same name. Otherwise the server reports an undeclared or unsupplied variable.
        Const strQuery As String = "INSERT INTO [Supplier] ([Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier]) VALUES (@Name, @SupplierTypeID, @CurrencyID, @ExternalReference, @TaxCodeID, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @System, @SystemKey, @Version, @PaymentTermsID, @IsMill, @IsTransport, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix, @RollRefReference, @RollRefEDIEmail, @RollReferenceInterface, @POEDIReference, @POEDIEmail, @POEDIInterfaceOut, @POEDIInterfaceIn, @POEDIReferenceReturn, @POEDIEmailReturn, @FacilityID, @IsEstimateSupplier)"

        ' Opening the connection, running the INSERT and reading the new key all sit inside this
        ' one Try. A failure at any of those three steps is therefore reported through the same
        ' wrapped exception.
        Try
            ' The connection exists only for this call. Because the identity query further down
            ' must run on this same connection, both commands are nested inside this one Using
            ' block.
            Using SQLConn As New SqlConnection(g_strConnectionStringBrivoRix)
                ' The connection has to be opened explicitly. SqlCommand does not open it, and
                ' ExecuteNonQuery throws InvalidOperationException on a closed connection.
                SQLConn.Open()
                Using SQLComm As New SqlCommand(strQuery, SQLConn)
                    ' Name gets no Nothing check. If strName is Nothing, the parameter's Value is
                    ' Nothing and SqlClient does not send it, so the server rejects the statement
                    ' and the error surfaces as the wrapped ApplicationException. An empty string
                    ' is sent as an empty string.
                    SQLComm.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    ' Nullable values follow one pattern throughout. With no value, DBNull.Value
                    ' is sent so the column gets SQL NULL; a parameter whose Value is Nothing
                    ' would not be sent at all and the statement would fail. With a value, the
                    ' underlying Integer is boxed, so intSupplierTypeID = 7 sends 7.
                    If Not intSupplierTypeID.HasValue Then
                        SQLComm.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = intSupplierTypeID
                    End If
                    ' CurrencyID is a plain Integer and is always written. A caller passing 0
                    ' stores 0, never NULL.
                    SQLComm.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                    ' Strings follow the same pattern, but only a Nothing reference becomes NULL.
                    ' An empty string is not Nothing under the Is test, so "" is written as an
                    ' empty value rather than NULL.
                    If strExternalReference Is Nothing Then
                        SQLComm.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
                    End If
                    If Not intTaxCodeID.HasValue Then
                        SQLComm.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                    End If
                    If strCreatedBy Is Nothing Then
                        SQLComm.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                    End If
                    ' CreatedOn and UpdatedOn are sent as SQL datetime. That type is rounded to
                    ' about 1/300 of a second. A value outside its range, such as Date.MinValue,
                    ' fails when the command executes and is then wrapped by the Catch below.
                    If Not dtCreatedOn.HasValue Then
                        SQLComm.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                    End If
                    If strUpdatedBy Is Nothing Then
                        SQLComm.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                    End If
                    If Not dtUpdatedOn.HasValue Then
                        SQLComm.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                    End If
                    ' System and SystemKey are Byte values mapped to TinyInt, which shares the 0
                    ' to 255 range, so these two cannot overflow on the way in. Version is always
                    ' written as given.
                    SQLComm.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
                    SQLComm.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = bytSystemKey
                    SQLComm.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                    If Not intPaymentTermsID.HasValue Then
                        SQLComm.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                    End If
                    ' The Boolean flags map to Bit: True stores 1 and False stores 0. Because
                    ' these parameters are not Nullable, IsMill and IsTransport can never be
                    ' written as NULL through this method.
                    SQLComm.Parameters.Add("@IsMill", SqlDbType.Bit).Value = blnIsMill
                    SQLComm.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = blnIsTransport
                    If Not intEDIFileFormat.HasValue Then
                        SQLComm.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
                    End If
                    If strEDIReference Is Nothing Then
                        SQLComm.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
                    End If
                    If strEDIEMail Is Nothing Then
                        SQLComm.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
                    End If
                    If strEDISubjectHeaderSuffix Is Nothing Then
                        SQLComm.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
                    End If
                    If strRollRefReference Is Nothing Then
                        SQLComm.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = strRollRefReference
                    End If
                    If strRollRefEDIEmail Is Nothing Then
                        SQLComm.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = strRollRefEDIEmail
                    End If
                    If Not intRollReferenceInterface.HasValue Then
                        SQLComm.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = intRollReferenceInterface
                    End If
                    If strPOEDIReference Is Nothing Then
                        SQLComm.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = strPOEDIReference
                    End If
                    If strPOEDIEmail Is Nothing Then
                        SQLComm.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = strPOEDIEmail
                    End If
                    If Not intPOEDIInterfaceOut.HasValue Then
                        SQLComm.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = intPOEDIInterfaceOut
                    End If
                    If Not intPOEDIInterfaceIn.HasValue Then
                        SQLComm.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = intPOEDIInterfaceIn
                    End If
                    If strPOEDIReferenceReturn Is Nothing Then
                        SQLComm.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = strPOEDIReferenceReturn
                    End If
                    If strPOEDIEmailReturn Is Nothing Then
                        SQLComm.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = strPOEDIEmailReturn
                    End If
                    If Not intFacilityID.HasValue Then
                        SQLComm.Parameters.Add("@FacilityID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@FacilityID", SqlDbType.Int).Value = intFacilityID
                    End If
                    ' IsEstimateSupplier is the only flag with three states. Nothing writes NULL,
                    ' False writes 0 and True writes 1, so callers must pass Nothing, not False,
                    ' to leave it unset.
                    If Not blnIsEstimateSupplier.HasValue Then
                        SQLComm.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = blnIsEstimateSupplier
                    End If
                    ' The affected-row count that ExecuteNonQuery returns is ignored. A constraint
                    ' violation, conversion failure or missing parameter throws here and goes to
                    ' the general Catch, and the identity query below is never reached.
                    SQLComm.ExecuteNonQuery()
                End Using
                ' Return the Identity value of the inserted Row
                Using SQLComm As New SqlCommand("SELECT @@Identity", SQLConn)
                    ' @@Identity reports the latest identity value generated on this connection,
                    ' so it must run after the INSERT and on SQLConn rather than on a new
                    ' connection. Assigning to the function name sets the return value: if the
                    ' server generated 1042, Insert returns 1042. If no identity value exists,
                    ' ExecuteScalar yields DBNull, CInt throws InvalidCastException, and that
                    ' error is wrapped like the others.
                    Insert = CInt(SQLComm.ExecuteScalar)
                End Using
                ' The explicit Close only runs on success. On any exception, the dispose at End
                ' Using still closes the connection, so the connection does not stay open when an
                ' error occurs.
                SQLConn.Close()
            End Using
        Catch Ex As Threading.ThreadAbortException
            ' A thread abort is rethrown unchanged with a bare Throw, which keeps its stack trace
            ' and keeps it from being turned into an ApplicationException. This clause must stay
            ' above the general Exception clause, because the first matching Catch wins.
            Throw
        Catch Ex As Exception
            ' Every other failure becomes an ApplicationException whose message is the fixed
            ' prefix followed by the original message. The original exception is kept as
            ' InnerException, so details such as a SqlException's error number remain reachable by
            ' callers.
            Throw New ApplicationException("clsDbSMSupplier.Insert: Error inserting record to table ""Supplier"": " & Ex.Message, Ex)
        End Try

    End Function
    ''' =====================================================================================================================================
    ''' <summary>
    ''' Insert Supplier to SMSupplier. ID specified
    ''' </summary>
    '''<exception cref="ApplicationException">SQL Server error returned by query.</exception>
    Friend Overloads Shared Sub Insert(intSupplierID As Integer, strName As String, intSupplierTypeID As Integer?, intCurrencyID As Integer, strExternalReference As String, intTaxCodeID As Integer?, strCreatedBy As String, dtCreatedOn As Date?, strUpdatedBy As String, dtUpdatedOn As Date?, bytSystem As Byte, bytSystemKey As Byte, intVersion As Integer, intPaymentTermsID As Integer?, blnIsMill As Boolean, blnIsTransport As Boolean, intEDIFileFormat As Integer?, strEDIReference As String, strEDIEMail As String, strEDISubjectHeaderSuffix As String, strRollRefReference As String, strRollRefEDIEmail As String, intRollReferenceInterface As Integer?, strPOEDIReference As String, strPOEDIEmail As String, intPOEDIInterfaceOut As Integer?, intPOEDIInterfaceIn As Integer?, strPOEDIReferenceReturn As String, strPOEDIEmailReturn As String, intFacilityID As Integer?, blnIsEstimateSupplier As Boolean?)
        ' The same statement as the Function overload, except that SupplierID leads both lists,
        ' making thirty-one columns and thirty-one placeholders. Its value comes from the caller
        ' instead of the server.
        Const strQuery As String = "INSERT INTO [Supplier] ([SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier]) VALUES (@SupplierID, @Name, @SupplierTypeID, @CurrencyID, @ExternalReference, @TaxCodeID, @CreatedBy, @CreatedOn, @UpdatedBy, @UpdatedOn, @System, @SystemKey, @Version, @PaymentTermsID, @IsMill, @IsTransport, @EDIFileFormat, @EDIReference, @EDIEMail, @EDISubjectHeaderSuffix, @RollRefReference, @RollRefEDIEmail, @RollReferenceInterface, @POEDIReference, @POEDIEmail, @POEDIInterfaceOut, @POEDIInterfaceIn, @POEDIReferenceReturn, @POEDIEmailReturn, @FacilityID, @IsEstimateSupplier)"
        ' Error handling matches the Function overload, but there is no identity step. Callers
        ' already hold the key they passed, so nothing is returned.
        Try
            Using SQLConn As New SqlConnection(g_strConnectionStringBrivoRix)
                SQLConn.Open()
                Using SQLComm As New SqlCommand(strQuery, SQLConn)
                    ' The caller's intSupplierID is written exactly as passed, and a duplicate key
                    ' surfaces as the wrapped ApplicationException. If SupplierID is an identity
                    ' column, SQL Server accepts an explicit value only while IDENTITY_INSERT is
                    ' on for the table in this session, and this method does not issue that
                    ' setting.
                    SQLComm.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
                    ' From here on, every parameter is built exactly as in the Function overload,
                    ' including the Nothing behaviour of Name. A change to any mapping in one
                    ' overload should be mirrored in the other so that both write the same column
                    ' values for the same inputs.
                    SQLComm.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    If Not intSupplierTypeID.HasValue Then
                        SQLComm.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = intSupplierTypeID
                    End If
                    SQLComm.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                    If strExternalReference Is Nothing Then
                        SQLComm.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
                    End If
                    If Not intTaxCodeID.HasValue Then
                        SQLComm.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                    End If
                    If strCreatedBy Is Nothing Then
                        SQLComm.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                    End If
                    If Not dtCreatedOn.HasValue Then
                        SQLComm.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                    End If
                    If strUpdatedBy Is Nothing Then
                        SQLComm.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                    End If
                    If Not dtUpdatedOn.HasValue Then
                        SQLComm.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                    End If
                    ' TinyInt again matches Byte, so System and SystemKey pass through unchanged,
                    ' as in the Function overload.
                    SQLComm.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
                    SQLComm.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = bytSystemKey
                    SQLComm.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                    If Not intPaymentTermsID.HasValue Then
                        SQLComm.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                    End If
                    SQLComm.Parameters.Add("@IsMill", SqlDbType.Bit).Value = blnIsMill
                    SQLComm.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = blnIsTransport
                    If Not intEDIFileFormat.HasValue Then
                        SQLComm.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
                    End If
                    If strEDIReference Is Nothing Then
                        SQLComm.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
                    End If
                    If strEDIEMail Is Nothing Then
                        SQLComm.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
                    End If
                    If strEDISubjectHeaderSuffix Is Nothing Then
                        SQLComm.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
                    End If
                    If strRollRefReference Is Nothing Then
                        SQLComm.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = strRollRefReference
                    End If
                    If strRollRefEDIEmail Is Nothing Then
                        SQLComm.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = strRollRefEDIEmail
                    End If
                    If Not intRollReferenceInterface.HasValue Then
                        SQLComm.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = intRollReferenceInterface
                    End If
                    If strPOEDIReference Is Nothing Then
                        SQLComm.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = strPOEDIReference
                    End If
                    If strPOEDIEmail Is Nothing Then
                        SQLComm.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = strPOEDIEmail
                    End If
                    If Not intPOEDIInterfaceOut.HasValue Then
                        SQLComm.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = intPOEDIInterfaceOut
                    End If
                    If Not intPOEDIInterfaceIn.HasValue Then
                        SQLComm.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = intPOEDIInterfaceIn
                    End If
                    If strPOEDIReferenceReturn Is Nothing Then
                        SQLComm.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = strPOEDIReferenceReturn
                    End If
                    If strPOEDIEmailReturn Is Nothing Then
                        SQLComm.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = strPOEDIEmailReturn
                    End If
                    If Not intFacilityID.HasValue Then
                        SQLComm.Parameters.Add("@FacilityID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@FacilityID", SqlDbType.Int).Value = intFacilityID
                    End If
                    ' This last Nullable mapping closes the parameter list. Every placeholder in
                    ' strQuery now has exactly one parameter of the same name; SqlClient matches
                    ' them by name, so their order here does not matter.
                    If Not blnIsEstimateSupplier.HasValue Then
                        SQLComm.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        SQLComm.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = blnIsEstimateSupplier
                    End If
                    ' With no identity read after it, the row count and any values the server
                    ' generates are discarded. The command is disposed at the End Using that
                    ' follows.
                    SQLComm.ExecuteNonQuery()
                End Using
                ' Reached only when ExecuteNonQuery succeeded. On failure, control jumps to the
                ' Catch and End Using closes the connection instead.
                SQLConn.Close()
            End Using
        Catch Ex As Threading.ThreadAbortException
            ' As in the Function overload, a thread abort passes through unwrapped. The clause
            ' order matters here for the same reason.
            Throw
        Catch Ex As Exception
            ' The message text is identical for both overloads, so it does not tell which one
            ' failed. The InnerException's stack trace does.
            Throw New ApplicationException("clsDbSMSupplier.Insert: Error inserting record to table ""Supplier"": " & Ex.Message, Ex)
        End Try
    End Sub

#End Region


End Class
