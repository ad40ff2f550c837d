' Reads rows of the SalesInvoice table into the typed clsDsSMSalesInvoice DataSet, or returns one
' typed clsDrSMSalesInvoice row. Each method builds a SELECT over the same column list. Most
' methods then filter it, either by an integer SalesInvoiceID or by a WHERE clause built from the
' names of the SqlParameters the caller passes in. Some also add an ORDER BY the caller supplies,
' and each fills its result through a SqlDataAdapter on the caller's connection. The Like variants
' turn string-valued parameters into LIKE tests, and the DataRow variants run inside the caller's
' transaction and return only the first row or Nothing. Any failure other than a thread abort
' comes back as an ApplicationException that names the class and holds the original error as its
' InnerException.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Linq
Imports System.Data.SqlTypes
Imports System.Collections.Generic

Partial Friend NotInheritable Class clsDbSMSalesInvoice

#Region "Select Methods..."

#Region "GetDataSet Method..."

  ''' <summary>
  ''' Select records from database and return as DataSet.
  ''' </summary>
  Friend Shared Function GetDataSet(scConnection As SqlConnection, _
                                     ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
  ' Each SqlParameter is also a filter: its name without the '@' is used as the column name, and
  ' the tests are joined with AND. Callers must therefore name their parameters after SalesInvoice
  ' columns. With no parameters the query has no WHERE clause and returns the whole table.
  Try
   Dim strSQL As String
   Dim aspParam As SqlParameter
   ' An upper bound of -1 gives an empty array of length 0, so the loop can grow it one slot at a
   ' time and the Length test after the loop can spot the case of no parameters.
   Dim lstrWhere(-1) As String

   ' This column list is repeated word for word in every method, so a column added to SalesInvoice
   ' and to the typed DataSet must be added to each copy before it is loaded.
   strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
            "FROM [SalesInvoice]"

   For Each aspParam In aspParams

    ' This check runs inside the Try, so the exception raised here is caught by the general
    ' handler below and wrapped again with the class prefix, keeping this one as its inner
    ' exception.
    If Not aspParam.ParameterName.StartsWith("@") Then
     Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
    End If
    ' Grows the array by one and keeps the earlier clauses: at Length 2, ReDim Preserve to upper
    ' bound 2 gives Length 3, and the new clause goes in at index 2.
    ReDim Preserve lstrWhere(lstrWhere.Length)
    ' Trim removes '@' from both ends, so "@CustomerID" becomes the column [CustomerID], while the
    ' value stays a bound parameter. Example: @CustomerID = 12 and @StatusID = 3 produce WHERE
    ' [CustomerID] = @CustomerID AND [StatusID] = @StatusID.
    lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName

   Next
   ' WHERE is added only when at least one clause was built; with no parameters, Join would return
   ' an empty string and a bare WHERE would be invalid SQL.
   If lstrWhere.Length > 0 Then
    strSQL = strSQL & " WHERE " & Join(lstrWhere, " AND ")
   End If

   Using sqlCmd As New SqlCommand(strSQL, scConnection)
    ' The same parameter objects whose names built the WHERE clause are attached here, so each
    ' placeholder in strSQL has a value. A name that is not a SalesInvoice column fails only when
    ' the server compiles the query.
    sqlCmd.Parameters.AddRange(aspParams)
    Using sdaAdapater As New SqlDataAdapter(sqlCmd)
     GetDataSet = New clsDsSMSalesInvoice
     ' Fill opens the connection if it is closed and then returns it to that state, so the caller
     ' may pass an open or a closed connection. The rows go into the DataSet table named
     ' SalesInvoice.
     sdaAdapater.Fill(GetDataSet, "SalesInvoice")
    End Using
   End Using

  Catch tax As Threading.ThreadAbortException
   ' A thread abort is rethrown unchanged so the handler below does not hide it inside an
   ' ApplicationException.
   Throw
  Catch ex As Exception
   ' Every other failure, such as the name check, SQL syntax, an unknown column or a connection
   ' error, is wrapped with the class and table in the message and the original as InnerException,
   ' so callers see one exception type.
   Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

  End Try
 End Function

  ''' <summary>
  ''' Select records from database and return as DataSet in specified order.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, _
                                        scConnection As SqlConnection, _
                                        ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
   ' Builds the WHERE clause from the parameters in the same way as GetDataSet, then adds an ORDER
   ' BY clause.
   Try
    Dim strSQL As String
    Dim aspParam As SqlParameter
    Dim lstrWhere(-1) As String

    strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                 "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                 "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                 "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                 "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
             "FROM [SalesInvoice]"

    For Each aspParam In aspParams

     If Not aspParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
     End If
     ReDim Preserve lstrWhere(lstrWhere.Length)
     lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName

    Next
    If lstrWhere.Length > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstrWhere, " AND ")
    End If
    ' strOrderBy is appended exactly as given after the WHERE clause, so it must be a complete SQL
    ' order list such as "[InvoiceDate] DESC, [Name]". An empty string leaves a dangling ORDER BY
    ' that the server rejects, and that reaches the caller as the ApplicationException below.
    strSQL = strSQL & " ORDER BY " & strOrderBy

    Using sqlCmd As New SqlCommand(strSQL, scConnection)
     sqlCmd.Parameters.AddRange(aspParams)
     Using sdaAdapater As New SqlDataAdapter(sqlCmd)
      GetDataSetSort = New clsDsSMSalesInvoice
      sdaAdapater.Fill(GetDataSetSort, "SalesInvoice")
     End Using
    End Using

   Catch tax As Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

   End Try
  End Function

  ''' <summary>
  ''' Select records from database and return as DataSet using a wildcard select.
  ''' </summary>
  Friend Shared Function GetDataSetLike(scConnection As SqlConnection, _
                                                   ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
  ' Differs from GetDataSet only in how each clause is chosen: the runtime type of the parameter's
  ' Value, not its SqlDbType, decides between LIKE and equality.
  Try
   Dim strSQL As String
   Dim aspParam As SqlParameter
   Dim lstrWhere(-1) As String

   strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
            "FROM [SalesInvoice]"

   For Each aspParam In aspParams

    If Not aspParam.ParameterName.StartsWith("@") Then
     Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
    End If
    ReDim Preserve lstrWhere(lstrWhere.Length)
    ' A String value gives a LIKE test, so any wildcards must already be in the value. For
    ' example, Name = "Acme%" gives [Name] LIKE @Name and matches names that start with Acme,
    ' while a value with no % or _ matches only that exact text.
    If TypeOf aspParam.Value Is String Then
     lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName
    Else
     ' Integers, dates, Booleans and DBNull.Value take the equality branch. Under default SQL null
     ' handling, an equality test against a NULL parameter matches no rows.
     lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
    End If

   Next
   If lstrWhere.Length > 0 Then
    strSQL = strSQL & " WHERE " & Join(lstrWhere, " AND ")
   End If

   Using sqlCmd As New SqlCommand(strSQL, scConnection)
    sqlCmd.Parameters.AddRange(aspParams)
    Using sdaAdapater As New SqlDataAdapter(sqlCmd)
     GetDataSetLike = New clsDsSMSalesInvoice
     sdaAdapater.Fill(GetDataSetLike, "SalesInvoice")
    End Using
   End Using

  Catch tax As Threading.ThreadAbortException
   Throw
  Catch ex As Exception
   Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

  End Try
 End Function

  ''' <summary>
  ''' Select records from database and return as DataSet using a wildcard select in specified order.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(strOrderBy As String, _
                                            scConnection As SqlConnection, _
                                             ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
   ' Combines the LIKE-or-equality choice of GetDataSetLike with the ORDER BY of GetDataSetSort.
   Try
    Dim strSQL As String
    Dim aspParam As SqlParameter
    Dim lstrWhere(-1) As String

    strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                 "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                 "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                 "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                 "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
             "FROM [SalesInvoice]"

    For Each aspParam In aspParams

     If Not aspParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
     End If
     ReDim Preserve lstrWhere(lstrWhere.Length)
     If TypeOf aspParam.Value Is String Then
      lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName
     Else
      lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
     End If

    Next
    If lstrWhere.Length > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstrWhere, " AND ")
    End If
    ' The ORDER BY goes after the WHERE clause because SQL requires that order; putting it before
    ' the joined clauses would give an invalid statement.
    strSQL = strSQL & " ORDER BY " & strOrderBy

    Using sqlCmd As New SqlCommand(strSQL, scConnection)
     sqlCmd.Parameters.AddRange(aspParams)
     Using sdaAdapater As New SqlDataAdapter(sqlCmd)
      GetDataSetLikeSort = New clsDsSMSalesInvoice
      sdaAdapater.Fill(GetDataSetLikeSort, "SalesInvoice")
     End Using
    End Using

   Catch tax As Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

   End Try
  End Function

 ''' <summary>
 ''' Select records from database by primary key and return as DataSet.
 ''' </summary>
 Friend Shared Function GetDataSet(scConnection As SqlConnection, _
                                  intSalesInvoiceID As Integer) As clsDsSMSalesInvoice
  ' This overload is chosen when the second argument is an Integer. The filter is fixed to the
  ' SalesInvoiceID column instead of coming from parameter names.
  Try
   Dim strSQL As String

   strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                 "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                 "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                 "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                 "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
             "FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"
   Using sqlCmd As New SqlCommand(strSQL, scConnection)

    ' AddWithValue takes its SQL type from the Integer argument. An ID with no matching row leaves
    ' the SalesInvoice table empty rather than raising an error.
    sqlCmd.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

    Using sdaAdapater As New SqlDataAdapter(sqlCmd)
     GetDataSet = New clsDsSMSalesInvoice
     sdaAdapater.Fill(GetDataSet, "SalesInvoice")
    End Using
   End Using

  Catch tax As Threading.ThreadAbortException
   Throw
  Catch ex As Exception
   Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

  End Try
 End Function

  ''' <summary>
  ''' Select records from database by primary key and return as DataSet in specified order.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, _
                                        scConnection As SqlConnection, _
                                         intSalesInvoiceID As Integer) As clsDsSMSalesInvoice
   ' The ID filter and the ORDER BY are built in one string, and strOrderBy follows the same rules
   ' as in the parameter overload of GetDataSetSort.
   Try
    Dim strSQL As String

    strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                  "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                  "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                  "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                  "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
              "FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID ORDER BY " & strOrderBy
    Using sqlCmd As New SqlCommand(strSQL, scConnection)

     sqlCmd.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

     Using sdaAdapater As New SqlDataAdapter(sqlCmd)
      GetDataSetSort = New clsDsSMSalesInvoice
      sdaAdapater.Fill(GetDataSetSort, "SalesInvoice")
     End Using
    End Using

   Catch tax As Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    Throw New ApplicationException("clsDbSMSalesInvoice.GetDataSet: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

   End Try
  End Function

 ''' <summary>
 ''' Select record from database by primary key and return as strongly typed DataSet.
 ''' </summary>
  Friend Shared Function GetRecord(scConnection As SqlConnection, _
                                  intSalesInvoiceID As Integer) As clsDsSMSalesInvoice
  ' Runs the same ID query as the Integer overload of GetDataSet and returns the same typed
  ' DataSet; only the method name in the error message differs.
  Try
   Dim strSQL As String

   strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                 "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                 "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                 "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                 "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
             "FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"
   Using sqlCmd As New SqlCommand(strSQL, scConnection)

    sqlCmd.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

    Using sdaAdapater As New SqlDataAdapter(sqlCmd)
     GetRecord = New clsDsSMSalesInvoice
     ' Callers read the record from the SalesInvoice table of the returned DataSet. When the ID
     ' does not exist that table has no rows, so the row count must be checked before indexing.
     sdaAdapater.Fill(GetRecord, "SalesInvoice")
    End Using
   End Using

  Catch tax As Threading.ThreadAbortException
   Throw
  Catch ex As Exception
   Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

  End Try
 End Function

  ''' <summary>
  ''' Select record from database by unique key and return as strongly typed DataSet.
  ''' </summary>
  Friend Shared Function GetRecord(scConnection As SqlConnection, _
                                    ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
   ' Builds the same equality-only WHERE clause as the parameter overload of GetDataSet. Nothing
   ' here limits the result to one row, so the parameters together must identify at most one
   ' record for the result to be a single record.
   Try
    Dim strSQL As String
    Dim aspParam As SqlParameter
    Dim lstrWhere(-1) As String

    strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                 "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                 "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                 "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                 "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
             "FROM [SalesInvoice]"

    For Each aspParam In aspParams

     If Not aspParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
     End If
     ReDim Preserve lstrWhere(lstrWhere.Length)
     ' Only equality is used here, so a string value is compared exactly and any % or _ in it
     ' counts as a literal character.
     lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName

    Next
    If lstrWhere.Length > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstrWhere, " AND ")
    End If

    Using sqlCmd As New SqlCommand(strSQL, scConnection)
     sqlCmd.Parameters.AddRange(aspParams)
     Using sdaAdapater As New SqlDataAdapter(sqlCmd)
      GetRecord = New clsDsSMSalesInvoice
      sdaAdapater.Fill(GetRecord, "SalesInvoice")
     End Using
    End Using

   Catch tax As Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

   End Try
  End Function

  ''' <summary>
  ''' Select record from database by unique key and return as strongly typed DataSet using a wildcard select.
  ''' </summary>
  Friend Shared Function GetRecordLike(scConnection As SqlConnection, _
                                    ParamArray aspParams() As SqlParameter) As clsDsSMSalesInvoice
   ' The LIKE version of the parameter overload of GetRecord. A wildcard in a string value can
   ' match several rows, and all of them are loaded into the returned DataSet.
   Try
    Dim strSQL As String
    Dim aspParam As SqlParameter
    Dim lstrWhere(-1) As String

    strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                 "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                 "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                 "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                 "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
             "FROM [SalesInvoice]"

    For Each aspParam In aspParams

     If Not aspParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
     End If
     ReDim Preserve lstrWhere(lstrWhere.Length)
     If TypeOf aspParam.Value Is String Then
      lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName
     Else
      lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
     End If

    Next
    If lstrWhere.Length > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstrWhere, " AND ")
    End If

    Using sqlCmd As New SqlCommand(strSQL, scConnection)
     sqlCmd.Parameters.AddRange(aspParams)
     Using sdaAdapater As New SqlDataAdapter(sqlCmd)
      GetRecordLike = New clsDsSMSalesInvoice
      sdaAdapater.Fill(GetRecordLike, "SalesInvoice")
     End Using
    End Using

   Catch tax As Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    Throw New ApplicationException("clsDbSMSalesInvoice.GetRecord: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

   End Try
  End Function
#End Region

#Region "GetDataRow Method..."

  ''' <summary>
  ''' Select the first record from table and return instance of DataRow.
  ''' </summary>
  Friend Shared Function GetDataRow(scConnection As SqlConnection, _
                                    stTransaction As SqlTransaction) As clsDbSMSalesInvoice.clsDrSMSalesInvoice
   ' Starts as Nothing so that an empty result returns Nothing, which callers must test for before
   ' using the row.
   GetDataRow = Nothing
   Try
    Dim strSQL As String

    ' There is no WHERE or ORDER BY, so every row is read into the table and the first is
    ' returned; this query does not fix which row the server sends first.
    strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                  "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                  "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                  "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                  "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
              "FROM [SalesInvoice]"
    ' Passing stTransaction lets the read run inside the caller's transaction and see its
    ' uncommitted changes. SqlCommand requires this when the connection has a pending local
    ' transaction, and Nothing is accepted when none is pending.
    Using sqlCmd As New SqlCommand(strSQL, scConnection, stTransaction)

     Using sdaAdapater As New SqlDataAdapter(sqlCmd)
      ' A standalone typed table is filled instead of a DataSet, and its row type is what the
      ' DirectCast below depends on.
      Using dtSMSalesInvoice As New clsDtSMSalesInvoice
       sdaAdapater.Fill(dtSMSalesInvoice)
       If dtSMSalesInvoice.Rows.Count > 0 Then
        ' DirectCast assumes the rows clsDtSMSalesInvoice creates are clsDrSMSalesInvoice
        ' instances; if they are not, the InvalidCastException is wrapped by the handler below.
        GetDataRow = DirectCast(dtSMSalesInvoice.Rows(0), clsDrSMSalesInvoice)
       End If
      End Using
     End Using
    End Using

   Catch tax As Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

   End Try
  End Function

  ''' <summary>
  ''' Select record from table by a unique key and return instance of DataRow.
  ''' </summary>
  Friend Shared Function GetDataRow(scConnection As SqlConnection, _
                                    stTransaction As SqlTransaction, _
                                    ParamArray aspParams() As SqlParameter) As clsDbSMSalesInvoice.clsDrSMSalesInvoice
   ' Follows the same row-returning pattern as the overload without parameters, but filters by
   ' equality clauses built from the parameter names. It returns Nothing when no row matches.
   GetDataRow = Nothing
   Try
    Dim strSQL As String
    Dim aspParam As SqlParameter
    Dim lstrWhere(-1) As String

    strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                 "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                 "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                 "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                 "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
             "FROM [SalesInvoice]"

    For Each aspParam In aspParams

     If Not aspParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
     End If
     ReDim Preserve lstrWhere(lstrWhere.Length)
     lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName

    Next
    If lstrWhere.Length > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstrWhere, " AND ")
    End If

    Using sqlCmd As New SqlCommand(strSQL, scConnection, stTransaction)
     sqlCmd.Parameters.AddRange(aspParams)
     Using sdaAdapater As New SqlDataAdapter(sqlCmd)
      Using dtSMSalesInvoice As New clsDtSMSalesInvoice
       sdaAdapater.Fill(dtSMSalesInvoice)
       If dtSMSalesInvoice.Rows.Count > 0 Then
        ' When the parameters match several rows, all of them are read, but only Rows(0) is
        ' returned.
        GetDataRow = DirectCast(dtSMSalesInvoice.Rows(0), clsDrSMSalesInvoice)
       End If
      End Using
     End Using
    End Using

   Catch tax As Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

   End Try
  End Function

  ''' <summary>
  ''' Select record from table by a unique key using a wildcard select and return instance of DataRow.
  ''' </summary>
  Friend Shared Function GetDataRowLike(scConnection As SqlConnection, _
                                    stTransaction As SqlTransaction, _
                                    ParamArray aspParams() As SqlParameter) As clsDbSMSalesInvoice.clsDrSMSalesInvoice
   ' Works like the parameter overload of GetDataRow, except that string values become LIKE tests,
   ' which makes several matches more likely; only the first row filled is returned.
   GetDataRowLike = Nothing
   Try
    Dim strSQL As String
    Dim aspParam As SqlParameter
    Dim lstrWhere(-1) As String

    strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], " & _
                 "[CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], " & _
                 "[ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], " & _
                 "[Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], " & _
                 "[Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] " & _
             "FROM [SalesInvoice]"

    For Each aspParam In aspParams

     If Not aspParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
     End If
     ReDim Preserve lstrWhere(lstrWhere.Length)
     ' As in GetDataSetLike, the runtime type of Value chooses LIKE for strings and equality for
     ' everything else, DBNull included.
     If TypeOf aspParam.Value Is String Then
      lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName
     Else
      lstrWhere(lstrWhere.Length - 1) = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
     End If

    Next
    If lstrWhere.Length > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstrWhere, " AND ")
    End If

    Using sqlCmd As New SqlCommand(strSQL, scConnection, stTransaction)
     sqlCmd.Parameters.AddRange(aspParams)
     Using sdaAdapater As New SqlDataAdapter(sqlCmd)
      Using dtSMSalesInvoice As New clsDtSMSalesInvoice
       sdaAdapater.Fill(dtSMSalesInvoice)
       If dtSMSalesInvoice.Rows.Count > 0 Then
        GetDataRowLike = DirectCast(dtSMSalesInvoice.Rows(0), clsDrSMSalesInvoice)
       End If
      End Using
     End Using
    End Using

   Catch tax As Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    Throw New ApplicationException("clsDbSMSalesInvoice.GetDataRow: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

   End Try
  End Function

#End Region

#End Region

End Class
