Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier
    Private Const mc_strTableName As String = "Supplier"


#Region "Methods - Public - GetDataSet - Automatic"

  ''' <summary>
  ''' Loads every supplier row that matches all given parameters by equality into a new typed
  ''' dataset. With no parameters there is no WHERE clause and the whole table is returned. When
  ''' nothing matches, the dataset comes back with an empty table rather than Nothing. Each
  ''' SqlParameter is added to the command's collection, and a parameter can belong to only one
  ''' collection, so pass fresh parameter objects on each call.
  ''' </summary>
  Friend Shared Function GetDataSet( _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSMSupplier

    ' Every failure here leaves as an ApplicationException that names the table and keeps the
    ' original as InnerException. Only ThreadAbortException passes through unwrapped.
    Try

      ' Build the select statement to be executed
      Dim strSelect As String
      Dim liWhereClauseItems As New Generic.List(Of String)

      ' Every select in this class lists the same 31 columns. Keep the lists identical so each
      ' method fills the same typed table layout.
      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

      ' Add WHERE clause if needed
      For Each spParam As SqlParameter In aspParams
        ' The name must start with '@' because it serves both as the SQL placeholder and, once
        ' stripped, as the column. This check runs inside the Try, so its exception reaches the
        ' caller wrapped in the outer ApplicationException.
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        ' The parameter name, stripped of its '@', becomes the column name, so "@SupplierTypeID"
        ' filters on [SupplierTypeID]. For example, "@Name" and "@FacilityID" give "WHERE [Name] =
        ' @Name AND [FacilityID] = @FacilityID".
        liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
      Next

      ' Add the "Where..." to the select, if any
      If liWhereClauseItems.Count > 0 Then
        ' Filters are joined with AND only, so a row must satisfy every parameter. There is no way
        ' to express OR here.
        strSelect &= " WHERE " & Join(liWhereClauseItems.ToArray, " AND ")
      End If


      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameters
          scCommand.Parameters.AddRange(aspParams)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetDataSet = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetDataSet, mc_strTableName)

          End Using

        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      ' ThreadAbortException is rethrown as it is, so the general handler below does not wrap it
      ' in an ApplicationException.
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

    End Try

  End Function

#End Region

#Region "Methods - Public - GetDataSetSort - Automatic"

  ''' <summary>
  ''' Same as GetDataSet, but appends strOrderBy after the WHERE clause as raw SQL text, for example
  ''' "[Name], [SupplierID] DESC". It must be a valid ORDER BY list. Nothing or an empty string
  ''' leaves "ORDER BY" with no columns, and the query fails.
  ''' </summary>
  Friend Shared Function GetDataSetSort( _
      ByVal strOrderBy As String, _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSMSupplier

    Try

      ' Build the select statement to be executed
      Dim strSelect As String
      Dim liWhereClauseItems As New Generic.List(Of String)

      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

      ' Add WHERE clause if needed
      For Each spParam As SqlParameter In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
      Next

      ' Add the "Where..." to the select, if any
      If liWhereClauseItems.Count > 0 Then
        strSelect &= " WHERE " & Join(liWhereClauseItems.ToArray, " AND ")
      End If

      ' Add the order by clause
      strSelect &= " ORDER BY " & strOrderBy

      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameters
          scCommand.Parameters.AddRange(aspParams)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetDataSetSort = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetDataSetSort, mc_strTableName)

          End Using

        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

    End Try

  End Function

#End Region

#Region "Methods - Public - GetDataSetLike - Automatic"

  Friend Shared Function GetDataSetLike( _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSMSupplier

    Try

      ' Build the select statement to be executed
      Dim strSelect As String
      Dim liWhereClauseItems As New Generic.List(Of String)

      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

      ' Add WHERE clause if needed
      For Each spParam As SqlParameter In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If

        ' Use Like for string comparison
        If TypeOf spParam.Value Is String Then
          ' Only values whose runtime type is String get LIKE. Nothing and DBNull.Value are not
          ' String, so they fall to "=", as do numbers, dates and booleans.
          liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
        Else
          liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        End If
      Next

      ' Add the "Where..." to the select, if any
      If liWhereClauseItems.Count > 0 Then
        strSelect &= " WHERE " & Join(liWhereClauseItems.ToArray, " AND ")
      End If


      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameters
          scCommand.Parameters.AddRange(aspParams)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetDataSetLike = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetDataSetLike, mc_strTableName)

          End Using

        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

    End Try

  End Function

#End Region

#Region "Methods - Public - GetDataSetLikeSort - Automatic"

  ''' <summary>
  ''' Combines the LIKE filtering of GetDataSetLike with the raw ORDER BY text of GetDataSetSort.
  ''' The same rules apply for wildcards in string values and for a non-empty strOrderBy.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort( _
      ByVal strOrderBy As String, _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSMSupplier

    Try

      ' Build the select statement to be executed
      Dim strSelect As String
      Dim liWhereClauseItems As New Generic.List(Of String)

      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

      ' Add WHERE clause if needed
      For Each spParam As SqlParameter In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If

        ' Use Like for string comparison
        If TypeOf spParam.Value Is String Then
          liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
        Else
          liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        End If
      Next

      ' Add the "Where..." to the select, if any
      If liWhereClauseItems.Count > 0 Then
        strSelect &= " WHERE " & Join(liWhereClauseItems.ToArray, " AND ")
      End If

      ' Add the order by clause
      strSelect &= " ORDER BY " & strOrderBy

      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameters
          scCommand.Parameters.AddRange(aspParams)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetDataSetLikeSort = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetDataSetLikeSort, mc_strTableName)

          End Using

        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

    End Try

  End Function

#End Region


#Region "Methods - Public - GetDataSet - By <Field> Column(s) functions - Automatic"

  ''' <summary>
  ''' When an Integer is passed, this overload is chosen over the ParamArray one, so GetDataSet(5)
  ''' filters on SupplierID 5. GetDataSet() with no arguments calls the ParamArray overload and
  ''' returns every row.
  ''' </summary>
  Friend Shared Function GetDataSet( _
          ByVal intSupplierID As Integer) As clsDsSMSupplier

    Try

      ' Build the select statement to be executed
      Dim strSelect As String

      ' The @SupplierID placeholder must keep the same name as the parameter added below.
      ' AddWithValue with an Integer sends it typed as int.
      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier] WHERE [SupplierID] = @SupplierID"

      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameter values
          scCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetDataSet = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetDataSet, mc_strTableName)

          End Using

        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)
    End Try

  End Function

#End Region

#Region "Methods - Public - GetDataSetSort - By <Field> Column(s) functions - Automatic"

  ''' <summary>
  ''' The ORDER BY text is appended after the fixed SupplierID filter. As in the ParamArray version,
  ''' strOrderBy must be a non-empty, valid ORDER BY list.
  ''' </summary>
  Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, _
        ByVal intSupplierID As Integer) As clsDsSMSupplier

    Try

      ' Build the select statement to be executed
      Dim strSelect As String

      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier] WHERE [SupplierID] = @SupplierID ORDER BY " & strOrderBy

      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameter values
          scCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetDataSetSort = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetDataSetSort, mc_strTableName)

          End Using

        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetDataSet: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)
    End Try

  End Function

#End Region


#Region "Methods - Public - GetRecord - By <Field> Column(s) functions - Automatic"

  ''' <summary>
  ''' Returns a whole dataset, as the Integer GetDataSet does, not a single row. Callers read the
  ''' first row of its table themselves.
  ''' </summary>
  Friend Shared Function GetRecord( _
          ByVal intSupplierID As Integer) As clsDsSMSupplier

    Try

      ' Build the select statement to be executed
      Dim strSelect As String

      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier] WHERE [SupplierID] = @SupplierID"

      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameter values
          scCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetRecord = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetRecord, mc_strTableName)

          End Using

        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)
    End Try

  End Function

#End Region

#Region "Methods - Public - GetRecord - Parameter Array - Automatic"

  ''' <summary>
  ''' Runs the same query as the ParamArray GetDataSet, with equality only. Only the text of the
  ''' wrapped error message differs.
  ''' </summary>
  Friend Shared Function GetRecord( _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSMSupplier

    Try

      ' Build the select statement to be executed
      Dim strSelect As String
      Dim liWhereClauseItems As New Generic.List(Of String)

      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

      ' Add WHERE clause if needed
      For Each spParam As SqlParameter In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If
        liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
      Next

      ' Add the "Where..." to the select, if any
      If liWhereClauseItems.Count > 0 Then
        strSelect &= " WHERE " & Join(liWhereClauseItems.ToArray, " AND ")
      End If


      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameters
          scCommand.Parameters.AddRange(aspParams)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetRecord = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetRecord, mc_strTableName)

          End Using
        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

    End Try

  End Function

#End Region

#Region "Methods - Public - GetRecordLike - Parameter Array - Automatic"

  ''' <summary>
  ''' Same as GetDataSetLike, with string values compared by LIKE. The result is a dataset that can
  ''' hold more than one row, despite the name.
  ''' </summary>
  Friend Shared Function GetRecordLike( _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSMSupplier

    Try

      ' Build the select statement to be executed
      Dim strSelect As String
      Dim liWhereClauseItems As New Generic.List(Of String)

      strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

      ' Add WHERE clause if needed
      For Each spParam As SqlParameter In aspParams
        If Not spParam.ParameterName.StartsWith("@") Then
          Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
        End If

        ' Use Like for string comparison
        If TypeOf spParam.Value Is String Then
          liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
        Else
          liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        End If
      Next

      ' Add the "Where..." to the select, if any
      If liWhereClauseItems.Count > 0 Then
        strSelect &= " WHERE " & Join(liWhereClauseItems.ToArray, " AND ")
      End If


      ' Create the connection to the database
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)

        ' Open the database connection
        scConnection.Open()

        ' Create the command to retrieve the data
        Using scCommand As New SqlCommand(strSelect, scConnection)

          ' Add the parameters
          scCommand.Parameters.AddRange(aspParams)

          ' Create the data adapter using the command created above
          Using sdaDataAdapter As New SqlDataAdapter(scCommand)

            ' Create a new dataset
            GetRecordLike = New clsDsSMSupplier

            ' Fill the dataset
            sdaDataAdapter.Fill(GetRecordLike, mc_strTableName)

          End Using
        End Using

        ' Close the database connection
        scConnection.Close()

      End Using

    Catch exThreadAbort As System.Threading.ThreadAbortException
      Throw

    Catch ex As System.Exception
      ' Inform the calling procedure of the error
      Throw New System.ApplicationException("clsDbSMSupplier.GetRecord: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

    End Try

  End Function

#End Region


#Region "Methods - Public - GetDataRow - By <Unique> Column(s) functions"

  ''' <summary>
  ''' Uses the connection the caller supplies and never opens, closes or disposes it. A data adapter
  ''' opens a closed connection for the Fill and closes it again, but leaves an already open one
  ''' open. With no filter, the first row of the whole table is returned.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbSMSupplier.clsDrSMSupplier
        Dim strSelect As String
        Try
            ' Create select command
            strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"
            ' Create the command to retrieve the data
            Using scCommand As New SqlCommand(strSelect, scConnection)
                ' Create the data adapter using the command created above
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    ' Create a new data table
                    Using dtDataTable As New clsDtSMSupplier
                        ' Fill the data table
                        sdaDataAdapter.Fill(dtDataTable)
                        ' Check that a record was returned
                        If dtDataTable.Rows.Count > 0 Then
                            ' There is no ORDER BY, so when several rows come back, SQL Server
                            ' does not fix which one is first. Only that first row is kept. When
                            ' no row comes back, the function ends without Return and yields
                            ' Nothing.
                            Return dtDataTable.Rows(0)
                        End If

                    End Using

                End Using

            End Using


        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As System.Exception
            ' Inform the calling procedure of the error
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

        End Try

    End Function

    ''' <summary>
    ''' Returns the first supplier row that matches all parameters by equality, or Nothing when none
    ''' match. The caller's connection is used as it is, as in the overload above.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSMSupplier.clsDrSMSupplier

        Try

            ' Build the select statement to be executed
            Dim strSelect As String
            Dim liWhereClauseItems As New Generic.List(Of String)

            strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Add WHERE clause if needed
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' Add the "Where..." to the select, if any
            If liWhereClauseItems.Count > 0 Then
                strSelect &= " WHERE " & Join(liWhereClauseItems.ToArray, " AND ")
            End If

            ' Create the command to retrieve the data
            Using scCommand As New SqlCommand(strSelect, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddRange(aspParams)

                ' Create the data adapter using the command created above
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Create a new data table
                    Using dtDataTable As New clsDtSMSupplier

                        ' Fill the data table
                        sdaDataAdapter.Fill(dtDataTable)

                        ' Check that a record was returned
                        If dtDataTable.Rows.Count > 0 Then
                            ' Rows(0) is converted to the typed row on return. Any other matching
                            ' rows are dropped.
                            Return dtDataTable.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As System.Exception
            ' Inform the calling procedure of the error
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

        End Try

    End Function

#End Region


#Region "Methods - Public - GetDataRowLike - By <Unique> Column(s) functions"

    ''' <summary>
    ''' Works like GetDataRow with parameters, except string values are compared with LIKE. A
    ''' pattern such as "Mill%" returns whichever matching row the server sends first.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSMSupplier.clsDrSMSupplier

        Try

            ' Build the select statement to be executed
            Dim strSelect As String
            Dim liWhereClauseItems As New Generic.List(Of String)

            strSelect = "SELECT [SupplierID], [Name], [SupplierTypeID], [CurrencyID], [ExternalReference], [TaxCodeID], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [System], [SystemKey], [Version], [PaymentTermsID], [IsMill], [IsTransport], [EDIFileFormat], [EDIReference], [EDIEMail], [EDISubjectHeaderSuffix], [RollRefReference], [RollRefEDIEmail], [RollReferenceInterface], [POEDIReference], [POEDIEmail], [POEDIInterfaceOut], [POEDIInterfaceIn], [POEDIReferenceReturn], [POEDIEmailReturn], [FacilityID], [IsEstimateSupplier] FROM [Supplier]"

            ' Add WHERE clause if needed
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Use Like for string comparison
                If TypeOf spParam.Value Is String Then
                    ' Same rule as the dataset methods: only String values get LIKE, and
                    ' everything else, including DBNull.Value, gets "=".
                    liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)

                Else
                    liWhereClauseItems.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                End If
            Next

            ' Add the "Where..." to the select, if any
            If liWhereClauseItems.Count > 0 Then
                strSelect &= " WHERE " & Join(liWhereClauseItems.ToArray, " AND ")
            End If

            ' Create the command to retrieve the data
            Using scCommand As New SqlCommand(strSelect, scConnection)

                ' Add the parameters
                scCommand.Parameters.AddRange(aspParams)

                ' Create the data adapter using the command created above
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                    ' Create a new data table
                    Using dtDataTable As New clsDtSMSupplier

                        ' Fill the data table
                        sdaDataAdapter.Fill(dtDataTable)

                        ' Check that a record was returned
                        If dtDataTable.Rows.Count > 0 Then
                            Return dtDataTable.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As System.Exception
            ' Inform the calling procedure of the error
            Throw New System.ApplicationException("clsDbSMSupplier.GetDataRow: Error retrieving data from table """ & mc_strTableName & """: " & ex.Message, ex)

        End Try

    End Function

#End Region

  End Class
