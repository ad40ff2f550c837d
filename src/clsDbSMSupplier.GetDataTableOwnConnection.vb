' Reads rows from the Supplier table and returns them as a single typed row (clsDrSMSupplier), a
' typed table (clsDtSMSupplier) or a typed dataset (clsDsSMSupplier). Each method builds its own
' SELECT text and opens its own SqlConnection from mdlDeclaration.g_strConnectionStringBrivoRix.
' It binds any parameters, lets a SqlDataAdapter fill the result, and closes the connection, so
' calls share no state beyond that connection string and need no particular order. The ParamArray
' variants turn each SqlParameter into one WHERE condition on the column named after it, joined
' with AND; the Like variants compare string values with LIKE instead of =, and the Sort variants
' append the caller's ORDER BY text. Failures other than thread aborts are rethrown as an
' ApplicationException that names the table and keeps the original exception as InnerException.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier


#Region "Select Methods"

#Region "DataRow"

    ''' <summary>
    ''' Returns the first Supplier row that satisfies every given parameter, or Nothing when no row
    ''' does. String values are compared with LIKE and all other values with =. With no parameters
    ''' there is no WHERE clause, so the result is simply the first row the server returns for the
    ''' whole table. When several rows match, which one comes first is not fixed, because the query
    ''' has no ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As _
        SqlParameter) As clsDrSMSupplier
        ' Here the table name only feeds the error message built in the Catch block; the SQL text
        ' names [Supplier] directly, so changing this constant would not change what is queried.
        Const strTableName As String = "Supplier"

        ' The parameter-name check below also runs inside this Try. A badly named parameter
        ' therefore reaches the caller as the generic retrieval error from the outer Catch, with
        ' the specific message kept as the inner exception.
        Try
            Dim strSelect As String
            Dim spParam As SqlParameter
            ' Collects one condition per parameter. The conditions are later joined with AND, so a
            ' row must satisfy all of them to be returned.
            Dim lstWhere As New List(Of String)

            ' Declared with Dim rather than Const because a WHERE clause may be appended at run
            ' time. The same column list is written out separately in every method of this file,
            ' so adding or renaming a Supplier column means editing each copy. The square brackets
            ' let names such as [System], [Version] and [Name] be used as plain identifiers.
            strSelect = "SELECT [SupplierID], " &
                        "[Name], " &
                        "[SupplierTypeID], " &
                        "[CurrencyID], " &
                        "[ExternalReference], " &
                        "[TaxCodeID], " &
                        "[CreatedBy], " &
                        "[CreatedOn], " &
                        "[UpdatedBy], " &
                        "[UpdatedOn], " &
                        "[System], " &
                        "[SystemKey], " &
                        "[Version], " &
                        "[PaymentTermsID], " &
                        "[IsMill], " &
                        "[IsTransport], " &
                        "[EDIFileFormat], " &
                        "[EDIReference], " &
                        "[EDIEMail], " &
                        "[EDISubjectHeaderSuffix], " &
                        "[RollRefReference], " &
                        "[RollRefEDIEmail], " &
                        "[RollReferenceInterface], " &
                        "[POEDIReference], " &
                        "[POEDIEmail], " &
                        "[POEDIInterfaceOut], " &
                        "[POEDIInterfaceIn], " &
                        "[POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], " &
                        "[FacilityID], " &
                        "[IsEstimateSupplier] " &
                        "FROM [Supplier]"

            ' A call with no arguments gives an empty array, so the loop is skipped and lstWhere
            ' stays empty. A Nothing element would fail on ParameterName and surface through the
            ' outer Catch.
            For Each spParam In aspParams
                ' Check for no parametername or missing leading "@":
                If Not spParam.ParameterName.StartsWith("@") Then Throw New _
                                ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                     spParam.ParameterName)

                ' Now add to the where lst:
                If TypeOf spParam.Value Is String Then
                    ' The column name is the parameter name with '@' trimmed from both ends, so
                    ' each parameter must be named exactly after a Supplier column. Example:
                    ' "@Name" holding "Acme%" yields "[Name] LIKE @Name". The value itself still
                    ' travels as a parameter, and any % or _ wildcards must already be in it,
                    ' because none are added here; the value "%" alone matches every non-NULL
                    ' value of the column.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" &
                                 " LIKE " & spParam.ParameterName)
                Else
                    ' Non-string values such as integers, booleans or dates use exact equality.
                    ' DBNull.Value is not a String, so it also lands here as "= @Col", which under
                    ' SQL Server's default ANSI_NULLS setting matches no rows rather than the rows
                    ' whose column is NULL.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" &
                                 " = " & spParam.ParameterName)
                End If
            Next

            ' Example: "@Name" = "Acme%" and "@IsMill" = True append " WHERE [Name] LIKE @Name AND
            ' [IsMill] = @IsMill" after FROM [Supplier]. With no parameters nothing is appended
            ' and the whole table is read.
            If lstWhere.Count > 0 Then strSelect = strSelect & " WHERE " & Join(lstWhere.ToArray, " AND ")

            ' Each call opens a connection of its own rather than reusing one, so calls are
            ' independent of each other and can run in any order.
            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                ' Because the connection is opened here, the adapter's Fill below finds it already
                ' open and leaves it open instead of opening and closing it itself.
                objDbConn.Open()

                ' The command text now holds one @name placeholder per parameter, and AddRange
                ' binds the caller's SqlParameter objects to it. SqlClient lets a parameter belong
                ' to only one command's collection at a time, so each call needs its own
                ' SqlParameter instances.
                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    ' Add the parameters:
                    objDbComm.Parameters.AddRange(aspParams)

                    ' The adapter only runs the command's SELECT when Fill is called; no insert,
                    ' update or delete commands are set up, so it serves for reading only.
                    Using objDbAdapter As New SqlDataAdapter(objDbComm)

                        ' A fresh typed table receives the results, so rows from earlier calls can
                        ' never mix into this one.
                        Using objDataTable As New clsDtSMSupplier
                            objDbAdapter.Fill(objDataTable)
                            ' Only the first row is kept. If the table is empty, the function's
                            ' return value is never assigned and stays Nothing, which is how
                            ' callers learn that nothing matched. The CType cast succeeds only if
                            ' the table's rows are clsDrSMSupplier instances; otherwise the
                            ' InvalidCastException goes to the outer Catch.
                            If objDataTable.Rows.Count > 0 Then GetDataRowLike = CType(objDataTable.Rows(0), clsDrSMSupplier)
                        End Using
                    End Using
                End Using
                ' End Using would close the connection through Dispose anyway, including when an
                ' exception leaves the block early, so the connection is released on every path;
                ' this Close only ends it explicitly on the normal path.
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' A thread abort is rethrown unchanged instead of being wrapped, so code that watches
            ' for ThreadAbortException still sees its own exception type.
            Throw

        Catch ex As Exception
            ' Any other failure is wrapped: connecting, a SQL error such as an unknown column, the
            ' cast, or the '@' check above. The new ApplicationException's message names the table
            ' and repeats the original message, and the original exception is kept as
            ' InnerException with its stack trace.
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataRow: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Fetches the supplier with the given SupplierID as a typed row, or Nothing when no row has
    ''' that ID. Unlike GetDataRowLike, the filter is fixed, so the query text never changes between
    ''' calls.
    ''' </summary>
    Friend Shared Function GetDataRow(intSupplierID As Integer) As clsDrSMSupplier
        Const strTableName As String = "Supplier"

        Try
            ' A Const works here because the only variable part, the ID, is supplied through
            ' @SupplierID rather than joined into the text.
            Const strSelect As String = "SELECT [SupplierID], " &
                                        "[Name], " &
                                        "[SupplierTypeID], " &
                                        "[CurrencyID], " &
                                        "[ExternalReference], " &
                                        "[TaxCodeID], " &
                                        "[CreatedBy], " &
                                        "[CreatedOn], " &
                                        "[UpdatedBy], " &
                                        "[UpdatedOn], " &
                                        "[System], " &
                                        "[SystemKey], " &
                                        "[Version], " &
                                        "[PaymentTermsID], " &
                                        "[IsMill], " &
                                        "[IsTransport], " &
                                        "[EDIFileFormat], " &
                                        "[EDIReference], " &
                                        "[EDIEMail], " &
                                        "[EDISubjectHeaderSuffix], " &
                                        "[RollRefReference], " &
                                        "[RollRefEDIEmail], " &
                                        "[RollReferenceInterface], " &
                                        "[POEDIReference], " &
                                        "[POEDIEmail], " &
                                        "[POEDIInterfaceOut], " &
                                        "[POEDIInterfaceIn], " &
                                        "[POEDIReferenceReturn], " &
                                        "[POEDIEmailReturn], " &
                                        "[FacilityID], " &
                                        "[IsEstimateSupplier] " &
                                        "FROM [Supplier] WHERE [SupplierID] = @SupplierID"

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)
                    ' AddWithValue infers SqlDbType.Int from the Integer argument, so [SupplierID]
                    ' is compared with an integer parameter. Any integer is accepted, including 0
                    ' or negative values; an ID with no row simply produces an empty result.
                    objDbComm.Parameters.AddWithValue("@SupplierID", intSupplierID)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)

                        Using objDataTable As New clsDtSMSupplier
                            objDbAdapter.Fill(objDataTable)
                            ' If several rows carried this ID, only the first one returned would
                            ' be kept. An unmatched ID leaves the return value as Nothing rather
                            ' than raising an error.
                            If objDataTable.Rows.Count > 0 Then GetDataRow = CType(objDataTable.Rows(0), clsDrSMSupplier)
                        End Using
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataRow: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

#End Region

#Region "DataTable"

    ''' <summary>
    ''' Selects all records into a clsDtSMSupplier
    ''' </summary>
    ''' <returns>An Supplier datatable if successful; otherwise an exception is thrown</returns>
    ''' <remarks>Table: Supplier</remarks>
    Friend Shared Function GetDataTable() As clsDtSMSupplier
        Const strTableName As String = "Supplier"

        Try
            ' There is no WHERE or ORDER BY, so every Supplier row is read, in whatever order the
            ' server returns them.
            Const strSelect As String = "SELECT [SupplierID], " &
                                        "[Name], " &
                                        "[SupplierTypeID], " &
                                        "[CurrencyID], " &
                                        "[ExternalReference], " &
                                        "[TaxCodeID], " &
                                        "[CreatedBy], " &
                                        "[CreatedOn], " &
                                        "[UpdatedBy], " &
                                        "[UpdatedOn], " &
                                        "[System], " &
                                        "[SystemKey], " &
                                        "[Version], " &
                                        "[PaymentTermsID], " &
                                        "[IsMill], " &
                                        "[IsTransport], " &
                                        "[EDIFileFormat], " &
                                        "[EDIReference], " &
                                        "[EDIEMail], " &
                                        "[EDISubjectHeaderSuffix], " &
                                        "[RollRefReference], " &
                                        "[RollRefEDIEmail], " &
                                        "[RollReferenceInterface], " &
                                        "[POEDIReference], " &
                                        "[POEDIEmail], " &
                                        "[POEDIInterfaceOut], " &
                                        "[POEDIInterfaceIn], " &
                                        "[POEDIReferenceReturn], " &
                                        "[POEDIEmailReturn], " &
                                        "[FacilityID], " &
                                        "[IsEstimateSupplier] " &
                                        "FROM [Supplier]"

            ' As in the row methods, the connection is local to this call and is closed by End
            ' Using even if Fill throws.
            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' The return value is created before Fill because Fill needs an existing
                        ' table to add rows to. An empty Supplier table therefore gives back an
                        ' empty clsDtSMSupplier, never Nothing.
                        GetDataTable = New clsDtSMSupplier
                        ' fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataTable)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' Thread aborts pass through unchanged here too, for the same reason as in the row
            ' methods.
            Throw

        Catch ex As Exception
            ' On any failure the caller gets this exception instead of a table, so a partly filled
            ' table is never returned.
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataTable: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns every Supplier row in the order given by the caller's ORDER BY text. Example:
    ''' "[Name] DESC" produces "... FROM [Supplier] ORDER BY [Name] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtSMSupplier
        Const strTableName As String = "Supplier"

        Try
            ' The ORDER BY text is joined into the SQL as written, not passed as a parameter, so
            ' it must be valid SQL column and direction syntax. An empty string leaves "ORDER BY"
            ' with nothing after it; SQL Server rejects that, and the error comes back as the
            ' wrapped ApplicationException.
            Dim strSelect As String = "SELECT [SupplierID], " &
                                      "[Name], " &
                                      "[SupplierTypeID], " &
                                      "[CurrencyID], " &
                                      "[ExternalReference], " &
                                      "[TaxCodeID], " &
                                      "[CreatedBy], " &
                                      "[CreatedOn], " &
                                      "[UpdatedBy], " &
                                      "[UpdatedOn], " &
                                      "[System], " &
                                      "[SystemKey], " &
                                      "[Version], " &
                                      "[PaymentTermsID], " &
                                      "[IsMill], " &
                                      "[IsTransport], " &
                                      "[EDIFileFormat], " &
                                      "[EDIReference], " &
                                      "[EDIEMail], " &
                                      "[EDISubjectHeaderSuffix], " &
                                      "[RollRefReference], " &
                                      "[RollRefEDIEmail], " &
                                      "[RollReferenceInterface], " &
                                      "[POEDIReference], " &
                                      "[POEDIEmail], " &
                                      "[POEDIInterfaceOut], " &
                                      "[POEDIInterfaceIn], " &
                                      "[POEDIReferenceReturn], " &
                                      "[POEDIEmailReturn], " &
                                      "[FacilityID], " &
                                      "[IsEstimateSupplier] " &
                                      "FROM [Supplier]" &
                                      " ORDER BY " & strOrderBy

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' Created before Fill so that the rows have a table to go into; no rows
                        ' gives an empty table.
                        GetDataTableSort = New clsDtSMSupplier
                        ' fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataTable: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns all Supplier rows whose columns equal every given parameter value, with the
    ''' conditions joined by AND. Unlike GetDataTableLike, strings are matched with = as well, so %
    ''' and _ in a value are plain characters. With no parameters the whole table is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtSMSupplier
        Const strTableName As String = "Supplier"

        Try
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSelect = "SELECT [SupplierID], " &
                        "[Name], " &
                        "[SupplierTypeID], " &
                        "[CurrencyID], " &
                        "[ExternalReference], " &
                        "[TaxCodeID], " &
                        "[CreatedBy], " &
                        "[CreatedOn], " &
                        "[UpdatedBy], " &
                        "[UpdatedOn], " &
                        "[System], " &
                        "[SystemKey], " &
                        "[Version], " &
                        "[PaymentTermsID], " &
                        "[IsMill], " &
                        "[IsTransport], " &
                        "[EDIFileFormat], " &
                        "[EDIReference], " &
                        "[EDIEMail], " &
                        "[EDISubjectHeaderSuffix], " &
                        "[RollRefReference], " &
                        "[RollRefEDIEmail], " &
                        "[RollReferenceInterface], " &
                        "[POEDIReference], " &
                        "[POEDIEmail], " &
                        "[POEDIInterfaceOut], " &
                        "[POEDIInterfaceIn], " &
                        "[POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], " &
                        "[FacilityID], " &
                        "[IsEstimateSupplier] " &
                        "FROM [Supplier]"

            ' Every parameter becomes an equality test on the column named by the parameter minus
            ' its '@'. A name that is not a Supplier column passes this check but makes the SQL
            ' fail when it runs, and that failure reaches the outer Catch.
            For Each spParam In aspParams
                ' Check for no parametername or missing leading "@":
                If Not spParam.ParameterName.StartsWith("@") Then Throw New _
                                ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                     spParam.ParameterName)

                ' Now add to the where lst:
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" &
                             " = " & spParam.ParameterName)
            Next

            ' Example: "@SupplierTypeID" = 3 and "@CurrencyID" = 1 append " WHERE [SupplierTypeID]
            ' = @SupplierTypeID AND [CurrencyID] = @CurrencyID".
            If lstWhere.Count > 0 Then strSelect = strSelect & " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                ' The placeholders written into strSelect above are filled from the same
                ' SqlParameter objects, so names in the text and in the collection always match.
                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    ' Add the parameters:
                    objDbComm.Parameters.AddRange(aspParams)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' An empty result gives an empty table rather than Nothing.
                        GetDataTable = New clsDtSMSupplier
                        ' fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataTable)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataTable: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Combines the equality filter of the ParamArray GetDataTable with a caller-supplied ORDER BY,
    ''' so both rules above apply: each parameter must be named after a column, and the ORDER BY
    ''' text goes into the SQL as written.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String,
                                       ParamArray aspParams() As SqlParameter) As clsDtSMSupplier
        Const strTableName As String = "Supplier"

        Try
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSelect = "SELECT [SupplierID], " &
                        "[Name], " &
                        "[SupplierTypeID], " &
                        "[CurrencyID], " &
                        "[ExternalReference], " &
                        "[TaxCodeID], " &
                        "[CreatedBy], " &
                        "[CreatedOn], " &
                        "[UpdatedBy], " &
                        "[UpdatedOn], " &
                        "[System], " &
                        "[SystemKey], " &
                        "[Version], " &
                        "[PaymentTermsID], " &
                        "[IsMill], " &
                        "[IsTransport], " &
                        "[EDIFileFormat], " &
                        "[EDIReference], " &
                        "[EDIEMail], " &
                        "[EDISubjectHeaderSuffix], " &
                        "[RollRefReference], " &
                        "[RollRefEDIEmail], " &
                        "[RollReferenceInterface], " &
                        "[POEDIReference], " &
                        "[POEDIEmail], " &
                        "[POEDIInterfaceOut], " &
                        "[POEDIInterfaceIn], " &
                        "[POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], " &
                        "[FacilityID], " &
                        "[IsEstimateSupplier] " &
                        "FROM [Supplier]"

            ' Same handling as in GetDataTable: string values are compared with =, not LIKE.
            For Each spParam In aspParams
                ' Check for no parametername or missing leading "@":
                If Not spParam.ParameterName.StartsWith("@") Then Throw New _
                                ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                     spParam.ParameterName)

                ' Now add to the where lst:
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" &
                             " = " & spParam.ParameterName)
            Next

            ' The WHERE clause has to be appended before the ORDER BY on the next line, because
            ' SQL requires WHERE to come first; swapping these two steps would produce invalid
            ' SQL.
            If lstWhere.Count > 0 Then strSelect = strSelect & " WHERE " & Join(lstWhere.ToArray, " AND ")

            ' Example: strOrderBy "[Name]" with one parameter "@IsMill" gives "... FROM [Supplier]
            ' WHERE [IsMill] = @IsMill ORDER BY [Name]". With no parameters, only the ORDER BY is
            ' added.
            strSelect = strSelect & " ORDER BY " & strOrderBy

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    ' Add the parameters:
                    objDbComm.Parameters.AddRange(aspParams)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' Created before Fill, so an unmatched filter returns an empty table.
                        GetDataTableSort = New clsDtSMSupplier
                        ' fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataTable: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns every Supplier row that satisfies all parameters, using LIKE for string values and =
    ''' for the rest. It is the table-returning counterpart of GetDataRowLike, so all matching rows
    ''' are kept instead of only the first.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtSMSupplier
        Const strTableName As String = "Supplier"

        Try
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSelect = "SELECT [SupplierID], " &
                        "[Name], " &
                        "[SupplierTypeID], " &
                        "[CurrencyID], " &
                        "[ExternalReference], " &
                        "[TaxCodeID], " &
                        "[CreatedBy], " &
                        "[CreatedOn], " &
                        "[UpdatedBy], " &
                        "[UpdatedOn], " &
                        "[System], " &
                        "[SystemKey], " &
                        "[Version], " &
                        "[PaymentTermsID], " &
                        "[IsMill], " &
                        "[IsTransport], " &
                        "[EDIFileFormat], " &
                        "[EDIReference], " &
                        "[EDIEMail], " &
                        "[EDISubjectHeaderSuffix], " &
                        "[RollRefReference], " &
                        "[RollRefEDIEmail], " &
                        "[RollReferenceInterface], " &
                        "[POEDIReference], " &
                        "[POEDIEmail], " &
                        "[POEDIInterfaceOut], " &
                        "[POEDIInterfaceIn], " &
                        "[POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], " &
                        "[FacilityID], " &
                        "[IsEstimateSupplier] " &
                        "FROM [Supplier]"

            ' The condition type depends on each parameter's Value at call time, so the same
            ' parameter name can produce LIKE in one call and = in another.
            For Each spParam In aspParams
                ' Check for no parametername or missing leading "@":
                If Not spParam.ParameterName.StartsWith("@") Then Throw New _
                                ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                     spParam.ParameterName)

                ' Now add to the where lst:
                If TypeOf spParam.Value Is String Then
                    ' Example: "@ExternalReference" = "AB%" matches rows whose ExternalReference
                    ' starts with AB. The pattern is matched by SQL Server, so the server's
                    ' collation decides whether case matters.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" &
                                 " LIKE " & spParam.ParameterName)
                Else
                    ' Integers, booleans, dates and DBNull.Value fall through to equality.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" &
                                 " = " & spParam.ParameterName)
                End If
            Next

            ' Conditions are joined with AND, never OR, so every extra parameter can only narrow
            ' the result.
            If lstWhere.Count > 0 Then strSelect = strSelect & " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    ' Add the parameters:
                    objDbComm.Parameters.AddRange(aspParams)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' Created before Fill; no match gives an empty table.
                        GetDataTableLike = New clsDtSMSupplier
                        ' fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataTableLike)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataTable: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Applies the same LIKE-or-equality filter as GetDataTableLike and then sorts the rows with
    ''' the caller's ORDER BY text.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String,
                                           ParamArray aspParams() As SqlParameter) As clsDtSMSupplier
        Const strTableName As String = "Supplier"

        Try
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSelect = "SELECT [SupplierID], " &
                        "[Name], " &
                        "[SupplierTypeID], " &
                        "[CurrencyID], " &
                        "[ExternalReference], " &
                        "[TaxCodeID], " &
                        "[CreatedBy], " &
                        "[CreatedOn], " &
                        "[UpdatedBy], " &
                        "[UpdatedOn], " &
                        "[System], " &
                        "[SystemKey], " &
                        "[Version], " &
                        "[PaymentTermsID], " &
                        "[IsMill], " &
                        "[IsTransport], " &
                        "[EDIFileFormat], " &
                        "[EDIReference], " &
                        "[EDIEMail], " &
                        "[EDISubjectHeaderSuffix], " &
                        "[RollRefReference], " &
                        "[RollRefEDIEmail], " &
                        "[RollReferenceInterface], " &
                        "[POEDIReference], " &
                        "[POEDIEmail], " &
                        "[POEDIInterfaceOut], " &
                        "[POEDIInterfaceIn], " &
                        "[POEDIReferenceReturn], " &
                        "[POEDIEmailReturn], " &
                        "[FacilityID], " &
                        "[IsEstimateSupplier] " &
                        "FROM [Supplier]"

            ' Each parameter is checked for its '@' before the SQL runs. A failed check throws
            ' inside the Try and is wrapped like any other error.
            For Each spParam In aspParams
                ' Check for no parametername or missing leading "@":
                If Not spParam.ParameterName.StartsWith("@") Then Throw New _
                                ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                     spParam.ParameterName)

                ' Now add to the where lst:
                If TypeOf spParam.Value Is String Then
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" &
                                 " LIKE " & spParam.ParameterName)
                Else
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" &
                                 " = " & spParam.ParameterName)
                End If
            Next

            ' Must stay ahead of the ORDER BY step below, because SQL requires WHERE before ORDER
            ' BY.
            If lstWhere.Count > 0 Then strSelect = strSelect & " WHERE " & Join(lstWhere.ToArray, " AND ")

            ' Example: "@Name" = "A%" with strOrderBy "[Name]" gives "... WHERE [Name] LIKE @Name
            ' ORDER BY [Name]", so every supplier whose name starts with A is returned
            ' alphabetically.
            strSelect = strSelect & " ORDER BY " & strOrderBy

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    ' Add the parameters:
                    objDbComm.Parameters.AddRange(aspParams)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' Created before Fill, so no matching rows gives an empty table.
                        GetDataTableLikeSort = New clsDtSMSupplier
                        ' fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataTableLikeSort)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataTable: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns a table holding the Supplier row with the given ID. An unknown ID gives an empty
    ''' table rather than Nothing, which is the main difference from GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataTable(intSupplierID As Integer) As clsDtSMSupplier
        Const strTableName As String = "Supplier"

        Try
            Const strSelect As String = "SELECT [SupplierID], " &
                                        "[Name], " &
                                        "[SupplierTypeID], " &
                                        "[CurrencyID], " &
                                        "[ExternalReference], " &
                                        "[TaxCodeID], " &
                                        "[CreatedBy], " &
                                        "[CreatedOn], " &
                                        "[UpdatedBy], " &
                                        "[UpdatedOn], " &
                                        "[System], " &
                                        "[SystemKey], " &
                                        "[Version], " &
                                        "[PaymentTermsID], " &
                                        "[IsMill], " &
                                        "[IsTransport], " &
                                        "[EDIFileFormat], " &
                                        "[EDIReference], " &
                                        "[EDIEMail], " &
                                        "[EDISubjectHeaderSuffix], " &
                                        "[RollRefReference], " &
                                        "[RollRefEDIEmail], " &
                                        "[RollReferenceInterface], " &
                                        "[POEDIReference], " &
                                        "[POEDIEmail], " &
                                        "[POEDIInterfaceOut], " &
                                        "[POEDIInterfaceIn], " &
                                        "[POEDIReferenceReturn], " &
                                        "[POEDIEmailReturn], " &
                                        "[FacilityID], " &
                                        "[IsEstimateSupplier] " &
                                        "FROM [Supplier] WHERE [SupplierID] = @SupplierID"

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)
                    ' The integer ID is bound as a parameter, so the query text stays constant
                    ' whatever the ID.
                    objDbComm.Parameters.AddWithValue("@SupplierID", intSupplierID)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' An unmatched ID leaves this table with zero rows.
                        GetDataTable = New clsDtSMSupplier
                        ' fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataTable)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataTable: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Same ID filter as GetDataTable(intSupplierID), with the caller's ORDER BY appended after the
    ''' WHERE. The ordering only has an effect if more than one row shares the ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, intSupplierID As Integer) As clsDtSMSupplier
        Const strTableName As String = "Supplier"

        Try
            ' Dim rather than Const because strOrderBy is joined in at run time. @SupplierID stays
            ' a bound parameter, while the ORDER BY text is inserted as written.
            Dim strSelect As String = "SELECT [SupplierID], " &
                                      "[Name], " &
                                      "[SupplierTypeID], " &
                                      "[CurrencyID], " &
                                      "[ExternalReference], " &
                                      "[TaxCodeID], " &
                                      "[CreatedBy], " &
                                      "[CreatedOn], " &
                                      "[UpdatedBy], " &
                                      "[UpdatedOn], " &
                                      "[System], " &
                                      "[SystemKey], " &
                                      "[Version], " &
                                      "[PaymentTermsID], " &
                                      "[IsMill], " &
                                      "[IsTransport], " &
                                      "[EDIFileFormat], " &
                                      "[EDIReference], " &
                                      "[EDIEMail], " &
                                      "[EDISubjectHeaderSuffix], " &
                                      "[RollRefReference], " &
                                      "[RollRefEDIEmail], " &
                                      "[RollReferenceInterface], " &
                                      "[POEDIReference], " &
                                      "[POEDIEmail], " &
                                      "[POEDIInterfaceOut], " &
                                      "[POEDIInterfaceIn], " &
                                      "[POEDIReferenceReturn], " &
                                      "[POEDIEmailReturn], " &
                                      "[FacilityID], " &
                                      "[IsEstimateSupplier] " &
                                      "FROM [Supplier] WHERE [SupplierID] = @SupplierID ORDER BY " &
                                      strOrderBy

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)
                    ' Parameter type is inferred as Int from the Integer argument, as in
                    ' GetDataRow.
                    objDbComm.Parameters.AddWithValue("@SupplierID", intSupplierID)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' Created before Fill; an unknown ID yields an empty table.
                        GetDataTableSort = New clsDtSMSupplier
                        ' fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataTable: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

#End Region

#Region "DataSet"

    ''' <summary>
    ''' Returns every Supplier row inside a new clsDsSMSupplier, loaded into the DataSet table named
    ''' "Supplier".
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsSMSupplier
        ' In the DataSet methods this constant does more than label errors: it is also the table
        ' name passed to Fill below.
        Const strTableName As String = "Supplier"

        Try
            Const strSelect As String = "SELECT [SupplierID], " &
                                        "[Name], " &
                                        "[SupplierTypeID], " &
                                        "[CurrencyID], " &
                                        "[ExternalReference], " &
                                        "[TaxCodeID], " &
                                        "[CreatedBy], " &
                                        "[CreatedOn], " &
                                        "[UpdatedBy], " &
                                        "[UpdatedOn], " &
                                        "[System], " &
                                        "[SystemKey], " &
                                        "[Version], " &
                                        "[PaymentTermsID], " &
                                        "[IsMill], " &
                                        "[IsTransport], " &
                                        "[EDIFileFormat], " &
                                        "[EDIReference], " &
                                        "[EDIEMail], " &
                                        "[EDISubjectHeaderSuffix], " &
                                        "[RollRefReference], " &
                                        "[RollRefEDIEmail], " &
                                        "[RollReferenceInterface], " &
                                        "[POEDIReference], " &
                                        "[POEDIEmail], " &
                                        "[POEDIInterfaceOut], " &
                                        "[POEDIInterfaceIn], " &
                                        "[POEDIReferenceReturn], " &
                                        "[POEDIEmailReturn], " &
                                        "[FacilityID], " &
                                        "[IsEstimateSupplier] " &
                                        "FROM [Supplier]"

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' Fill(DataSet, name) loads the rows into the DataSet table with that
                        ' name. The name must therefore match the typed table inside
                        ' clsDsSMSupplier; a different name would make Fill add a new, untyped
                        ' table of that name instead.
                        GetDataSet = New clsDsSMSupplier

                        ' fill the Supplier table in the DataSet with the rows in the Adapter:
                        ' Fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataSet, strTableName)
                    End Using
                End Using
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            ' The dataset created above never reaches the caller when this is thrown.
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataSet: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Like GetDataSet, but the rows are loaded in the order given by strOrderBy, which is joined
    ''' into the SQL as written.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsSMSupplier
        Const strTableName As String = "Supplier"

        Try
            ' Example: "[SupplierID]" gives "... FROM [Supplier] ORDER BY [SupplierID]". An empty
            ' string leaves a bare ORDER BY, which SQL Server rejects.
            Dim strSelect As String = "SELECT [SupplierID], " &
                                      "[Name], " &
                                      "[SupplierTypeID], " &
                                      "[CurrencyID], " &
                                      "[ExternalReference], " &
                                      "[TaxCodeID], " &
                                      "[CreatedBy], " &
                                      "[CreatedOn], " &
                                      "[UpdatedBy], " &
                                      "[UpdatedOn], " &
                                      "[System], " &
                                      "[SystemKey], " &
                                      "[Version], " &
                                      "[PaymentTermsID], " &
                                      "[IsMill], " &
                                      "[IsTransport], " &
                                      "[EDIFileFormat], " &
                                      "[EDIReference], " &
                                      "[EDIEMail], " &
                                      "[EDISubjectHeaderSuffix], " &
                                      "[RollRefReference], " &
                                      "[RollRefEDIEmail], " &
                                      "[RollReferenceInterface], " &
                                      "[POEDIReference], " &
                                      "[POEDIEmail], " &
                                      "[POEDIInterfaceOut], " &
                                      "[POEDIInterfaceIn], " &
                                      "[POEDIReferenceReturn], " &
                                      "[POEDIEmailReturn], " &
                                      "[FacilityID], " &
                                      "[IsEstimateSupplier] " &
                                      "FROM [Supplier]" &
                                      " ORDER BY " & strOrderBy

            Using objDbConn As New SqlConnection(mdlDeclaration.g_strConnectionStringBrivoRix)
                objDbConn.Open()

                Using objDbComm As New SqlCommand(strSelect, objDbConn)

                    Using objDbAdapter As New SqlDataAdapter(objDbComm)
                        ' Filled into the "Supplier" table through strTableName, so the same name
                        ' rule as in GetDataSet applies.
                        GetDataSetSort = New clsDsSMSupplier
                        ' Fill all the rows of the Adapter into the datatable:
                        objDbAdapter.Fill(GetDataSetSort, strTableName)
                    End Using
                End Using

                ' As elsewhere, End Using would close the connection even without this call,
                ' including on the exception path.
                objDbConn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException(String.Concat("clsDbSMSupplier.GetDataSet: Error " &
                                                         "retrieving data from table " &
                                                         """", strTableName, """: ", ex.Message), ex)
        End Try

    End Function

#End Region

#End Region

End Class
