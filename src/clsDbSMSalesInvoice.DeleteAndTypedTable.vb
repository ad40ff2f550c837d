' Reads and deletes rows of the SalesInvoice table through ADO.NET and defines a typed DataTable
' class for those rows. Overloads that take a SqlParameter array build their WHERE clause from the
' parameters: each name, minus its @, becomes a bracketed column name, and the tests are joined
' with AND. Overloads that take a connection, and optionally a transaction, run on what the caller
' passes and leave opening, closing and committing to the caller. The other overloads open and
' close their own connection from the shared connection string field. Failures come back as an
' ApplicationException that names the method and the table.
#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient

#End Region

Partial Friend NotInheritable Class clsDbSMSalesInvoice

#Region " Generated Methods "

#Region " Fill A DataSet "

    ''' <summary>
    ''' Fills the SalesInvoice table of dsDataSet with the rows that match every given parameter,
    ''' using the caller's connection and transaction. With no parameters the WHERE clause is left
    ''' off and the whole table is read. Rows are added to whatever that DataTable already holds
    ''' rather than replacing it.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                            ByVal scConnection As SqlConnection, _
                            ByVal stTransaction As SqlTransaction, _
                            ByVal ParamArray aspParams() As SqlParameter)

        Try

            Dim strSQL As String
            Dim aListOfFields As New List(Of String)
            Dim pParam As SqlParameter

            ' Build query...

            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            ' Each name must start with @. The rest of the name is used directly as a bracketed
            ' column name, so parameter names must match SalesInvoice column names. Trim removes @
            ' from both ends of the name, not only the front.
            For Each pParam In aspParams
                If Not pParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                End If

                ' A String value gives a LIKE test, so wildcards in the value apply; any other
                ' value type gives an equality test. For example, @Name = "INV%" and @CustomerID =
                ' 42 produce "WHERE [Name] LIKE @Name AND [CustomerID] = @CustomerID".
                If TypeOf pParam.Value Is String Then
                    aListOfFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                Else
                    aListOfFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                End If

            Next

            ' An empty parameter array leaves the list empty, so no dangling WHERE is appended.
            If aListOfFields.Count > 0 Then
                strSQL += " WHERE " & Join(aListOfFields.ToArray, " AND ")
            End If

            ' Expose data...

            Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                ' The same parameter objects that named the columns also supply the values, so
                ' every placeholder in the SQL has a bound value.
                cmdToExecute.Parameters.AddRange(aspParams)

                Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                    ' Fill creates a table named SalesInvoice in the DataSet if none exists;
                    ' otherwise it appends to the existing one.
                    daAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using

            End Using

        Catch ex As Threading.ThreadAbortException

            ' Rethrown as is so a thread abort keeps its own type instead of being wrapped by the
            ' handler below.
            Throw

        Catch ex As Exception

            ' The ApplicationException thrown for a bad parameter name is also caught here, so it
            ' reaches the caller wrapped inside this one.
            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same parameter filtering as FillLike, then sorts the result by the caller's
    ''' ORDER BY text.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                            ByVal scConnection As SqlConnection, _
                            ByVal stTransaction As SqlTransaction, _
                            ByVal ParamArray aspParams() As SqlParameter)

        Try

            Dim strSQL As String
            Dim aListOfFields As New List(Of String)
            Dim pParam As SqlParameter

            ' Build query...

            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice]"

            For Each pParam In aspParams
                If Not pParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                End If

                If TypeOf pParam.Value Is String Then
                    aListOfFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                Else
                    aListOfFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                End If

            Next

            If aListOfFields.Count > 0 Then
                strSQL += " WHERE " & Join(aListOfFields.ToArray, " AND ")
            End If

            ' strOrderBy is appended as raw text after the WHERE clause, so it must already be
            ' valid ORDER BY syntax, for example "[InvoiceDate] DESC, [Name]". An empty string
            ' leaves a bare ORDER BY, and the resulting SQL error comes back wrapped by the
            ' handler below.
            strSQL += " ORDER BY " & strOrderBy

            ' Expose data...

            Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                cmdToExecute.Parameters.AddRange(aspParams)

                Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                    daAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using

            End Using

        Catch ex As Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Adds the rows whose SalesInvoiceID equals intSalesInvoiceID to the SalesInvoice table of
    ''' dsDataSet. An ID that matches nothing adds no rows and raises no error.
    ''' </summary>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, _
                            ByVal scConnection As SqlConnection, _
                            ByVal stTransaction As SqlTransaction, _
                            ByVal intSalesInvoiceID As Int32)

        Try

            Dim strSQL As String

            ' Build query...

            strSQL = "SELECT [SalesInvoiceID], [Name], [Description], [SalesInvoiceTypeID], [InvoiceDate], [StatusID], [CustomerID], [CustomerBillingAddressID], [CustomerReference], [OrderCategory], [CurrencyID], [ExchangeRateDate], [ExchangeRate], [PaymentTermsID], [PaymentDueBy], [TaxCodeID], [ContractID], [Notes], [Exported], [ExportedBy], [ExportedOn], [CreatedBy], [CreatedOn], [UpdatedBy], [UpdatedOn], [Version], [PaymentReceived], [PaymentReceivedBy], [PaymentReceivedOn] FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' Expose data...

            Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                ' AddWithValue infers the SQL type from the Int32 argument, so the key is sent as
                ' an int.
                cmdToExecute.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

                Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                    daAdapter.Fill(dsDataSet, "SalesInvoice")
                End Using

            End Using

        Catch ex As Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.Fill: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

#End Region

#Region " Delete "

    ''' <summary>
    ''' Opens its own connection from g_strConnectionStringBrivoRix, so the delete runs outside any
    ''' transaction the caller holds. Deleting an ID that does not exist raises no error, because
    ''' the affected row count is not checked.
    ''' </summary>
    Friend Shared Sub Delete(ByVal intSalesInvoiceID As Int32)

        Try

            Dim strSQL As String

            strSQL = "DELETE FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' Execute Query...

            Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionStringBrivoRix)

                ' The connection must be opened before ExecuteNonQuery. The Using block disposes
                ' it even if the command throws, so the explicit Close below only covers the
                ' success path.
                cnConnection.Open()

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, cnConnection)
                    cmdToExecute.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

                    cmdToExecute.ExecuteNonQuery()

                End Using

                cnConnection.Close()

            End Using

        Catch ex As Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.Delete: Error deleting data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the rows that match every parameter, on a connection it opens itself, so no caller
    ''' transaction applies.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

        Try

            Dim strSQL As String
            Dim aListOfFields As New List(Of String)
            Dim pParam As SqlParameter

            ' Build query...

            strSQL = "DELETE FROM [SalesInvoice]"

            ' Execute Query...

            Using ooConnection As SqlConnection = New SqlConnection(g_strConnectionStringBrivoRix)

                ' The connection is opened before the names are checked. A bad name therefore
                ' throws after Open, and the Using block still releases the connection.
                ooConnection.Open()

                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If

                    ' Unlike the Fill methods, string values are compared with = here too, so
                    ' wildcard characters in a value are matched literally.
                    aListOfFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next

                ' Called with no parameters, the statement stays "DELETE FROM [SalesInvoice]" and
                ' removes every row in the table.
                If aListOfFields.Count > 0 Then
                    strSQL += " WHERE " & Join(aListOfFields.ToArray, " AND ")
                End If

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, ooConnection)
                    cmdToExecute.Parameters.AddRange(aspParams)

                    cmdToExecute.ExecuteNonQuery()

                End Using

                ooConnection.Close()

            End Using

        Catch ex As Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.Delete: Error deleting data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which must already be open. Because the command is given no
    ''' transaction, the connection must not have a pending SqlTransaction, or SqlCommand refuses to
    ''' execute.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intSalesInvoiceID As Int32)

        Try

            Dim strSQL As String

            strSQL = "DELETE FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' Execute Query...

            Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                cmdToExecute.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

                cmdToExecute.ExecuteNonQuery()

            End Using

        Catch ex As Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.Delete: Error deleting data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Builds its WHERE clause the same way as the self-connecting parameter overload, but on the
    ''' caller's open connection with no transaction. Passing no parameters deletes every row.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Try

            Dim strSQL As String
            Dim aListOfFields As New List(Of String)
            Dim pParam As SqlParameter

            ' Build query...

            strSQL = "DELETE FROM [SalesInvoice]"

            ' Names are checked before anything runs, so a bad name stops the delete before any
            ' SQL is sent.
            For Each pParam In aspParams
                If Not pParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                End If

                aListOfFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
            Next

            If aListOfFields.Count > 0 Then
                strSQL += " WHERE " & Join(aListOfFields.ToArray, " AND ")
            End If

            ' Execute Query...

            Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                cmdToExecute.Parameters.AddRange(aspParams)

                cmdToExecute.ExecuteNonQuery()

            End Using

        Catch ex As Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.Delete: Error deleting data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

    ''' <summary>
    ''' The delete runs inside stTransaction, so it becomes permanent only when the caller commits
    ''' and disappears if the caller rolls back. stTransaction must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSalesInvoiceID As Int32)

        Try

            Dim strSQL As String

            strSQL = "DELETE FROM [SalesInvoice] WHERE [SalesInvoiceID] = @SalesInvoiceID"

            ' Execute Query...

            Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                cmdToExecute.Parameters.AddWithValue("@SalesInvoiceID", intSalesInvoiceID)

                cmdToExecute.ExecuteNonQuery()

            End Using

        Catch ex As Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.Delete: Error deleting data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

    ''' <summary>
    ''' The transactional form of the parameter delete. An empty array still deletes every row, but
    ''' only within the caller's transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Try

            Dim strSQL As String
            Dim aListOfFields As New List(Of String)
            Dim pParam As SqlParameter

            ' Build query...

            strSQL = "DELETE FROM [SalesInvoice]"

            For Each pParam In aspParams
                If Not pParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                End If

                aListOfFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
            Next

            If aListOfFields.Count > 0 Then
                strSQL += " WHERE " & Join(aListOfFields.ToArray, " AND ")
            End If

            ' Execute Query...

            Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                ' The parameters are added after the SQL text is complete, so each @name in the
                ' WHERE clause has its value attached before execution.
                cmdToExecute.Parameters.AddRange(aspParams)

                cmdToExecute.ExecuteNonQuery()

            End Using

        Catch ex As Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbSMSalesInvoice.Delete: Error deleting data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try
    End Sub

#End Region

#Region " Typed DataTable "


    Partial Friend Class clsDtSMSalesInvoice
        Inherits TypedTableBase(Of clsDrSMSalesInvoice)

        ''' <summary>
        ''' One DataColumn field per SalesInvoice column, in the same order as the SELECT lists
        ''' above. Each field is exposed through the read-only ...Column property of the same name.
        ''' </summary>
        Private m_dcSalesInvoiceID As DataColumn
        Private m_dcName As DataColumn
        Private m_dcDescription As DataColumn
        Private m_dcSalesInvoiceTypeID As DataColumn
        Private m_dcInvoiceDate As DataColumn
        Private m_dcStatusID As DataColumn
        Private m_dcCustomerID As DataColumn
        Private m_dcCustomerBillingAddressID As DataColumn
        Private m_dcCustomerReference As DataColumn
        Private m_dcOrderCategory As DataColumn
        Private m_dcCurrencyID As DataColumn
        Private m_dcExchangeRateDate As DataColumn
        Private m_dcExchangeRate As DataColumn
        Private m_dcPaymentTermsID As DataColumn
        Private m_dcPaymentDueBy As DataColumn
        Private m_dcTaxCodeID As DataColumn
        Private m_dcContractID As DataColumn
        Private m_dcNotes As DataColumn
        Private m_dcExported As DataColumn
        Private m_dcExportedBy As DataColumn
        Private m_dcExportedOn As DataColumn
        Private m_dcCreatedBy As DataColumn
        Private m_dcCreatedOn As DataColumn
        Private m_dcUpdatedBy As DataColumn
        Private m_dcUpdatedOn As DataColumn
        Private m_dcVersion As DataColumn
        Private m_dcPaymentReceived As DataColumn
        Private m_dcPaymentReceivedBy As DataColumn
        Private m_dcPaymentReceivedOn As DataColumn

        ''' <summary>
        ''' Names the table SalesInvoice, the same name the Fill methods pass to the adapter.
        ''' InitClass runs between BeginInit and EndInit as a single initialisation.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "SalesInvoice"
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from an existing table; columns and rows are not copied
        ''' here. The table passed in must belong to a DataSet, because its DataSet's settings are
        ''' read.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName

            ' CaseSensitive, Locale and Namespace are copied only when the source table overrides
            ' its DataSet's value. A value merely inherited from the DataSet is therefore not
            ' fixed on the new table.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If

            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If

            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If

            ' Prefix and MinimumCapacity are copied whatever their values.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Serialization constructor. The base class restores the table from info, and InitVars
        ''' runs afterwards.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

        ''' <summary>
        ''' Each Column property returns its field as is, without a lookup by name.
        ''' </summary>
        Public ReadOnly Property SalesInvoiceIDColumn() As DataColumn
            Get
                Return Me.m_dcSalesInvoiceID
            End Get
        End Property

        Public ReadOnly Property NameColumn() As DataColumn
            Get
                Return Me.m_dcName
            End Get
        End Property

        Public ReadOnly Property DescriptionColumn() As DataColumn
            Get
                Return Me.m_dcDescription
            End Get
        End Property

        Public ReadOnly Property SalesInvoiceTypeIDColumn() As DataColumn
            Get
                Return Me.m_dcSalesInvoiceTypeID
            End Get
        End Property

        Public ReadOnly Property InvoiceDateColumn() As DataColumn
            Get
                Return Me.m_dcInvoiceDate
            End Get
        End Property

        Public ReadOnly Property StatusIDColumn() As DataColumn
            Get
                Return Me.m_dcStatusID
            End Get
        End Property

        Public ReadOnly Property CustomerIDColumn() As DataColumn
            Get
                Return Me.m_dcCustomerID
            End Get
        End Property

        Public ReadOnly Property CustomerBillingAddressIDColumn() As DataColumn
            Get
                Return Me.m_dcCustomerBillingAddressID
            End Get
        End Property

        Public ReadOnly Property CustomerReferenceColumn() As DataColumn
            Get
                Return Me.m_dcCustomerReference
            End Get
        End Property

        Public ReadOnly Property OrderCategoryColumn() As DataColumn
            Get
                Return Me.m_dcOrderCategory
            End Get
        End Property

        Public ReadOnly Property CurrencyIDColumn() As DataColumn
            Get
                Return Me.m_dcCurrencyID
            End Get
        End Property

        Public ReadOnly Property ExchangeRateDateColumn() As DataColumn
            Get
                Return Me.m_dcExchangeRateDate
            End Get
        End Property

        Public ReadOnly Property ExchangeRateColumn() As DataColumn
            Get
                Return Me.m_dcExchangeRate
            End Get
        End Property

        Public ReadOnly Property PaymentTermsIDColumn() As DataColumn
            Get
                Return Me.m_dcPaymentTermsID
            End Get
        End Property

        Public ReadOnly Property PaymentDueByColumn() As DataColumn
            Get
                Return Me.m_dcPaymentDueBy
            End Get
        End Property

        Public ReadOnly Property TaxCodeIDColumn() As DataColumn
            Get
                Return Me.m_dcTaxCodeID
            End Get
        End Property

        Public ReadOnly Property ContractIDColumn() As DataColumn
            Get
                Return Me.m_dcContractID
            End Get
        End Property

        Public ReadOnly Property NotesColumn() As DataColumn
            Get
                Return Me.m_dcNotes
            End Get
        End Property

        Public ReadOnly Property ExportedColumn() As DataColumn
            Get
                Return Me.m_dcExported
            End Get
        End Property

        Public ReadOnly Property ExportedByColumn() As DataColumn
            Get
                Return Me.m_dcExportedBy
            End Get
        End Property

        Public ReadOnly Property ExportedOnColumn() As DataColumn
            Get
                Return Me.m_dcExportedOn
            End Get
        End Property

        Public ReadOnly Property CreatedByColumn() As DataColumn
            Get
                Return Me.m_dcCreatedBy
            End Get
        End Property

        Public ReadOnly Property CreatedOnColumn() As DataColumn
            Get
                Return Me.m_dcCreatedOn
            End Get
        End Property

        Public ReadOnly Property UpdatedByColumn() As DataColumn
            Get
                Return Me.m_dcUpdatedBy
            End Get
        End Property

        Public ReadOnly Property UpdatedOnColumn() As DataColumn
            Get
                Return Me.m_dcUpdatedOn
            End Get
        End Property

        Public ReadOnly Property VersionColumn() As DataColumn
            Get
                Return Me.m_dcVersion
            End Get
        End Property

        Public ReadOnly Property PaymentReceivedColumn() As DataColumn
            Get
                Return Me.m_dcPaymentReceived
            End Get
        End Property

        Public ReadOnly Property PaymentReceivedByColumn() As DataColumn
            Get
                Return Me.m_dcPaymentReceivedBy
            End Get
        End Property

        Public ReadOnly Property PaymentReceivedOnColumn() As DataColumn
            Get
                Return Me.m_dcPaymentReceivedOn
            End Get
        End Property

        ''' <summary>
        ''' Returns the row at a zero-based position in Rows, cast to the typed row class. An index
        ''' outside Rows throws, and a row of another type fails the CType cast.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrSMSalesInvoice
            Get
                Return CType(Me.Rows(index), clsDrSMSalesInvoice)
            End Get
        End Property

        ''' <summary>
        ''' The three row events share SalesInvoiceRowChangeEventHandler, so one handler signature
        ''' serves changing, changed and deleting.
        ''' </summary>
        Public Event SalesInvoiceRowChanging As SalesInvoiceRowChangeEventHandler

        Public Event SalesInvoiceRowChanged As SalesInvoiceRowChangeEventHandler

        Public Event SalesInvoiceRowDeleting As SalesInvoiceRowChangeEventHandler

        ''' <summary>
        ''' Returns the number of rows currently in Rows, including rows marked deleted but not yet
        ''' accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

    End Class

#End Region

#End Region

#Region " Unique Methods "

    ''' <summary>
    ''' Gets a data table containing all the UnPaid Invoices in BrivoRix 
    ''' </summary>
    ''' <remarks></remarks>
    Friend Shared Function GetUnPaidSaleInvoices() As DataTable

        ' to_return is assigned only inside the Try block. Any failure rethrows, so the Return is
        ' reached only after a successful fill.
        Dim to_return As DataTable

        Try

            Dim strSQL As String
            Dim aListOfFields As New List(Of String)

            ' Build query...

            strSQL = "SELECT [SalesInvoice].[SalesInvoiceID], [SalesInvoice].[Name]"
            strSQL += " FROM [SalesInvoice]"
            ' Selects only SalesInvoiceID and Name, from rows whose PaymentReceived is 0 and whose
            ' StatusID is not 3.
            strSQL += " WHERE [SalesInvoice].[PaymentReceived] =0 AND [SalesInvoice].StatusID <> 3 "

            ' Expose data...

            Using myConnection As New SqlConnection(g_strConnectionStringBrivoRix)

                ' Uses its own connection from the shared connection string, so the query sees
                ' only committed data from other transactions and ignores any caller transaction.
                myConnection.Open()

                Using cmdToExecute As New SqlCommand(strSQL, myConnection)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        ' A new table is built on every call, so callers never share or accumulate
                        ' rows between calls.
                        to_return = New DataTable("SalesInvoice")

                        daAdapter.Fill(to_return)

                    End Using

                End Using

                myConnection.Close()

            End Using

        Catch ex As Exception

            ' This handler has no thread-abort case, so every exception type, including a thread
            ' abort, is wrapped in an ApplicationException here.
            Throw New ApplicationException("clsDbSMSalesInvoice.GetUnPaidSaleInvoices: Error retrieving data from table ""SalesInvoice"": " & ex.Message, ex)

        End Try

        Return to_return
    End Function

#End Region

End Class
