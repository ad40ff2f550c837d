Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Friend NotInheritable Class clsDbSMCustomer
    #Region "Methods"

        #Region "Select"

            #Region "Without Parameters"
                REM #############################################################################

                REM =============================================================================
                Friend Shared Function GetDataTable( _
                        ByVal scConnection As SqlConnection, _
                        ByVal intCustomerID As Integer) _
                        As clsDbSMCustomer.clsDtSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]" & _
                                " WHERE [CustomerID] = @CustomerID"
            
                        REM Create parameter list
                        REM Get the parameter value
                        REM Create the parameter and add to the parameter list
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Get the parameter value
                            REM Create the parameter and add to the parameter list
                            sqlCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                            REM Execute the query
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the DataTable
                                Dim dtSMCustomer As New clsDtSMCustomer
                                ' An unknown CustomerID leaves the table empty; the method does
                                ' not return Nothing or throw. Fill opens a closed connection and
                                ' closes it again, and leaves an open connection open.
                                da.Fill(dtSMCustomer)
                                ' Returning inside the Using blocks still disposes the adapter and
                                ' the command. The table itself is not disposed, so the caller can
                                ' keep using it.
                                Return dtSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataTable: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal intCustomerID As Integer) _
                        As clsDbSMCustomer.clsDtSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Check the 'ORDER BY' clause
                        CheckOrderBy(strOrderBy)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]" & _
                                " WHERE [CustomerID] = @CustomerID" & _
                                " ORDER BY " & strOrderBy

                        REM Create parameter list
                        REM Get the parameter value
                        REM Create the parameter and add to the parameter list
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Get the parameter value
                            REM Create the parameter and add to the parameter list
                            sqlCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                            REM Execute the query
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the DataTable
                                Dim dtSMCustomer As New clsDtSMCustomer
                                ' strOrderBy was checked before the SQL text was built, so a bad
                                ' clause fails before any round trip to the server. As with the
                                ' unsorted version, an unknown ID gives an empty table.
                                da.Fill(dtSMCustomer)
                                ' Only the adapter and command are disposed on return; the filled
                                ' table belongs to the caller.
                                Return dtSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataTable: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

            #End Region '"Without Parameters"

            #Region "Parameters Optional"
                REM #############################################################################

                REM =============================================================================
                Friend Shared Function GetDataSet( _
                        ByVal scConnection As SqlConnection) _
                        As clsDsSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"

                        REM Create the data adapter
                        REM Create the dataset
                        REM Fill the dataset and return it
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Create the data adapter
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' The source table name "Customer" decides which table in the data
                                ' set receives the rows. If clsDsSMCustomer has a table with that
                                ' name, that table is filled; otherwise Fill adds a new table.
                                da.Fill(dsSMCustomer, "Customer")
                                ' No filter is applied, so every row of [Customer] is loaded into
                                ' memory in this one call.
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataSet: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetDataSetSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection) _
                        As clsDsSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Check the 'ORDER BY' clause
                        CheckOrderBy(strOrderBy)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]" & _
                                " ORDER BY " & strOrderBy

                        REM Create the data adapter
                        REM Create the dataset
                        REM Fill the dataset and return it
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Create the data adapter
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' The name "Customer" must match the table in clsDsSMCustomer, or
                                ' the rows land in a newly added table. strOrderBy has already
                                ' passed CheckOrderBy above.
                                da.Fill(dsSMCustomer, "Customer")
                                ' The data set is returned while the command and adapter are
                                ' disposed; the sorted rows hold no link to the connection.
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataSet: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetDataSet( _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDsSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Create the parameterized secion of the WHERE clause
                        Dim aList As New List(Of String)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"

                        REM Append the parameter list
                        For Each sqlParam As SqlParameter In aspParams
                            ' The leading '@' is needed because the same name serves twice: as the
                            ' SQL variable, and with '@' stripped, as the column. Without it,
                            ' "Name" would produce "[Name] = Name", which compares the column with
                            ' itself and ignores the value.
                            If Not sqlParam.ParameterName.StartsWith("@") Then
                                ' This is thrown before any SQL runs, and from inside the Try
                                ' block. The caller therefore receives it as the inner exception
                                ' of the generic "Error retrieving data" ApplicationException.
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                            End If
                            ' The column name is taken from the parameter name itself, so every
                            ' parameter must be named after a column of [Customer]. Trim strips
                            ' '@' from both ends of the name. For example "@CustomerTypeID"
                            ' becomes "[CustomerTypeID] = @CustomerTypeID". Only the name goes
                            ' into the SQL text; the value travels as a parameter.
                            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] = " & sqlParam.ParameterName)
                        Next sqlParam
                        ' Clauses are joined with AND, so a row must match every filter. Calling
                        ' with no parameters gives an empty array, so no WHERE is added and every
                        ' customer is returned.
                        If aList.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aList.ToArray(), " AND ")

                        REM Create the data adapter
                        REM Create the dataset
                        REM Fill the dataset and return it
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Add the parameters to the command object
                            sqlCommand.Parameters.AddRange(aspParams)

                            REM Create the data adapter
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' Fill opens the connection if it is closed and closes it again
                                ' afterwards; a connection that is already open is left open. The
                                ' SqlParameter objects stay in this command's collection after it
                                ' is disposed, and ADO.NET will not add a parameter that already
                                ' belongs to another collection. So the same parameter instances
                                ' cannot be passed to a second call.
                                da.Fill(dsSMCustomer, "Customer")
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataSet: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetDataSetSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDsSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Create the parameterized secion of the WHERE clause
                        Dim aList As New List(Of String)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"

                        REM Append the parameter list
                        For Each sqlParam As SqlParameter In aspParams
                            ' The '@' is stripped to form the column name, so a name without it
                            ' would compare a column with itself instead of the value.
                            If Not sqlParam.ParameterName.StartsWith("@") Then
                                ' This is raised inside the Try block, so the caller sees it
                                ' wrapped in the generic ApplicationException, and no query is
                                ' sent.
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                            End If
                            ' For example "@Name" becomes "[Name] = @Name". The parameter name
                            ' must therefore match a column of [Customer] exactly, apart from the
                            ' '@'.
                            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] = " & sqlParam.ParameterName)
                        Next sqlParam
                        ' With no parameters there is no WHERE, and every row is returned in the
                        ' requested order. Multiple filters are combined with AND.
                        If aList.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aList.ToArray(), " AND ")

                        REM Append the 'ORDER BY' clause
                        CheckOrderBy(strOrderBy)
                        ' CheckOrderBy has already thrown for anything other than column names and
                        ' ASC/DESC, so only checked text is appended here. ORDER BY has to follow
                        ' the WHERE clause, which is why it is added last.
                        strSQL = strSQL & " ORDER BY " & strOrderBy

                        REM Create the data adapter
                        REM Create the dataset
                        REM Fill the dataset and return it
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Add the parameters to the command object
                            sqlCommand.Parameters.AddRange(aspParams)

                            REM Create the data adapter
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' Fill leaves the connection in the open or closed state it was in
                                ' before the call. The parameters passed in now belong to this
                                ' command's collection and cannot be added to another.
                                da.Fill(dsSMCustomer, "Customer")
                                ' Disposal of the command and adapter happens after the return
                                ' value is taken, so the data set is unaffected.
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataSet: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetDataSetLike( _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDsSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Create the parameterized secion of the WHERE clause
                        Dim aList As New List(Of String)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"

                        REM Append the parameter list
                        For Each sqlParam As SqlParameter In aspParams
                            ' The name must start with '@' because the column name is made by
                            ' stripping that character.
                            If Not sqlParam.ParameterName.StartsWith("@") Then
                                ' Thrown before the command is built; the generic catch below
                                ' wraps it, and the original is kept as the inner exception.
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                            End If
                            ' LIKE is chosen only when the value is a String, and any wildcards
                            ' must already be in that value. For example "@Name" with the value
                            ' "North%" gives "[Name] LIKE @Name" and matches every name that
                            ' starts with North. A string with no % or _ behaves much like an
                            ' exact match. A value of Nothing or DBNull is not a String, so it
                            ' takes the "=" branch below.
                            If TypeOf sqlParam.Value Is String Then
                                ' The caller supplies any % or _ wildcards in the value; this line
                                ' adds none. For example the value "North%" matches every value
                                ' that starts with North.
                                aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & sqlParam.ParameterName)
                            Else
                                ' Numbers, dates, Nothing and DBNull are compared with "=". With
                                ' SQL Server's default ANSI_NULLS ON, "= NULL" is never true, so a
                                ' DBNull filter returns no rows, not the rows where the column is
                                ' null.
                                aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] = " & sqlParam.ParameterName)
                            End If
                        Next sqlParam
                        ' All clauses must hold together, because they are joined with AND. An
                        ' empty parameter list returns the whole table.
                        If aList.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aList.ToArray(), " AND ")

                        REM Create the data adapter
                        REM Create the dataset
                        REM Fill the dataset and return it
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Add the parameters to the command object
                            sqlCommand.Parameters.AddRange(aspParams)

                            REM Create the data adapter
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' Fill opens a closed connection and closes it again afterwards.
                                ' The SqlParameter objects cannot be reused in another call,
                                ' because they now belong to this command's collection.
                                da.Fill(dsSMCustomer, "Customer")
                                ' The data set survives the disposal of the adapter and command at
                                ' the end of the Using blocks.
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataSet: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetDataSetLikeSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDsSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Create the parameterized secion of the WHERE clause
                        Dim aList As New List(Of String)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"

                        REM Append the parameter list
                        For Each sqlParam As SqlParameter In aspParams
                            ' A leading '@' is required because the same name, with it removed,
                            ' becomes the column name in the clause.
                            If Not sqlParam.ParameterName.StartsWith("@") Then
                                ' No SQL has run yet. The generic catch wraps this exception, so
                                ' callers should inspect InnerException for the reason.
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                            End If
                            ' The choice between LIKE and "=" depends on the runtime type of
                            ' Value, not on SqlDbType. A DBNull or numeric value takes the "="
                            ' branch.
                            If TypeOf sqlParam.Value Is String Then
                                ' A string without % or _ matches much like an exact comparison.
                                ' For example "North%" matches every value that starts with North.
                                aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & sqlParam.ParameterName)
                            Else
                                ' A DBNull value here gives "= NULL", which matches no rows under
                                ' the default ANSI_NULLS ON.
                                aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] = " & sqlParam.ParameterName)
                            End If
                        Next sqlParam
                        ' Filters are joined with AND. With none, the WHERE is left out and the
                        ' ORDER BY applies to the whole table.
                        If aList.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aList.ToArray(), " AND ")

                        REM Append the 'ORDER BY' clause
                        CheckOrderBy(strOrderBy)
                        strSQL = strSQL & " ORDER BY " & strOrderBy

                        REM Create the data adapter
                        REM Create the dataset
                        REM Fill the dataset and return it
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Add the parameters to the command object
                            sqlCommand.Parameters.AddRange(aspParams)

                            REM Create the data adapter
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' Fill keeps the connection's prior open or closed state. The
                                ' parameter objects stay attached to this command's collection.
                                da.Fill(dsSMCustomer, "Customer")
                                ' The returned data set is not disposed by the Using blocks and
                                ' stays usable.
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataSet: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

            #End Region '"Parameters Optional"

            #Region "With Key Parameters"
                REM #############################################################################

                REM =============================================================================
                Friend Shared Function GetDataSet( _
                        ByVal scConnection As SqlConnection, _
                        ByVal intCustomerID As Integer) _
                        As clsDsSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]" & _
                                " WHERE [CustomerID] = @CustomerID"
            
                        REM Create parameter list
                        REM Get the parameter value
                        REM Create the parameter and add to the parameter list
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Get the parameter value
                            REM Create the parameter and add to the parameter list
                            sqlCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                            REM Execute the query
                            REM Create the dataset
                            REM Fill the dataset and return it
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                da.Fill(dsSMCustomer, "Customer")
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataSet: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetDataSetSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal intCustomerID As Integer) _
                        As clsDsSMCustomer
                    REM -------------------------------------------------------------------------

                    Try

                        REM Check the 'ORDER BY' clause
                        CheckOrderBy(strOrderBy)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]" & _
                                " WHERE [CustomerID] = @CustomerID" & _
                                " ORDER BY " & strOrderBy

                        REM Create parameter list
                        REM Get the parameter value
                        REM Create the parameter and add to the parameter list
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Get the parameter value
                            REM Create the parameter and add to the parameter list
                            sqlCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                            REM Execute the query
                            REM Create the dataset
                            REM Fill the dataset and return it
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                da.Fill(dsSMCustomer, "Customer")
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataSet: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

            #End Region '"With Key Parameters"

            #Region "Get Record"

                REM =============================================================================
                Friend Shared Function GetRecord( _
                        ByVal scConnection As SqlConnection, _
                        ByVal intCustomerID As Integer) _
                        As clsDsSMCustomer

                    REM -------------------------------------------------------------------------

                    Try

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]" & _
                                " WHERE [CustomerID] = @CustomerID"

                        REM Create parameter list
                        REM Get the parameter value
                        REM Create the parameter and add to the parameter list
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Get the parameter value
                            REM Create the parameter and add to the parameter list
                            sqlCommand.Parameters.AddWithValue("@CustomerID", intCustomerID)

                            REM Execute the query
                            REM Create the dataset
                            REM Fill the dataset and return it
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' Unlike GetDataRow, this returns a data set. An unknown
                                ' CustomerID gives an empty "Customer" table rather than Nothing.
                                da.Fill(dsSMCustomer, "Customer")
                                ' Only the adapter and command are disposed on return; the data
                                ' set goes to the caller intact.
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetRecord: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetRecord( _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDsSMCustomer

                    REM -------------------------------------------------------------------------

                    Try

                        REM Create the parameterized secion of the WHERE clause
                        Dim aList As New List(Of String)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"

                        REM Append the parameter list
                        For Each sqlParam As SqlParameter In aspParams
                            ' The name supplies the column as well as the SQL variable, so it must
                            ' begin with '@'.
                            If Not sqlParam.ParameterName.StartsWith("@") Then
                                ' This is wrapped by the generic catch below, with this exception
                                ' kept as the inner one.
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                            End If
                            ' For example "@CustomerID" gives "[CustomerID] = @CustomerID". Exact
                            ' equality is used even for string values; GetRecordLike is the
                            ' variant that uses LIKE.
                            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] = " & sqlParam.ParameterName)
                        Next sqlParam
                        ' Several parameters are joined with AND. With none, every customer is
                        ' returned, despite the method's single-record name.
                        If aList.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aList.ToArray(), " AND ")

                        REM Create parameter list
                        REM Get the parameter value
                        REM Create the parameter and add to the parameter list
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Add the parameters to the command object
                            sqlCommand.Parameters.AddRange(aspParams)

                            REM Execute the query
                            REM Create the dataset
                            REM Fill the dataset and return it
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' The data set can hold more than one row when the filters are not
                                ' unique. Fill leaves the connection in its prior open or closed
                                ' state.
                                da.Fill(dsSMCustomer, "Customer")
                                ' The data set stays valid after the command and adapter are
                                ' disposed.
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetRecord: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

                REM =============================================================================
                Friend Shared Function GetRecordLike( _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDsSMCustomer

                    REM -------------------------------------------------------------------------

                    Try

                        REM Create the parameterized secion of the WHERE clause
                        Dim aList As New List(Of String)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"

                        REM Append the parameter list
                        For Each sqlParam As SqlParameter In aspParams
                            ' A leading '@' is needed because the column name is the parameter
                            ' name with that character removed.
                            If Not sqlParam.ParameterName.StartsWith("@") Then
                                ' Raised inside the Try block, so the caller receives it wrapped
                                ' in the generic ApplicationException.
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                            End If
                            ' Only String values get LIKE, and the caller must put any wildcards
                            ' in the value itself.
                            If TypeOf sqlParam.Value Is String Then
                                ' For example "@Name" with "North%" gives "[Name] LIKE @Name" and
                                ' can match many rows.
                                aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & sqlParam.ParameterName)
                            Else
                                ' Non-string values use "=". A DBNull value matches nothing under
                                ' the default ANSI_NULLS ON.
                                aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] = " & sqlParam.ParameterName)
                            End If
                        Next sqlParam
                        ' Filters are combined with AND. An empty list gives no WHERE, so the
                        ' whole table is returned.
                        If aList.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aList.ToArray(), " AND ")

                        REM Create parameter list
                        REM Get the parameter value
                        REM Create the parameter and add to the parameter list
                        Using sqlCommand As New SqlCommand(strSQL, scConnection)

                            REM Add the parameters to the command object
                            sqlCommand.Parameters.AddRange(aspParams)

                            REM Execute the query
                            REM Create the dataset
                            REM Fill the dataset and return it
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create the dataset
                                REM Fill the dataset and return it
                                Dim dsSMCustomer As New clsDsSMCustomer
                                ' A pattern can match many customers, and all of them are loaded
                                ' into the "Customer" table.
                                da.Fill(dsSMCustomer, "Customer")
                                ' Returning here disposes the adapter and command but not the data
                                ' set.
                                Return dsSMCustomer

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetRecord: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try
                    REM -------------------------------------------------------------------------

                End Function

            #End Region '"Get Record"

            #Region "Single Row"

                REM =============================================================================
                Friend Shared Function GetDataRow( _
                        ByVal scConnection As SqlConnection, _
                        ByVal stTransaction As SqlTransaction) _
                        As clsDbSMCustomer.clsDrSMCustomer

                    REM -------------------------------------------------------------------------

                    Dim drCustomer As clsDrSMCustomer = Nothing

                    ' drCustomer is declared outside the Try so that the Return after End Try can
                    ' see it. Every catch path rethrows, so that Return is reached only when the
                    ' query succeeded.
                    Try

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"
            
                        ' The command must carry stTransaction whenever the connection has a
                        ' pending local transaction, because SqlClient refuses to run a command on
                        ' such a connection without it. Pass Nothing when no transaction is open.
                        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                            REM Execute the query
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create a data table
                                Using dtSMCustomer As New clsDtSMCustomer

                                    REM Fill the table
                                    da.Fill(dtSMCustomer)
                                    ' An empty result leaves drCustomer as Nothing, so callers
                                    ' must check for Nothing rather than expect an exception.
                                    If dtSMCustomer.Rows.Count > 0 Then
                                        ' This overload has no WHERE and no ORDER BY, so which
                                        ' customer comes first depends on the order the server
                                        ' returns rows. Every other row is read and then
                                        ' discarded.
                                        drCustomer = dtSMCustomer.Rows(0)
                                    End If

                                End Using

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataRow: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try

                    REM Return the data row
                    REM -------------------------------------------------------------------------
                    Return drCustomer

                End Function

                REM =============================================================================
                Friend Shared Function GetDataRow( _
                        ByVal scConnection As SqlConnection, _
                        ByVal stTransaction As SqlTransaction, _
                        ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDbSMCustomer.clsDrSMCustomer

                    REM -------------------------------------------------------------------------

                    Dim drCustomer As clsDrSMCustomer = Nothing

                    ' drCustomer stays Nothing unless a row is found. Every failure is rethrown,
                    ' so Nothing always means no row matched.
                    Try

                        REM Create the parameterized secion of the WHERE clause
                        Dim aList As New List(Of String)

                        REM Build SQL Select statement
                        Dim strSQL As String = "SELECT" & _
                                " [CustomerID]" & _
                                ", [Name]" & _
                                ", [CustomerTypeID]" & _
                                ", [UpdatedOn]" & _
                                ", [UpdatedBy]" & _
                                ", [CreatedOn]" & _
                                ", [CreatedBy]" & _
                                ", [Version]" & _
                                ", [System]" & _
                                ", [ExternalReference]" & _
                                ", [CurrencyID]" & _
                                ", [TaxCodeID]" & _
                                ", [PaymentTermsID]" & _
                                ", [EDIFileFormat]" & _
                                ", [EDIReference]" & _
                                ", [EDIEMail]" & _
                                ", [EDISubjectHeaderSuffix]" & _
                                " FROM [Customer]"

                        REM Append the parameter list
                        For Each sqlParam As SqlParameter In aspParams
                            ' The '@' is stripped to form the column name, so it must be present.
                            If Not sqlParam.ParameterName.StartsWith("@") Then
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                            End If
                            ' Exact equality is used for every value type, including strings. A
                            ' DBNull value matches no rows under the default ANSI_NULLS ON.
                            aList.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"}) & "] = " & sqlParam.ParameterName)
                        Next sqlParam
                        ' With no parameters there is no WHERE, and the first row of the whole
                        ' table is returned.
                        If aList.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aList.ToArray(), " AND ")

                        ' The command must be given stTransaction whenever the connection has a
                        ' pending transaction, or SqlClient refuses to run it. Pass Nothing when
                        ' there is none.
                        Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                            REM Add the parameters to the command object
                            sqlCommand.Parameters.AddRange(aspParams)

                            REM Execute the query
                            Using da As New SqlDataAdapter(sqlCommand)

                                REM Create a data table
                                Using dtSMCustomer As New clsDtSMCustomer

                                    REM Fill the table
                                    da.Fill(dtSMCustomer)
                                    ' Filters that are not unique can match several rows. All of
                                    ' them are read, but only one is kept.
                                    If dtSMCustomer.Rows.Count > 0 Then
                                        ' There is no ORDER BY, so when several rows match, which
                                        ' one comes first depends on the order the server returns
                                        ' them.
                                        drCustomer = dtSMCustomer.Rows(0)
                                    End If

                                End Using

                            End Using

                        End Using

                    REM -------------------------------------------------------------------------
                    Catch ex As Threading.ThreadAbortException
                        REM This is a buried exception that is thrown when the application is closed.

                        REM Throw the ThreadAbortException
                        REM -----------------------------------------------------------------

                        Throw

                        REM -----------------------------------------------------------------

                    Catch ex As Exception
                        REM Untrapped error

                        REM Throw the Application Exception
                        REM -----------------------------------------------------------------

                        Throw New ApplicationException( _
                                    "clsDbSMCustomer.GetDataRow: Error retrieving data from table " & _
                                    """Customer"": " & _
                                    ex.Message, _
                                    ex)

                        REM -----------------------------------------------------------------

                    End Try

                    REM Return the data row
                    REM -------------------------------------------------------------------------
                    Return drCustomer

                End Function

            #End Region '"Single Row"

            #Region "Order By"

                REM =============================================================================
                Private Shared ReadOnly rxOrderBy As New Regex( _
                        "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*(,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*)*$", _
                        RegexOptions.IgnoreCase)

                REM =============================================================================
                Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
                    REM Only column names with an optional sort direction are allowed
                    If strOrderBy Is Nothing OrElse Not rxOrderBy.IsMatch(strOrderBy) Then
                        ' strOrderBy is pasted straight into the SQL text after ORDER BY, so this
                        ' pattern is the only limit on what that text can add. It accepts one or
                        ' more column names separated by commas. Each name may be in brackets, may
                        ' carry one table prefix and a dot, and may be followed by ASC or DESC in
                        ' any letter case. For example "[Name] DESC, CustomerID" passes. An empty
                        ' string, Nothing, a function call, a quote, a semicolon, or a bracketed
                        ' name with a space in it all fail. The message shows the rejected text,
                        ' and Nothing shows as empty. Every caller runs this inside its own Try
                        ' block, so the caller's generic catch wraps this exception in a second
                        ' ApplicationException.
                        Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                    End If
                End Sub

            #End Region '"Order By"

        #End Region '"Select"

    #End Region '"Methods"
End Class
