' Reads and writes rows of the Supplier table through SqlClient. The Update overloads send one
' parameterized UPDATE keyed on SupplierID, either setting all thirty data columns (from separate
' arguments or from a typed row) or setting only the columns named by caller-supplied parameters.
' The overloads that take a transaction enlist the command in it, so opening the connection,
' committing and rolling back stay with the caller. The GetDataRow overloads open their own
' connection from g_strConnectionStringBrivoRix, fill a typed table and return its first row or
' Nothing. Every method rethrows ThreadAbortException unchanged and wraps any other failure in an
' ApplicationException that names the method and table, with the original kept as InnerException.
Partial Friend NotInheritable Class clsDbSMSupplier

    ''' <summary>
    ''' Partial update on the caller's connection with no transaction. The connection must already
    ''' be open, because ExecuteNonQuery needs an open connection. If that connection has a pending
    ''' local transaction, SqlClient rejects a command that is not enlisted, so callers in a
    ''' transaction should use the overload that takes stTransaction.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, intSupplierID As Integer,
                             ParamArray aspParams() As SqlClient.SqlParameter)

        Dim strSql As String
        ' Collects one "[Column] = @Column" fragment per caller parameter, in the order the
        ' parameters were passed.
        Dim aList As New List(Of String)

        Try
            For Each spParam In aspParams
                ' The column name is derived from the parameter name, so the '@' prefix is
                ' required. This ApplicationException is raised inside the Try, so the Catch below
                ' wraps it again with the Update message.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. " &
                                                   "Parameter: " & spParam.ParameterName)
                End If
                ' Example: a parameter named "@Name" gives "[Name] = @Name". The text after the
                ' '@' goes into the SQL as the column name, so it must match a Supplier column
                ' exactly. TrimStart removes every leading '@', so "@@Name" would still give
                ' [Name].
                aList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
            Next

            ' With parameters @Name and @Version this yields "UPDATE [Supplier] SET [Name] =
            ' @Name, [Version] = @Version WHERE [SupplierID] = @SupplierID". With no parameters
            ' the SET list is empty, the server rejects the statement, and the error comes back
            ' wrapped by the Catch below.
            strSql = "UPDATE [Supplier] SET " & String.Join(", ", aList.ToArray) & " WHERE " &
                     "[SupplierID] = @SupplierID"

            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                ' SupplierID is used only to choose the record in the WHERE clause. This method
                ' supplies it, so caller parameters are needed only for the columns being set.
                scCommand.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
                ' AddRange places the caller's own SqlParameter objects in this command. A
                ' SqlParameter can belong to only one parameter collection at a time, so the same
                ' objects cannot be reused in another command while this one still holds them.
                scCommand.Parameters.AddRange(aspParams)
                ' The affected-row count is discarded. A SupplierID that matches no record updates
                ' nothing and raises no error.
                scCommand.ExecuteNonQuery()
            End Using

        Catch exThread As System.Threading.ThreadAbortException
            ' Rethrown as is so that a thread abort is not turned into an ApplicationException by
            ' the general Catch below.
            Throw
        Catch ex As Exception
            ' The inner message is copied into the new message and the original exception is kept
            ' as InnerException, so both the SQL error and its stack trace survive.
            Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table " &
                                           """Supplier"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Full update inside the caller's transaction. All thirty data columns are overwritten,
    ''' including CreatedBy, CreatedOn and Version, so callers must pass the current values for any
    ''' column they do not intend to change. String and nullable arguments that are Nothing are
    ''' stored as NULL. Non-nullable arguments are always written as values.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction,
                             intSupplierID As Integer, strName As String, intSupplierTypeID As Integer?,
                             intCurrencyID As Integer, strExternalReference As String, intTaxCodeID As Integer?,
                             strCreatedBy As String, dtCreatedOn As Date?, strUpdatedBy As String,
                             dtUpdatedOn As Date?, bytSystem As Byte, bytSystemKey As Byte, intVersion As Integer,
                             intPaymentTermsID As Integer?, blnIsMill As Boolean, blnIsTransport As Boolean,
                             intEDIFileFormat As Integer?, strEDIReference As String, strEDIEMail As String,
                             strEDISubjectHeaderSuffix As String, strRollRefReference As String,
                             strRollRefEDIEmail As String, intRollReferenceInterface As Integer?,
                             strPOEDIReference As String, strPOEDIEmail As String, intPOEDIInterfaceOut As Integer?,
                             intPOEDIInterfaceIn As Integer?, strPOEDIReferenceReturn As String,
                             strPOEDIEmailReturn As String, intFacilityID As Integer?,
                             blnIsEstimateSupplier As Boolean?)

        Dim strSql As String

        Try
            ' This SET list and the one in the row-based overload name the same thirty columns,
            ' and the SELECT lists in GetDataRow name the same columns plus SupplierID. Adding a
            ' column means changing all of these together with their parameters.
            strSql = "UPDATE [Supplier] SET [Name] = @Name, [SupplierTypeID] = @SupplierTypeID, [CurrencyID] = " &
                     "@CurrencyID, [ExternalReference] = @ExternalReference, [TaxCodeID] = @TaxCodeID, " &
                     "[CreatedBy] = @CreatedBy, [CreatedOn] = @CreatedOn, [UpdatedBy] = @UpdatedBy, " &
                     "[UpdatedOn] = @UpdatedOn, [System] = @System, [SystemKey] = @SystemKey, " &
                     "[Version] = @Version, [PaymentTermsID] = @PaymentTermsID, [IsMill] = @IsMill, " &
                     "[IsTransport] = @IsTransport, [EDIFileFormat] = @EDIFileFormat, " &
                     "[EDIReference] = @EDIReference, [EDIEMail] = @EDIEMail, " &
                     "[EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix, " &
                     "[RollRefReference] = @RollRefReference, [RollRefEDIEmail] = @RollRefEDIEmail, " &
                     "[RollReferenceInterface] = @RollReferenceInterface, [POEDIReference] = @POEDIReference, " &
                     "[POEDIEmail] = @POEDIEmail, [POEDIInterfaceOut] = @POEDIInterfaceOut, " &
                     "[POEDIInterfaceIn] = @POEDIInterfaceIn, [POEDIReferenceReturn] = @POEDIReferenceReturn, " &
                     "[POEDIEmailReturn] = @POEDIEmailReturn, [FacilityID] = @FacilityID, " &
                     "[IsEstimateSupplier] = @IsEstimateSupplier WHERE [SupplierID] = @SupplierID"

            ' The three-argument constructor enlists the command in stTransaction. The transaction
            ' must belong to scConnection, and the connection must be open.
            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                ' SupplierID appears only in the WHERE clause, so this overload can never change a
                ' record's key.
                scCommand.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
                ' Like the other strings, strName is mapped to DBNull when it is Nothing.
                If strName Is Nothing Then
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                End If
                ' A nullable Integer with no value compares equal to Nothing and is sent as
                ' DBNull. Otherwise its value is sent, so 0 is stored as 0 and not as NULL.
                If intSupplierTypeID Is Nothing Then
                    scCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = intSupplierTypeID
                End If
                ' CurrencyID is a plain Integer, so this overload always writes a value and cannot
                ' set the column to NULL.
                scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = intCurrencyID
                If strExternalReference Is Nothing Then
                    scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = strExternalReference
                End If
                If intTaxCodeID Is Nothing Then
                    scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = intTaxCodeID
                End If
                If strCreatedBy Is Nothing Then
                    scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = strCreatedBy
                End If
                ' CreatedOn is sent as SqlDbType.DateTime, whose range starts in the year 1753. An
                ' earlier Date, such as Date.MinValue, fails when the command executes and
                ' surfaces as the wrapped ApplicationException.
                If dtCreatedOn Is Nothing Then
                    scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = dtCreatedOn
                End If
                If strUpdatedBy Is Nothing Then
                    scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = strUpdatedBy
                End If
                If dtUpdatedOn Is Nothing Then
                    scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = dtUpdatedOn
                End If
                ' Byte covers 0 to 255, which is exactly the range of TinyInt, so System and
                ' SystemKey cannot overflow here.
                scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = bytSystem
                scCommand.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = bytSystemKey
                ' Version is written exactly as given and is not part of the WHERE clause, so this
                ' statement does no concurrency check against the stored value.
                scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = intVersion
                If intPaymentTermsID Is Nothing Then
                    scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = intPaymentTermsID
                End If
                ' Boolean maps to Bit, with True stored as 1 and False as 0. These two flags are
                ' never NULL through this overload.
                scCommand.Parameters.Add("@IsMill", SqlDbType.Bit).Value = blnIsMill
                scCommand.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = blnIsTransport
                If intEDIFileFormat Is Nothing Then
                    scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = intEDIFileFormat
                End If
                If strEDIReference Is Nothing Then
                    scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = strEDIReference
                End If
                If strEDIEMail Is Nothing Then
                    scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = strEDIEMail
                End If
                If strEDISubjectHeaderSuffix Is Nothing Then
                    scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = strEDISubjectHeaderSuffix
                End If
                If strRollRefReference Is Nothing Then
                    scCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = strRollRefReference
                End If
                If strRollRefEDIEmail Is Nothing Then
                    scCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = strRollRefEDIEmail
                End If
                If intRollReferenceInterface Is Nothing Then
                    scCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = intRollReferenceInterface
                End If
                If strPOEDIReference Is Nothing Then
                    scCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = strPOEDIReference
                End If
                If strPOEDIEmail Is Nothing Then
                    scCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = strPOEDIEmail
                End If
                If intPOEDIInterfaceOut Is Nothing Then
                    scCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = intPOEDIInterfaceOut
                End If
                If intPOEDIInterfaceIn Is Nothing Then
                    scCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = intPOEDIInterfaceIn
                End If
                If strPOEDIReferenceReturn Is Nothing Then
                    scCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = strPOEDIReferenceReturn
                End If
                If strPOEDIEmailReturn Is Nothing Then
                    scCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = strPOEDIEmailReturn
                End If
                If intFacilityID Is Nothing Then
                    scCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = intFacilityID
                End If
                ' Unlike IsMill and IsTransport, this flag is a nullable Boolean, so it has a
                ' third state that is stored as NULL.
                If blnIsEstimateSupplier Is Nothing Then
                    scCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = blnIsEstimateSupplier
                End If
                ' As in the other overloads, the affected-row count is ignored, so a missing
                ' SupplierID is not reported.
                scCommand.ExecuteNonQuery()
            End Using

        Catch exThread As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table " &
                                           """Supplier"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Full update taken from a typed row inside the caller's transaction. Each value is read from
    ''' the row's column by name and passed through unchanged, so a DBNull in the row is written as
    ''' NULL without any per-field check. The row must contain every column named below, because a
    ''' missing column name makes the indexer throw, and that error is then wrapped.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction,
                             drRow As clsDrSMSupplier)

        Dim strSql As String

        Try
            strSql = "UPDATE [Supplier] SET [Name] = @Name, [SupplierTypeID] = @SupplierTypeID, [CurrencyID] = " &
                     "@CurrencyID, [ExternalReference] = @ExternalReference, [TaxCodeID] = @TaxCodeID, " &
                     "[CreatedBy] = @CreatedBy, [CreatedOn] = @CreatedOn, [UpdatedBy] = @UpdatedBy, " &
                     "[UpdatedOn] = @UpdatedOn, [System] = @System, [SystemKey] = @SystemKey, " &
                     "[Version] = @Version, [PaymentTermsID] = @PaymentTermsID, [IsMill] = @IsMill, " &
                     "[IsTransport] = @IsTransport, [EDIFileFormat] = @EDIFileFormat, " &
                     "[EDIReference] = @EDIReference, [EDIEMail] = @EDIEMail, " &
                     "[EDISubjectHeaderSuffix] = @EDISubjectHeaderSuffix, " &
                     "[RollRefReference] = @RollRefReference, [RollRefEDIEmail] = @RollRefEDIEmail, " &
                     "[RollReferenceInterface] = @RollReferenceInterface, [POEDIReference] = @POEDIReference, " &
                     "[POEDIEmail] = @POEDIEmail, [POEDIInterfaceOut] = @POEDIInterfaceOut, " &
                     "[POEDIInterfaceIn] = @POEDIInterfaceIn, [POEDIReferenceReturn] = @POEDIReferenceReturn, " &
                     "[POEDIEmailReturn] = @POEDIEmailReturn, [FacilityID] = @FacilityID, " &
                     "[IsEstimateSupplier] = @IsEstimateSupplier WHERE [SupplierID] = @SupplierID"

            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                ' The record to update is chosen by the SupplierID currently held in the row. If
                ' that column was edited, the statement targets the new key value.
                scCommand.Parameters.Add("@SupplierID", SqlDbType.Int).Value = drRow("SupplierID")
                ' Values are boxed objects assigned to typed parameters. A value that cannot
                ' convert to the declared SqlDbType fails only when the command executes.
                scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow("Name")
                scCommand.Parameters.Add("@SupplierTypeID", SqlDbType.Int).Value = drRow("SupplierTypeID")
                scCommand.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = drRow("CurrencyID")
                scCommand.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = drRow("ExternalReference")
                scCommand.Parameters.Add("@TaxCodeID", SqlDbType.Int).Value = drRow("TaxCodeID")
                scCommand.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = drRow("CreatedBy")
                scCommand.Parameters.Add("@CreatedOn", SqlDbType.DateTime).Value = drRow("CreatedOn")
                scCommand.Parameters.Add("@UpdatedBy", SqlDbType.NVarChar).Value = drRow("UpdatedBy")
                scCommand.Parameters.Add("@UpdatedOn", SqlDbType.DateTime).Value = drRow("UpdatedOn")
                scCommand.Parameters.Add("@System", SqlDbType.TinyInt).Value = drRow("System")
                scCommand.Parameters.Add("@SystemKey", SqlDbType.TinyInt).Value = drRow("SystemKey")
                scCommand.Parameters.Add("@Version", SqlDbType.Int).Value = drRow("Version")
                scCommand.Parameters.Add("@PaymentTermsID", SqlDbType.Int).Value = drRow("PaymentTermsID")
                scCommand.Parameters.Add("@IsMill", SqlDbType.Bit).Value = drRow("IsMill")
                scCommand.Parameters.Add("@IsTransport", SqlDbType.Bit).Value = drRow("IsTransport")
                scCommand.Parameters.Add("@EDIFileFormat", SqlDbType.Int).Value = drRow("EDIFileFormat")
                scCommand.Parameters.Add("@EDIReference", SqlDbType.NVarChar).Value = drRow("EDIReference")
                scCommand.Parameters.Add("@EDIEMail", SqlDbType.NVarChar).Value = drRow("EDIEMail")
                scCommand.Parameters.Add("@EDISubjectHeaderSuffix", SqlDbType.NVarChar).Value = drRow("EDISubjectHeaderSuffix")
                scCommand.Parameters.Add("@RollRefReference", SqlDbType.NVarChar).Value = drRow("RollRefReference")
                scCommand.Parameters.Add("@RollRefEDIEmail", SqlDbType.NVarChar).Value = drRow("RollRefEDIEmail")
                scCommand.Parameters.Add("@RollReferenceInterface", SqlDbType.Int).Value = drRow("RollReferenceInterface")
                scCommand.Parameters.Add("@POEDIReference", SqlDbType.NVarChar).Value = drRow("POEDIReference")
                scCommand.Parameters.Add("@POEDIEmail", SqlDbType.NVarChar).Value = drRow("POEDIEmail")
                scCommand.Parameters.Add("@POEDIInterfaceOut", SqlDbType.Int).Value = drRow("POEDIInterfaceOut")
                scCommand.Parameters.Add("@POEDIInterfaceIn", SqlDbType.Int).Value = drRow("POEDIInterfaceIn")
                scCommand.Parameters.Add("@POEDIReferenceReturn", SqlDbType.NVarChar).Value = drRow("POEDIReferenceReturn")
                scCommand.Parameters.Add("@POEDIEmailReturn", SqlDbType.NVarChar).Value = drRow("POEDIEmailReturn")
                scCommand.Parameters.Add("@FacilityID", SqlDbType.Int).Value = drRow("FacilityID")
                scCommand.Parameters.Add("@IsEstimateSupplier", SqlDbType.Bit).Value = drRow("IsEstimateSupplier")
                scCommand.ExecuteNonQuery()
            End Using

        Catch exThread As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table " &
                                           """Supplier"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Partial update like the connection-only overload, but enlisted in stTransaction so that it
    ''' commits or rolls back together with the caller's other work.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction,
                             intSupplierID As Integer, ParamArray aspParams() As SqlClient.SqlParameter)

        Dim strSql As String
        Dim aList As New List(Of String)

        Try
            For Each spParam In aspParams
                ' Rejects any parameter whose name lacks the '@' prefix, because the column name
                ' is derived from the text that follows it.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. " &
                                                   "Parameter: " & spParam.ParameterName)
                End If
                ' Builds the same "[Column] = @Column" fragment as the connection-only overload.
                ' For example, "@UpdatedBy" gives "[UpdatedBy] = @UpdatedBy".
                aList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
            Next

            ' Fragments are joined with commas into the SET list. With no parameters the statement
            ' is invalid and the server error is wrapped below.
            strSql = "UPDATE [Supplier] SET " & String.Join(", ", aList.ToArray) & " WHERE " &
                     "[SupplierID] = @SupplierID"

            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                ' The key goes into the WHERE clause and is supplied here, so callers pass only
                ' the columns to change.
                scCommand.Parameters.Add("@SupplierID", SqlDbType.Int).Value = intSupplierID
                scCommand.Parameters.AddRange(aspParams)
                scCommand.ExecuteNonQuery()
            End Using

        Catch exThread As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.Update: Error updating record in table " &
                                           """Supplier"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the whole table with no WHERE or ORDER BY and returns only the first row received.
    ''' Which supplier that is depends on the server, not on this code. It returns Nothing when the
    ''' table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrSMSupplier

        Dim strSql As String
        Dim drSMSupplier As clsDrSMSupplier = Nothing

        Try
            strSql = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], " &
                     "[TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " &
                     "[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], " &
                     "[EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], " &
                     "[RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], " &
                     "[POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], " &
                     "[IsEstimateSupplier] FROM [Supplier]"

            ' Uses its own connection, so the read is not part of any transaction a caller holds
            ' open on another connection.
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' The typed table receives the result, and Fill matches result columns to
                        ' table columns by name.
                        Using dtSMSupplier As New clsDtSMSupplier
                            ' Fill loads every row of the result even though only the first one is
                            ' kept.
                            sdaAdapter.Fill(dtSMSupplier)
                            If dtSMSupplier.Rows.Count > 0 Then
                                ' The row is cast to the typed row class. It remains readable
                                ' after the Using block ends, because disposing the table does not
                                ' remove its rows.
                                drSMSupplier = CType(dtSMSupplier.Rows(0), clsDrSMSupplier)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch exThread As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table " &
                                           """Supplier"": " & ex.Message, ex)
        End Try

        ' Nothing means no row was returned. Callers must check for it before reading any field.
        Return drSMSupplier

    End Function

    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSMSupplier

        Dim strSql As String
        Dim aList As New List(Of String)
        Dim drSMSupplier As clsDrSMSupplier = Nothing

        Try
            strSql = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], " &
                     "[TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], " &
                     "[Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], " &
                     "[EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], " &
                     "[RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], " &
                     "[POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], " &
                     "[IsEstimateSupplier] FROM [Supplier]"

            For Each spParam In aspParams
                ' As in Update, the '@' is required because the column name is derived from the
                ' parameter name.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. " &
                                                   "Parameter: " & spParam.ParameterName)
                End If
                ' Unlike Update, this uses Trim, which strips '@' from both ends. For example,
                ' "@Name@" gives the column [Name] while the placeholder keeps the full name
                ' "@Name@".
                aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' With no parameters the WHERE clause is left out, so the query behaves like the
            ' parameterless overload.
            If aList.Count > 0 Then
                ' Join here is the Visual Basic Strings.Join function, which takes the array first
                ' and the separator second. A parameter whose Value is DBNull matches no rows,
                ' because under the default ANSI_NULLS setting a comparison with NULL using = is
                ' never true.
                strSql &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            Using scConnection As New SqlClient.SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    ' The caller's parameter objects are added only after the SQL text is
                    ' complete. Their names must match the placeholders built above.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtSMSupplier As New clsDtSMSupplier
                            sdaAdapter.Fill(dtSMSupplier)
                            If dtSMSupplier.Rows.Count > 0 Then
                                ' Only the first of possibly many matching rows is kept. The query
                                ' has no ORDER BY, so which row comes first depends on the server.
                                drSMSupplier = CType(dtSMSupplier.Rows(0), clsDrSMSupplier)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch exThread As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table " &
                                           """Supplier"": " & ex.Message, ex)
        End Try

        ' The result is Nothing when no row matched. On failure the method throws instead of
        ' returning.
        Return drSMSupplier

    End Function

End Class
