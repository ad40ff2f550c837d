Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Valtatia.Utilities
Imports BrivoRix.MYOBLiveInterface.clsDbSMCustomer

Partial Friend NotInheritable Class clsDbSMCustomer

#Region "Data Retrieval Methods"

    ' Methods to return a DataSet. These methods can be invoked directly by other classes to return and 
    ' application-specific DataSet. 

    ''' <summary>
    ''' Builds an ORDER BY clause from a list of column names, each optionally followed by ASC or DESC.
    ''' </summary>
    ''' <param name="strOrderBy">The columns to order by. Empty or null string returns an empty clause.</param>
    ''' <returns>The ORDER BY clause, with a leading space, or an empty string.</returns>
    Private Shared Function GetOrderByClause(strOrderBy As String) As String
        ' In Visual Basic a Nothing string compares equal to "", so a null argument also returns
        ' no clause. A string of only spaces is not equal to "" and goes on to the pattern check,
        ' which rejects it because at least one column is required.
        If strOrderBy = "" Then
            Return ""
        End If

        ' One column reference is a bracketed name holding anything but square brackets, or a run
        ' of word characters. Further parts can be joined with dots, as in Customer.[Name],
        ' followed by optional whitespace and ASC or DESC. Bracketed names may contain spaces and
        ' unbracketed names may not.
        Dim strColumn As String = "(\[[^\[\]]+\]|\w+)(\.(\[[^\[\]]+\]|\w+))*(\s+(ASC|DESC))?"
        ' The whole text must be one or more column references separated by commas, each with an
        ' optional ASC or DESC. Any other text fails the anchored match and never reaches the SQL,
        ' for example a semicolon, a quote outside square brackets or a keyword. IgnoreCase lets
        ' "asc" and "Desc" pass. For example, "[Name] DESC, CustomerID" passes and "Name; SELECT
        ' 1" is rejected. The check does not confirm that a column exists, so SQL Server reports
        ' an unknown name when the query runs.
        If Not Regex.IsMatch(strOrderBy, "^\s*" + strColumn + "(\s*,\s*" + strColumn + ")*\s*$", RegexOptions.IgnoreCase) Then
            ' Every caller builds its SQL inside a Try. This exception is therefore caught there
            ' and rethrown inside a second ApplicationException that names the method, with this
            ' one kept as InnerException.
            Throw New ApplicationException("Invalid ORDER BY expression: " + strOrderBy)
        End If

        ' The leading space is needed because the result is appended directly after "FROM
        ' [Customer]" or after the last WHERE condition. For example, "Name DESC" gives " ORDER BY
        ' Name DESC".
        Return " ORDER BY " + strOrderBy
    End Function

#Region "GetDataSet"

    ''' <summary>
    ''' Retrieves a sorted DataSet containing the record with the given CustomerID.
    ''' </summary>
    ''' <param name="strOrderBy">A String containing the name of one field to order by. Empty or null string allowed.</param>
    ''' <param name="intCustomerID">The CustomerID ID of the record.</param>
    ''' <returns>A DataSet containing the matching records.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String, intCustomerID As Integer) As clsDsSMCustomer
        ' Everything in this block leaves through the Catch as ApplicationException, with the
        ' original kept as InnerException. That includes an ORDER BY text rejected by
        ' GetOrderByClause and a failed Open.
        Try
            ' Build the SQL to retrieve from the database including, if appropriate, the ORDER BY clause
            Dim strSQL As String = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]" +
                                       " WHERE [CustomerID] = @CustomerID" +
                                       GetOrderByClause(strOrderBy)

            ' Open the connection 
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                ' A failure to open, such as a bad connection string or an unreachable server,
                ' surfaces here and is wrapped with this method's name. The Using blocks dispose
                ' the connection, command and adapter on every exit path, including exceptions.
                scConnection.Open()

                ' Instantiate the Command (SQL + Connection) object
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    ' Add the parameters
                    scCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                    ' Fill is given the source table name "Customer" and puts the rows into the
                    ' data set's table of that name. If clsDsSMCustomer holds no table by that
                    ' name, Fill adds a new one instead.
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        ' Instantiate the DataSet
                        GetDataSetSort = New clsDsSMCustomer()


                        ' Fill the DataSet with the Customer record
                        sdaDataAdapter.Fill(GetDataSetSort, "Customer")

                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' Retrieves a DataSet containing the record with the given CustomerID.
    ''' </summary>
    ''' <param name="intCustomerID">The CustomerID ID of the record.</param>
    ''' <returns>A DataSet containing the matching records.</returns>
    Friend Shared Function GetRecord(intCustomerID As Integer) As clsDsSMCustomer
        ' A CustomerID with no row is not an error. A data set with no Customer rows is returned,
        ' never Nothing.
        Try
            ' Build the SQL to retrieve from the database
            Dim strSQL As String = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]" +
                                       " WHERE [CustomerID] = @CustomerID"

            ' Open the connection 
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                ' Instantiate the Command (SQL + Connection) object
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    ' Add the parameters
                    scCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        ' Instantiate the DataSet
                        GetRecord = New clsDsSMCustomer()


                        ' Fill the DataSet with the Customer record
                        sdaDataAdapter.Fill(GetRecord, "Customer")

                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetRecord: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' Retrieves a filtered DataSet. Hard-coded options for simple non-strings are supported, the option for a where parameter is
    ''' supplied for queries that cannot be hard-coded.
    ''' </summary>
    ''' <param name="aspParams">ParamArray array of SQLParameter objects containing the ParameterName and Value to filter by.</param>
    ''' <returns>A DataSet containing the matching records.</returns>
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsSMCustomer
        ' A single Integer argument binds to the ID overload above. This overload takes only
        ' SqlParameter arguments and, called with none, returns the whole Customer table.
        Try
            Dim lststrClauses As New List(Of String)
            Dim strSQL As String

            ' Build the SQL to retrieve from the database
            strSQL = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Add any hard-coded clauses to an array to concatenate into the SQL
            ' Parameter must have the same name (apart from the leading @) as the Customer table field
            ' Only hard-coded where clauses for simple non-string fields are supported using this method
            For Each spParam In aspParams
                ' The name is checked before any SQL is built or the connection opened, so a name
                ' without '@' fails without a round trip to the server.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                End If
                ' The column name is the parameter name with '@' removed from both ends, so
                ' ParameterName must be '@' plus a Customer column name. For example,
                ' "@CustomerTypeID" becomes "[CustomerTypeID] = @CustomerTypeID". A Value of
                ' DBNull.Value gives a comparison with NULL, which matches no row under SQL
                ' Server's default ANSI_NULLS setting.
                lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
            Next
            ' With no parameters no WHERE is added, and every Customer row is returned.
            If lststrClauses.Count > 0 Then
                ' With two parameters this gives " WHERE [CustomerTypeID] = @CustomerTypeID AND
                ' [CurrencyID] = @CurrencyID". Every condition must hold, since there is no OR
                ' form.
                strSQL = strSQL + " WHERE " + Join(lststrClauses.ToArray(), " AND ")
            End If

            ' Open the connection 
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                ' Each call opens its own connection from g_strConnectionStringBrivoRix, so it
                ' takes no part in any connection or transaction the caller holds.
                scConnection.Open()

                ' Instantiate the Command (SQL + Connection) object
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    ' Add the parameters
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        ' Instantiate the DataSet
                        GetRecord = New clsDsSMCustomer()


                        ' Fill the DataSet with the Customer record
                        sdaDataAdapter.Fill(GetRecord, "Customer")

                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetRecord: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' Retrieves a filtered DataSet. Hard-coded options for simple non-strings are supported, the option for a where parameter is
    ''' supplied for queries that cannot be hard-coded.
    ''' </summary>
    ''' <param name="aspParams">ParamArray array of SQLParameter objects containing the ParameterName and Value to filter by.</param>
    ''' <returns>A DataSet containing the matching records.</returns>
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsSMCustomer
        ' This is the same as the filtered GetRecord, except that String values are compared with
        ' LIKE. Other values still use =.
        Try
            Dim lststrClauses As New List(Of String)
            Dim strSQL As String

            ' Build the SQL to retrieve from the database
            strSQL = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Add any hard-coded clauses to an array to concatenate into the SQL
            ' Parameter must have the same name (apart from the leading @) as the Customer table field
            For Each spParam In aspParams
                ' An invalid name stops the call here, before any clause or connection is created.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                End If
                ' Only a Value whose runtime type is String switches to LIKE. In such a value the
                ' characters %, _ and [ act as pattern characters, so they need escaping to be
                ' matched literally. For example, "@Name" with "North%" matches every name
                ' beginning with North.
                If TypeOf spParam.Value Is String Then
                    lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] LIKE " + spParam.ParameterName)
                Else
                    ' Values of any other type use =, including SqlString and DBNull.Value. The
                    ' DBNull.Value case matches no row.
                    lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                End If
            Next
            If lststrClauses.Count > 0 Then
                strSQL = strSQL + " WHERE " + Join(lststrClauses.ToArray(), " AND ")
            End If

            ' Open the connection 
            Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
                scConnection.Open()

                ' Instantiate the Command (SQL + Connection) object
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    ' Add the parameters
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        ' Instantiate the DataSet
                        GetRecordLike = New clsDsSMCustomer()


                        ' Fill the DataSet with the Customer record
                        sdaDataAdapter.Fill(GetRecordLike, "Customer")

                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetRecord: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

#End Region 'GetDataSet

#Region "GetDataRow"

    ''' <summary>
    ''' This runs on the caller's connection and never closes or disposes it. SqlDataAdapter.Fill
    ''' opens a closed connection and closes it again afterwards, and leaves an open one open. If
    ''' the caller has begun a SqlTransaction on this connection, SqlClient refuses the command
    ''' because its Transaction is not set. With no WHERE and no ORDER BY, SQL Server decides which
    ''' row comes back first.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection) As clsDrSMCustomer
        ' No matching row, including an empty table, returns Nothing rather than an empty row, so
        ' callers must test for Nothing.
        GetDataRow = Nothing
        Try
            ' Build the SQL to retrieve from the database
            Dim strSQL As String = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    Using dtResults As New clsDtSMCustomer()

                        ' Fill the DataSet with the record
                        sdaDataAdapter.Fill(dtResults)

                        ' Only the first row is returned and any further rows are dropped.
                        ' Disposing dtResults at End Using does not remove its rows, so the
                        ' returned row stays readable.
                        If dtResults.Rows.Count > 0 Then
                            GetDataRow = dtResults.Rows(0)
                        End If

                    End Using
                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataRow: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' This returns the first row whose columns equal every parameter value, or Nothing when none
    ''' match. Each ParameterName must be '@' plus a Customer column name. It uses the caller's
    ''' connection and leaves it open or closed as it was found.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection,
                                      ByVal ParamArray aspParams() As SqlParameter) As clsDrSMCustomer
        GetDataRow = Nothing
        Try
            Dim lststrClauses As New List(Of String)
            Dim strSQL As String

            ' Build the SQL to retrieve from the database
            strSQL = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Add any hard-coded clauses to an array to concatenate into the SQL
            ' Parameter must have the same name (apart from the leading @) as the Customer table field
            ' Only hard-coded where clauses for simple non-string fields are supported using this method
            For Each spParam In aspParams
                ' The name is checked before the command is built, so the caller's connection is
                ' not touched for a bad name.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                End If
                lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
            Next
            If lststrClauses.Count > 0 Then
                strSQL = strSQL + " WHERE " + Join(lststrClauses.ToArray(), " AND ")
            End If

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddRange(aspParams)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    Using dtResults As New clsDtSMCustomer()

                        ' Fill the DataSet with the record
                        sdaDataAdapter.Fill(dtResults)

                        ' Without an ORDER BY, when several rows match, which one comes first is
                        ' not fixed.
                        If dtResults.Rows.Count > 0 Then
                            GetDataRow = dtResults.Rows(0)
                        End If

                    End Using
                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataRow: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' This is the same as GetDataRow with parameters, but String values are compared with LIKE. It
    ''' returns the first match, or Nothing when no row matches.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrSMCustomer
        GetDataRowLike = Nothing
        Try
            Dim lststrClauses As New List(Of String)
            Dim strSQL As String

            ' Build the SQL to retrieve from the database
            strSQL = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Add any hard-coded clauses to an array to concatenate into the SQL
            ' Parameter must have the same name (apart from the leading @) as the Customer table field
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                End If
                ' A String value becomes a LIKE pattern, and any other type is compared with =.
                If TypeOf spParam.Value Is String Then
                    lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] LIKE " + spParam.ParameterName)
                Else
                    lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                End If
            Next
            If lststrClauses.Count > 0 Then
                strSQL = strSQL + " WHERE " + Join(lststrClauses.ToArray(), " AND ")
            End If

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddRange(aspParams)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    Using dtResults As New clsDtSMCustomer()

                        ' Fill the DataSet with the record
                        sdaDataAdapter.Fill(dtResults)

                        ' A pattern such as "North%" can match many rows, but only the first is
                        ' returned, in no fixed order.
                        If dtResults.Rows.Count > 0 Then
                            GetDataRowLike = dtResults.Rows(0)
                        End If

                    End Using
                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataRow: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' This looks up a row by ID on the caller's connection and returns Nothing when no row has
    ''' this CustomerID.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection,
                                            intCustomerID As Integer) As clsDrSMCustomer
        GetDataRow = Nothing
        Try
            ' Build the SQL to retrieve from the database
            Dim strSQL As String = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]" +
                                       " WHERE [CustomerID] = @CustomerID"

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    Using dtResults As New clsDtSMCustomer()

                        ' Fill the DataSet with the record
                        sdaDataAdapter.Fill(dtResults)

                        ' Any further rows with the same CustomerID are dropped.
                        If dtResults.Rows.Count > 0 Then
                            GetDataRow = dtResults.Rows(0)
                        End If

                    End Using
                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataRow: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

#End Region 'GetDataRow

#Region "GetDataTable"

#Region "Overrides"
    ''' <summary>
    ''' This returns every Customer row in no set order, using the caller's connection. An empty
    ''' table gives an empty clsDtSMCustomer, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection) As clsDtSMCustomer
        ' Optional Overrides
        Try
            ' Build the SQL to retrieve from the database
            Dim strSQL As String = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    GetDataTable = New clsDtSMCustomer()

                    ' Fill the DataTable with the record
                    sdaDataAdapter.Fill(GetDataTable)

                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' Retrieves an optionally SORTED DataTable of all records.
    ''' </summary>
    ''' <param name="strOrderBy">A String containing the name of one field to order by. Empty or null string allowed.</param>
    ''' <param name="scConnection">An open SqlConnection.</param>
    ''' <returns>A DataTable containing the retrieved records.</returns>
    ''' <remarks>No filter option supplied, this method is not intended for large Customer tables.</remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection) As clsDtSMCustomer
        ' Optional Overrides
        Try
            ' Build the SQL to retrieve from the database
            Dim strSQL As String = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]" +
                                       GetOrderByClause(strOrderBy)

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    GetDataTableSort = New clsDtSMCustomer()

                    ' Fill the DataTable with the record
                    sdaDataAdapter.Fill(GetDataTableSort)

                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

#End Region 'Overrides

    ''' <summary>
    ''' This returns the rows matching every parameter with =, and the whole table when no
    ''' parameters are passed. Unlike GetDataTableLike, String values are also compared with =.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection,
                                        ByVal ParamArray aspParams() As SqlParameter) As clsDtSMCustomer
        ' Optional Overrides
        Try
            Dim lststrClauses As New List(Of String)
            Dim strSQL As String

            ' Build the SQL to retrieve from the database
            strSQL = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Add any hard-coded clauses to an array to concatenate into the SQL
            ' Parameter must have the same name (apart from the leading @) as the Customer table field
            ' Only hard-coded where clauses for simple non-string fields are supported using this method
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                End If
                lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
            Next
            ' With no parameters the query returns every row of the table.
            If lststrClauses.Count > 0 Then
                strSQL = strSQL + " WHERE " + Join(lststrClauses.ToArray(), " AND ")
            End If

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddRange(aspParams)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    GetDataTable = New clsDtSMCustomer()

                    ' Fill the DataTable with the record
                    sdaDataAdapter.Fill(GetDataTable)

                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' This filters with = as GetDataTable does, then sorts by strOrderBy. GetOrderByClause checks
    ''' the sort text after the parameter names and before the query runs.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection,
                                            ByVal ParamArray aspParams() As SqlParameter) As clsDtSMCustomer
        ' Optional Overrides
        Try
            Dim lststrClauses As New List(Of String)
            Dim strSQL As String

            ' Build the SQL to retrieve from the database
            strSQL = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Add any hard-coded clauses to an array to concatenate into the SQL
            ' Parameter must have the same name (apart from the leading @) as the Customer table field
            ' Only hard-coded where clauses for simple non-string fields are supported using this method
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                End If
                lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
            Next
            If lststrClauses.Count > 0 Then
                strSQL = strSQL + " WHERE " + Join(lststrClauses.ToArray(), " AND ")
            End If
            ' SQL requires ORDER BY to follow the WHERE clause, so this append must stay after the
            ' WHERE is added. With no filter parameters it follows "FROM [Customer]" directly.
            strSQL = strSQL + GetOrderByClause(strOrderBy)

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddRange(aspParams)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    GetDataTableSort = New clsDtSMCustomer()

                    ' Fill the DataTable with the record
                    sdaDataAdapter.Fill(GetDataTableSort)

                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' This returns all rows matching every parameter, comparing String values with LIKE and other
    ''' values with =. With no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSMCustomer
        ' Optional Overrides
        Try
            Dim lststrClauses As New List(Of String)
            Dim strSQL As String

            ' Build the SQL to retrieve from the database
            strSQL = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Add any hard-coded clauses to an array to concatenate into the SQL
            ' Parameter must have the same name (apart from the leading @) as the Customer table field
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                End If
                ' A String value is used as a pattern here, so %, _ and [ inside it are not
                ' matched literally.
                If TypeOf spParam.Value Is String Then
                    lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] LIKE " + spParam.ParameterName)
                Else
                    lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                End If
            Next
            If lststrClauses.Count > 0 Then
                strSQL = strSQL + " WHERE " + Join(lststrClauses.ToArray(), " AND ")
            End If

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddRange(aspParams)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    GetDataTableLike = New clsDtSMCustomer()

                    ' Fill the DataTable with the record
                    sdaDataAdapter.Fill(GetDataTableLike)

                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

    ''' <summary>
    ''' This works as GetDataTableLike does, then sorts by strOrderBy. An invalid sort text throws
    ''' before any query runs.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection,
                                                ByVal ParamArray aspParams() As SqlParameter) As clsDtSMCustomer
        ' Optional Overrides
        Try
            Dim lststrClauses As New List(Of String)
            Dim strSQL As String

            ' Build the SQL to retrieve from the database
            strSQL = "SELECT " +
                                              "[CustomerID], " +
                                              "[Name], " +
                                              "[CustomerTypeID], " +
                                              "[UpdatedOn], " +
                                              "[UpdatedBy], " +
                                              "[CreatedOn], " +
                                              "[CreatedBy], " +
                                              "[Version], " +
                                              "[System], " +
                                              "[ExternalReference], " +
                                              "[CurrencyID], " +
                                              "[TaxCodeID], " +
                                              "[PaymentTermsID], " +
                                              "[EDIFileFormat], " +
                                              "[EDIReference], " +
                                              "[EDIEMail], " +
                                              "[EDISubjectHeaderSuffix] " +
                                       "FROM [Customer]"

            ' Add any hard-coded clauses to an array to concatenate into the SQL
            ' Parameter must have the same name (apart from the leading @) as the Customer table field
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                End If
                ' A String value goes into a LIKE comparison, and any other type is compared with
                ' =.
                If TypeOf spParam.Value Is String Then
                    lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] LIKE " + spParam.ParameterName)
                Else
                    lststrClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                End If
            Next
            If lststrClauses.Count > 0 Then
                strSQL = strSQL + " WHERE " + Join(lststrClauses.ToArray(), " AND ")
            End If
            ' This must stay after the WHERE append, because ORDER BY has to come last in the
            ' statement.
            strSQL = strSQL + GetOrderByClause(strOrderBy)

            ' Instantiate the Command (SQL + Connection) object
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddRange(aspParams)

                ' Instantiate the DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Instantiate the DataTable
                    GetDataTableLikeSort = New clsDtSMCustomer()

                    ' Fill the DataTable with the record
                    sdaDataAdapter.Fill(GetDataTableLikeSort)

                End Using
            End Using
        Catch excError As Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' An error occurred retrieving data from the table
            Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table ""Customer"": " _
                                           + excError.Message, excError)
        End Try
    End Function

#End Region 'GetDataTable

#End Region 'Data Retrieval Methods

End Class
