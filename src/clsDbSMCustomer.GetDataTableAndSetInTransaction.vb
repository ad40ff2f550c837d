' Reads rows of the Customer table over a caller-supplied connection and optional transaction, and
' returns them as a single typed row, a typed table or a typed data set. Each query method builds
' the same column list and may append a WHERE clause and an ORDER BY clause. It runs the command
' through a SqlDataAdapter and wraps any failure other than a thread abort in an
' ApplicationException. Parameter-driven overloads take each filtered column from a parameter's
' name with its '@' removed and join the conditions with AND; the Like variants use LIKE for
' string values. Sort overloads pass the caller's text through CheckedCustomerOrderBy before
' appending it.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Friend NotInheritable Class clsDbSMCustomer

#Region " T-SQL Code Generation: Custom Business Methods "

  ''' <summary>
  ''' Returns the first Customer row that matches all given parameters, or Nothing when none match.
  ''' Without an ORDER BY, the server decides which of several matches comes first. String-valued
  ''' parameters are compared with LIKE, so the caller puts any % or _ wildcards in the value
  ''' itself.
  ''' </summary>
  Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction,
                                        ParamArray aspParams() As SqlParameter) _
                                        As clsDbSMCustomer.clsDrSMCustomer

    ' Stays Nothing unless the fill yields at least one row, which is how callers detect that
    ' nothing was found.
    Dim drRow As clsDbSMCustomer.clsDrSMCustomer = Nothing

    Try

      Dim strCommand As String
      Dim astrCondition As New List(Of String)
      Dim spParam As SqlParameter

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      ' Each parameter names both its column and its placeholder, so "@Name" becomes "[Name] ..."
      ' compared against @Name. An empty ParamArray adds no conditions, so every row is read and
      ' the first one is returned.
      For Each spParam In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          ' Thrown inside the Try, so the general catch below wraps it again and the caller
          ' receives it as the InnerException.
          Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        ' Only the runtime type of Value decides the operator. A String such as "Ac%" for @Name
        ' gives "[Name] LIKE @Name", while an Integer 3 for @CustomerTypeID gives
        ' "[CustomerTypeID] = @CustomerTypeID".
        If TypeOf spParam.Value Is String Then
          astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
        Else
          astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        End If
      Next

      If astrCondition.Count > 0 Then
        ' Two parameters @Name and @System yield " WHERE [Name] LIKE @Name AND [System] =
        ' @System". The values stay in parameters; only the names enter the SQL text.
        strCommand &= " WHERE " & String.Join(" AND ", astrCondition.ToArray)
      End If

      ' Passing the transaction lets the read see uncommitted changes made in it. The transaction
      ' must belong to scConnection, or be Nothing when the connection has no open transaction.
      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        ' The caller's SqlParameter objects are attached to this command. A SqlParameter can
        ' belong to only one parameter collection at a time, so the caller must pass parameters
        ' that are not attached to another command.
        scmdGet.Parameters.AddRange(aspParams)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          Using dtTable As New clsDbSMCustomer.clsDtSMCustomer
            ' Fill opens the connection itself if it is closed and closes it again afterwards; an
            ' already open connection is left open.
            sdaGet.Fill(dtTable)
            If dtTable.Rows.Count > 0 Then
              ' The cast works because the typed table creates its rows as the typed row class.
              drRow = CType(dtTable.Rows(0), clsDbSMCustomer.clsDrSMCustomer)
            End If
          End Using
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      ' Rethrown as is, so a thread abort is never hidden inside an ApplicationException.
      Throw

    Catch ex As Exception
      ' Wraps every other failure, keeping the original exception as InnerException and appending
      ' its message for logs.
      Throw New ApplicationException("clsDbSMCustomer.GetDataRow: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return drRow

  End Function

  ''' <summary>
  ''' Reads the customer whose key equals intCustomerID, returning Nothing when no row has that key.
  ''' </summary>
  Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, intCustomerID As Integer) _
                                    As clsDbSMCustomer.clsDrSMCustomer

    Dim drRow As clsDbSMCustomer.clsDrSMCustomer = Nothing

    Try

      Dim strCommand As String

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer] " &
                   "WHERE [CustomerID] = @CustomerID"

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        ' AddWithValue infers an int parameter from the Integer argument, so the comparison stays
        ' numeric.
        scmdGet.Parameters.AddWithValue("@CustomerID", intCustomerID)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          Using dtTable As New clsDbSMCustomer.clsDtSMCustomer
            sdaGet.Fill(dtTable)
            ' If several rows come back, only row 0 is used; an empty result leaves drRow as
            ' Nothing.
            If dtTable.Rows.Count > 0 Then
              drRow = CType(dtTable.Rows(0), clsDbSMCustomer.clsDrSMCustomer)
            End If
          End Using
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataRow: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return drRow

  End Function

  ''' <summary>
  ''' Reads the whole Customer table, unfiltered and in server order, into a new typed table.
  ''' </summary>
  Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDbSMCustomer.clsDtSMCustomer

    ' Left unassigned until the fill. Every path that skips the assignment ends in a throw, so the
    ' Return below only ever sees a filled table.
    Dim dtTable As clsDbSMCustomer.clsDtSMCustomer

    Try

      Dim strCommand As String

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dtTable = New clsDbSMCustomer.clsDtSMCustomer
          ' Fills a fresh table on each call, so the caller owns the result and no rows are shared
          ' between calls.
          sdaGet.Fill(dtTable)
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return dtTable

  End Function

  ''' <summary>
  ''' Same full read as GetDataTable, but the rows are sorted by a caller-supplied ORDER BY
  ''' expression such as "Name DESC, CustomerID".
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection,
                                          stTransaction As SqlTransaction) As clsDbSMCustomer.clsDtSMCustomer

    Dim dtTable As clsDbSMCustomer.clsDtSMCustomer

    Try

      Dim strCommand As String

      ' The sort text is checked while the command text is built. An invalid expression throws
      ' from CheckedCustomerOrderBy and is wrapped by the catch below, so no query runs.
      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]" &
                   " ORDER BY " & CheckedCustomerOrderBy(strOrderBy)

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dtTable = New clsDbSMCustomer.clsDtSMCustomer
          sdaGet.Fill(dtTable)
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return dtTable

  End Function

  Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction,
                                      ParamArray aspParams() As SqlParameter) As clsDbSMCustomer.clsDtSMCustomer

    Dim dtTable As clsDbSMCustomer.clsDtSMCustomer

    Try

      Dim strCommand As String
      Dim astrCondition As New List(Of String)
      Dim spParam As SqlParameter

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      For Each spParam In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        ' Unlike in the Like overloads, a string such as "Ac%" is compared literally here, so
        ' wildcard characters act as ordinary characters.
        astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
      Next

      If astrCondition.Count > 0 Then
        strCommand &= " WHERE " & String.Join(" AND ", astrCondition.ToArray)
      End If

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        scmdGet.Parameters.AddRange(aspParams)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dtTable = New clsDbSMCustomer.clsDtSMCustomer
          sdaGet.Fill(dtTable)
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return dtTable

  End Function

  ''' <summary>
  ''' Combines the exact-match filter of GetDataTable with the checked sort of GetDataTableSort.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection,
                                          stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) _
                                          As clsDbSMCustomer.clsDtSMCustomer

    Dim dtTable As clsDbSMCustomer.clsDtSMCustomer

    Try

      Dim strCommand As String
      Dim astrCondition As New List(Of String)
      Dim spParam As SqlParameter

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      For Each spParam In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
      Next

      If astrCondition.Count > 0 Then
        strCommand &= " WHERE " & String.Join(" AND ", astrCondition.ToArray)
      End If

      ' Appended after the WHERE clause because SQL requires ORDER BY to come last. With no
      ' parameters the text becomes "FROM [Customer] ORDER BY ...".
      strCommand &= " ORDER BY " & CheckedCustomerOrderBy(strOrderBy)

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        scmdGet.Parameters.AddRange(aspParams)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dtTable = New clsDbSMCustomer.clsDtSMCustomer
          sdaGet.Fill(dtTable)
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return dtTable

  End Function

  ''' <summary>
  ''' Table form of GetDataRowLike: it returns all matching rows instead of the first, with the same
  ''' rule that strings use LIKE.
  ''' </summary>
  Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction,
                                          ParamArray aspParams() As SqlParameter) As clsDbSMCustomer.clsDtSMCustomer

    Dim dtTable As clsDbSMCustomer.clsDtSMCustomer

    Try

      Dim strCommand As String
      Dim astrCondition As New List(Of String)
      Dim spParam As SqlParameter

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      For Each spParam In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        ' For example, @Name = "%Ltd" matches names ending in "Ltd", while @CurrencyID = 2 keeps
        ' an exact comparison.
        If TypeOf spParam.Value Is String Then
          astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
        Else
          astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        End If
      Next

      If astrCondition.Count > 0 Then
        strCommand &= " WHERE " & String.Join(" AND ", astrCondition.ToArray)
      End If

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        scmdGet.Parameters.AddRange(aspParams)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dtTable = New clsDbSMCustomer.clsDtSMCustomer
          sdaGet.Fill(dtTable)
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return dtTable

  End Function

  ''' <summary>
  ''' Like filter plus checked sort, with the sort appended after the optional WHERE clause.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection,
                                              stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) _
                                              As clsDbSMCustomer.clsDtSMCustomer
    Dim dtTable As clsDbSMCustomer.clsDtSMCustomer

    Try

      Dim strCommand As String
      Dim astrCondition As New List(Of String)
      Dim spParam As SqlParameter

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      For Each spParam In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        If TypeOf spParam.Value Is String Then
          astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
        Else
          astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        End If
      Next

      If astrCondition.Count > 0 Then
        strCommand &= " WHERE " & String.Join(" AND ", astrCondition.ToArray)
      End If

      strCommand &= " ORDER BY " & CheckedCustomerOrderBy(strOrderBy)

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        scmdGet.Parameters.AddRange(aspParams)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dtTable = New clsDbSMCustomer.clsDtSMCustomer
          sdaGet.Fill(dtTable)
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return dtTable

  End Function

  ''' <summary>
  ''' Returns a table rather than a row for a single key, so a missing customer gives an empty table
  ''' instead of Nothing.
  ''' </summary>
  Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction,
                                      intCustomerID As Integer) As clsDbSMCustomer.clsDtSMCustomer

    Dim dtTable As clsDbSMCustomer.clsDtSMCustomer

    Try

      Dim strCommand As String

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer] " &
                   "WHERE [CustomerID] = @CustomerID"

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        scmdGet.Parameters.AddWithValue("@CustomerID", intCustomerID)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dtTable = New clsDbSMCustomer.clsDtSMCustomer
          sdaGet.Fill(dtTable)
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return dtTable

  End Function

  ''' <summary>
  ''' Key lookup with an ORDER BY. The sort text is validated as in the other Sort overloads and
  ''' applied to whatever rows have that key.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection,
                                          stTransaction As SqlTransaction, intCustomerID As Integer) _
                                          As clsDbSMCustomer.clsDtSMCustomer

    Dim dtTable As clsDbSMCustomer.clsDtSMCustomer

    Try

      Dim strCommand As String

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer] " &
                   "WHERE [CustomerID] = @CustomerID" &
                   " ORDER BY " & CheckedCustomerOrderBy(strOrderBy)

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        scmdGet.Parameters.AddWithValue("@CustomerID", intCustomerID)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dtTable = New clsDbSMCustomer.clsDtSMCustomer
          sdaGet.Fill(dtTable)
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataTable: Error retrieving data from table " &
                                     """Customer"": " & ex.Message, ex)
    End Try

    Return dtTable

  End Function

  ''' <summary>
  ''' Loads the whole table into a new typed data set rather than a bare table, for callers that
  ''' work with the data set.
  ''' </summary>
  Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsSMCustomer

    Dim dsDataSet As clsDsSMCustomer

    Try

      Dim strCommand As String

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dsDataSet = New clsDsSMCustomer()
          ' The source table name "Customer" decides which table in the data set receives the
          ' rows. If the data set has no table by that name, Fill creates one.
          sdaGet.Fill(dsDataSet, "Customer")
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table """ &
                                     "Customer" & """: " & ex.Message, ex)
    End Try

    Return dsDataSet

  End Function

  ''' <summary>
  ''' Data set counterpart of GetDataTableSort: a full read sorted by the checked expression.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection,
                                        stTransaction As SqlTransaction) As clsDsSMCustomer

    Dim dsDataSet As clsDsSMCustomer

    Try

      Dim strCommand As String

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]" &
                   " ORDER BY " & CheckedCustomerOrderBy(strOrderBy)

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dsDataSet = New clsDsSMCustomer()
          sdaGet.Fill(dsDataSet, "Customer")
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table """ &
                                     "Customer" & """: " & ex.Message, ex)
    End Try

    Return dsDataSet

  End Function

  Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction,
                                    ParamArray aspParams() As SqlParameter) As clsDsSMCustomer

    Dim dsDataSet As clsDsSMCustomer

    Try

      Dim strCommand As String
      Dim astrCondition As New List(Of String)
      Dim spParam As SqlParameter

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      For Each spParam In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
      Next

      If astrCondition.Count > 0 Then
        strCommand &= " WHERE " & String.Join(" AND ", astrCondition.ToArray)
      End If

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        scmdGet.Parameters.AddRange(aspParams)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dsDataSet = New clsDsSMCustomer()
          sdaGet.Fill(dsDataSet, "Customer")
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table """ &
                                     "Customer" & """: " & ex.Message, ex)
    End Try

    Return dsDataSet

  End Function

  ''' <summary>
  ''' Combines the exact-match filter, the checked sort and a data set result, with WHERE placed
  ''' before ORDER BY as in GetDataTableSort.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection,
                                        stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) _
                                        As clsDsSMCustomer
    Dim dsDataSet As clsDsSMCustomer

    Try

      Dim strCommand As String
      Dim astrCondition As New List(Of String)
      Dim spParam As SqlParameter

      strCommand = "SELECT [CustomerID], [Name], [CustomerTypeID], [UpdatedOn], [UpdatedBy], [CreatedOn], [CreatedBy]," &
                       " [Version], [System], [ExternalReference], [CurrencyID], [TaxCodeID], [PaymentTermsID], " &
                       "[EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix] " &
                   "FROM [Customer]"

      For Each spParam In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        astrCondition.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
      Next

      If astrCondition.Count > 0 Then
        strCommand &= " WHERE " & String.Join(" AND ", astrCondition.ToArray)
      End If

      strCommand &= " ORDER BY " & CheckedCustomerOrderBy(strOrderBy)

      Using scmdGet As New SqlCommand(strCommand, scConnection, stTransaction)
        scmdGet.Parameters.AddRange(aspParams)
        Using sdaGet As New SqlDataAdapter(scmdGet)
          dsDataSet = New clsDsSMCustomer()
          sdaGet.Fill(dsDataSet, "Customer")
        End Using
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMCustomer.GetDataSet: Error retrieving data from table """ &
                                     "Customer" & """: " & ex.Message, ex)
    End Try

    Return dsDataSet

  End Function

  ' Accepts only sort expressions made of column names, each with an optional ASC or DESC.
  Private Shared Function CheckedCustomerOrderBy(strOrderBy As String) As String

    ' An empty sort expression gives a valid ORDER BY that leaves the row order undefined.
    If String.IsNullOrEmpty(strOrderBy) Then
      Return "(SELECT NULL)"
    End If

    ' A name part is either a bracketed identifier with at least one character other than
    ' brackets, such as "[EDI Reference]", or a plain identifier starting with a letter or
    ' underscore, such as "UpdatedOn".
    Const strName As String = "(?:\[[^\[\]]+\]|[A-Za-z_][A-Za-z0-9_]*)"
    ' An item is a name with optional dot-separated parts, as in "c.[Name]", then optionally ASC
    ' or DESC in any letter case, with whitespace allowed around it. Anything else, such as a
    ' function call, a number or an extra keyword, makes the match fail.
    Dim rxItem As New Regex("^\s*" & strName & "(?:\s*\.\s*" & strName & ")*(?:\s+(?:ASC|DESC))?\s*$",
                            RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)

    ' Each comma-separated item is checked on its own: "[Name] DESC, CustomerID" splits into
    ' "[Name] DESC" and " CustomerID", and both are accepted. A bracketed name that contains a
    ' comma is split as well and then rejected. A string of only spaces also fails, because every
    ' item needs a name.
    For Each strItem As String In strOrderBy.Split(","c)
      If Not rxItem.IsMatch(strItem) Then
        Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
      End If
    Next

    ' After every item passes, the text is returned unchanged, so the caller's spacing and letter
    ' case reach the SQL as written.
    Return strOrderBy

  End Function

#End Region

End Class
