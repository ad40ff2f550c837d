' Reads, deletes and models rows of the Supplier table through ADO.NET. Fill loads the row for one
' SupplierID into a caller's DataSet inside the caller's transaction. The Delete overloads remove
' rows either by ID or by a WHERE clause built from SqlParameter names, and each kind comes in
' three forms: one opens its own connection from g_strConnectionStringBrivoRix, one uses a
' caller's open connection, and one uses a caller's connection and transaction. GetSuppliers and
' GetSupplierByName join suppliers to an address and a primary contact and return a new DataTable.
' The nested clsDtSMSupplier is a typed DataTable whose AddSupplierRow takes values in the same
' 31-column order as the Fill query, and every database method here rethrows failures as
' ApplicationException with the original error kept as InnerException.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbSMSupplier

  ''' <summary>
  ''' Loads the Supplier rows whose SupplierID equals intSupplierID into the DataTable named
  ''' "Supplier" in dsDataSet, reading through the caller's connection and transaction. scConnection
  ''' must be the connection that stTransaction was started on; if not, SqlCommand throws at
  ''' execution, and that error surfaces here as ApplicationException. Nothing is committed or
  ''' closed here.
  ''' </summary>
  Friend Shared Sub Fill _
  ( _
    ByVal dsDataSet As DataSet, _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal intSupplierID As Integer _
  )
    Try

      ' Create an SQL command
      Const cstrSQL As String = "SELECT" & _
        " [SupplierID]" & _
        ", [Name]" & _
        ", [SupplierTypeID]" & _
        ", [CurrencyID]" & _
        ", [ExternalReference]" & _
        ", [TaxCodeID]" & _
        ", [CreatedBy]" & _
        ", [CreatedOn]" & _
        ", [UpdatedBy]" & _
        ", [UpdatedOn]" & _
        ", [System]" & _
        ", [SystemKey]" & _
        ", [Version]" & _
        ", [PaymentTermsID]" & _
        ", [IsMill]" & _
        ", [IsTransport]" & _
        ", [EDIFileFormat]" & _
        ", [EDIReference]" & _
        ", [EDIEMail]" & _
        ", [EDISubjectHeaderSuffix]" & _
        ", [RollRefReference]" & _
        ", [RollRefEDIEmail]" & _
        ", [RollReferenceInterface]" & _
        ", [POEDIReference]" & _
        ", [POEDIEmail]" & _
        ", [POEDIInterfaceOut]" & _
        ", [POEDIInterfaceIn]" & _
        ", [POEDIReferenceReturn]" & _
        ", [POEDIEmailReturn]" & _
        ", [FacilityID]" & _
        ", [IsEstimateSupplier]" & _
        " FROM [Supplier]" & _
        " WHERE [SupplierID] = @SupplierID"

      ' Using disposes only the command and the adapter; the connection and transaction remain the
      ' caller's to commit, roll back and close.
      Using scmdCommand As New SqlCommand(cstrSQL, scConnection, stTransaction)
        ' AddWithValue infers an Int parameter from the Integer argument, and the ID travels as a
        ' parameter value rather than as text spliced into the SQL.
        scmdCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

        ' Create a data adapter
        Using sdaAdapter As New SqlDataAdapter(scmdCommand)

          ' Fill the dataset
          sdaAdapter.Fill(dsDataSet, "Supplier")

        End Using

      End Using

    Catch ex As System.Threading.ThreadAbortException
      ' ThreadAbortException is rethrown unchanged so that it is not wrapped the way other errors
      ' are.
      Throw
    Catch ex As Exception
      ' Any other failure becomes an ApplicationException whose message names the method and table
      ' and whose InnerException keeps the original error, for example a SqlException from a
      ' timeout.
      Throw New ApplicationException("clsDbSMSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
    End Try

  End Sub

  ''' <summary>
  ''' Opens its own connection, so the delete commits on its own and cannot join a caller's
  ''' transaction. Deleting an ID that has no row is not an error: ExecuteNonQuery affects zero
  ''' rows, and its row count is discarded.
  ''' </summary>
  Friend Shared Sub Delete(ByVal intSupplierID As Integer)
    Try
      Const cstrSQL As String = "DELETE FROM [Supplier]" & _
        " WHERE [SupplierID] = @SupplierID"

      ' Create the connection
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
        scConnection.Open()

        ' Create the command
        Using scmdCommand As New SqlCommand(cstrSQL, scConnection)
          scmdCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

          ' Execute the SQL
          scmdCommand.ExecuteNonQuery()
        End Using

        ' Close is explicit, but the enclosing Using still disposes the connection when
        ' ExecuteNonQuery throws and Close is skipped.
        scConnection.Close()
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbSMSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
    End Try

  End Sub

  Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
    Try
      ' Build the SQL
      Dim strSQLWhere As String
      Dim strSQL As String
      Dim splParam As SqlParameter
      Dim lstrParams As New List(Of String)

      strSQL = "DELETE FROM [Supplier]"

      ' Create the connection
      Using scConnection As New SqlConnection(g_strConnectionStringBrivoRix)
        ' The connection is opened before the names are checked, so a rejected name throws with
        ' the connection open; the Using block still disposes it.
        scConnection.Open()

        ' Create the command
        For Each splParam In aspParams
          ' The same name serves as both column and placeholder, so a name without the leading '@'
          ' is rejected before any SQL runs.
          If Not splParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & splParam.ParameterName)
          ' Trim removes leading and trailing '@' characters. The result is placed in brackets as
          ' a column name, so each parameter name must be an actual Supplier column.
          lstrParams.Add("[" & splParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & splParam.ParameterName)
        Next

        ' With an empty aspParams the WHERE clause is left out and the statement deletes every row
        ' in Supplier, so callers limit the delete by passing at least one parameter.
        If lstrParams.Count > 0 Then
          ' Join here is the VB Strings.Join, putting " AND " between the equality terms.
          strSQLWhere = Join(lstrParams.ToArray, " AND ")
          strSQL &= " WHERE " & strSQLWhere
        End If

        Using scmdCommand As New SqlCommand(strSQL, scConnection)
          ' AddRange adds the caller's own SqlParameter objects, so none of them may already sit
          ' in another command's parameter collection, or SqlClient throws.
          scmdCommand.Parameters.AddRange(aspParams)

          ' Execute the SQL
          scmdCommand.ExecuteNonQuery()
        End Using

        scConnection.Close()
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbSMSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
    End Try

  End Sub

  ''' <summary>
  ''' Runs on a connection the caller has already opened and keeps open; it is neither opened nor
  ''' closed here. No transaction is attached, so this overload fails if the connection has a
  ''' pending local transaction; the overload that takes a SqlTransaction covers that case.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intSupplierID As Integer)
    Try
      Const cstrSQL As String = "DELETE FROM [Supplier]" & _
        " WHERE [SupplierID] = @SupplierID"

      ' Create the command
      Using scmdCommand As New SqlCommand(cstrSQL, scConnection)
        scmdCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

        ' Execute the SQL
        scmdCommand.ExecuteNonQuery()
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbSMSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
    End Try

  End Sub

  ''' <summary>
  ''' Builds the WHERE clause the same way as the self-connecting ParamArray overload, but on the
  ''' caller's open connection. The names are checked before the command exists, so a bad name
  ''' throws without touching the database.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    Try
      ' Build the SQL
      Dim strSQLWhere As String
      Dim strSQL As String
      Dim splParam As SqlParameter
      Dim lstrParams As New List(Of String)

      strSQL = "DELETE FROM [Supplier]"

      ' Create the command
      For Each splParam In aspParams
        If Not splParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & splParam.ParameterName)
        lstrParams.Add("[" & splParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & splParam.ParameterName)
      Next

      ' As in the other ParamArray overloads, an empty aspParams removes all Supplier rows.
      If lstrParams.Count > 0 Then
        strSQLWhere = Join(lstrParams.ToArray, " AND ")
        strSQL &= " WHERE " & strSQLWhere
      End If

      Using scmdCommand As New SqlCommand(strSQL, scConnection)
        scmdCommand.Parameters.AddRange(aspParams)

        ' Execute the SQL
        scmdCommand.ExecuteNonQuery()
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbSMSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Deletes by ID inside the caller's transaction, so the delete is undone if the caller rolls
  ''' back; scConnection must be the connection stTransaction belongs to.
  ''' </summary>
  Friend Shared Sub Delete _
  ( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal intSupplierID As Integer _
  )
    Try
      Const cstrSQL As String = "DELETE FROM [Supplier]" & _
        " WHERE [SupplierID] = @SupplierID"

      ' Create the command
      Using scmdCommand As New SqlCommand(cstrSQL, scConnection, stTransaction)
        scmdCommand.Parameters.AddWithValue("@SupplierID", intSupplierID)

        ' Execute the SQL
        scmdCommand.ExecuteNonQuery()
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbSMSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
    End Try

  End Sub

  ''' <summary>
  ''' Transactional form of the delete built from parameter names: columns map from names by the
  ''' same rule, and nothing is committed here.
  ''' </summary>
  Friend Shared Sub Delete _
  ( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal ParamArray aspParams() As SqlParameter _
  )
    Try
      ' Build the SQL
      Dim strSQLWhere As String
      Dim strSQL As String
      Dim splParam As SqlParameter
      Dim lstrParams As New List(Of String)

      strSQL = "DELETE FROM [Supplier]"

      ' Create the command
      For Each splParam In aspParams
        ' The check runs inside Try, so callers get it wrapped: the message reads
        ' clsDbSMSupplier.Delete: Error deleting data from table "Supplier": Parameter name
        ' missing leading '@'. followed by the name.
        If Not splParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & splParam.ParameterName)
        lstrParams.Add("[" & splParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & splParam.ParameterName)
      Next

      If lstrParams.Count > 0 Then
        strSQLWhere = Join(lstrParams.ToArray, " AND ")
        strSQL &= " WHERE " & strSQLWhere
      End If

      Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scmdCommand.Parameters.AddRange(aspParams)

        ' Execute the SQL
        scmdCommand.ExecuteNonQuery()
      End Using

    Catch ex As System.Threading.ThreadAbortException
      Throw
    Catch ex As Exception
      Throw New ApplicationException("clsDbSMSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
    End Try

  End Sub

#Region "Additional Code"
  ''' <summary>
  ''' Returns all suppliers with an address and a primary contact in a new DataTable named Supplier.
  ''' It holds the 14 columns selected below (Name, seven Contact fields, six Address fields), not
  ''' the clsDtSMSupplier layout.
  ''' </summary>
  Friend Shared Function GetSuppliers() As DataTable
    Try
      Dim strSQL As String
      Dim lstrParams As New List(Of String)

      strSQL = "SELECT [Supplier].[Name], [Contact].[FirstName], [Contact].[Surname], [Contact].[CompanyNumber], [Contact].[HomeNumber], [Contact].[MobileNumber], [Contact].[Fax], [Contact].[Email1]"
      strSQL &= " ,[Address].[Line1], [Address].[Line2], [Address].[Line3], [Address].[Line4], [Address].[Postcode], [Address].[Country]"

      strSQL &= " FROM [Supplier]"
      ' LEFT JOIN keeps suppliers without a matching address, and their address and contact
      ' columns come back as DBNull. AddressSourceTypeID=3 sits in the ON clause, so it narrows
      ' which addresses join rather than dropping suppliers. A supplier with two matching
      ' addresses appears once per address.
      strSQL &= " LEFT JOIN [Address] ON [Address].[SourceKey] = [Supplier].[SupplierID] AND [Address].[AddressSourceTypeID]=3"
      ' Contact joins through the address, so a supplier with no matching address also gets no
      ' contact columns. PrimaryContact=1 limits the join to contacts flagged primary, and an
      ' address with two such contacts doubles its row.
      strSQL &= " LEFT JOIN [Contact] ON [Contact].[AddressID] = [Address].[AddressID]  AND [Contact].[PrimaryContact]=1"

      ' Create the connection
      Using connBrivoRix As New SqlConnection(g_strConnectionStringBrivoRix)
        connBrivoRix.Open()

        ' Create the command
        Using cmdSelect As New SqlCommand(strSQL, connBrivoRix)

          ' Create the adapter
          Using adptBrivoRix As New SqlDataAdapter(cmdSelect)
            ' Assigning to the function name sets the return value; the table is created only
            ' after Open succeeds, so any failure throws instead of returning a partial table.
            GetSuppliers = New DataTable("Supplier")

            adptBrivoRix.Fill(GetSuppliers)

          End Using

        End Using

        connBrivoRix.Close()
      End Using

    Catch ex As Exception
      ' Errors here, a failed Open included, surface as ApplicationException with the original
      ' kept as InnerException.
      Throw New ApplicationException("clsDbSMSupplier.GetSuppliers: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
    End Try

  End Function
  ''' <summary>
  ''' Uses the same joins and columns as GetSuppliers, filtered to suppliers whose Name equals
  ''' strName. The comparison follows the database collation, so whether case matters depends on it.
  ''' No match gives an empty table, and duplicate names or multiple join matches give several rows.
  ''' </summary>
  Friend Shared Function GetSupplierByName(ByVal strName As String) As DataTable
    Try
      Dim strSQL As String
      Dim lstrParams As New List(Of String)

      strSQL = "SELECT [Supplier].[Name], [Contact].[FirstName], [Contact].[Surname], [Contact].[CompanyNumber], [Contact].[HomeNumber], [Contact].[MobileNumber], [Contact].[Fax], [Contact].[Email1]"
      strSQL &= " ,[Address].[Line1], [Address].[Line2], [Address].[Line3], [Address].[Line4], [Address].[Postcode], [Address].[Country]"

      strSQL &= " FROM [Supplier]"
      strSQL &= " LEFT JOIN [Address] ON [Address].[SourceKey] = [Supplier].[SupplierID] AND [Address].[AddressSourceTypeID]=3"
      strSQL &= " LEFT JOIN [Contact] ON [Contact].[AddressID] = [Address].[AddressID]  AND [Contact].[PrimaryContact]=1"

      strSQL &= " WHERE [Supplier].[Name]=@Name"

      ' Create the connection
      Using connBrivoRix As New SqlConnection(g_strConnectionStringBrivoRix)
        connBrivoRix.Open()

        ' Create the command
        Using cmdSelect As New SqlCommand(strSQL, connBrivoRix)

          ' A Nothing strName leaves the parameter without a value, which SqlClient reports at
          ' execution as a parameter that was not supplied, so callers pass a non-null name.
          cmdSelect.Parameters.Add(New SqlParameter("@Name", strName))

          ' Create the adapter
          Using adptBrivoRix As New SqlDataAdapter(cmdSelect)
            GetSupplierByName = New DataTable("Supplier")

            adptBrivoRix.Fill(GetSupplierByName)

          End Using

        End Using

        connBrivoRix.Close()
      End Using

    Catch ex As Exception
      Throw New ApplicationException("clsDbSMSupplier.GetSupplierByName: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
    End Try
  End Function
#End Region

  Partial Friend Class clsDtSMSupplier
    Inherits TypedTableBase(Of clsDrSMSupplier)

    ''' <summary>
    ''' DataColumn references returned by the matching read-only ...Column properties, so callers
    ''' can reach columns without looking them up by name.
    ''' </summary>
    Private m_dcSupplierID As DataColumn
    Private m_dcName As DataColumn
    Private m_dcSupplierTypeID As DataColumn
    Private m_dcCurrencyID As DataColumn
    Private m_dcExternalReference As DataColumn
    Private m_dcTaxCodeID As DataColumn
    Private m_dcCreatedBy As DataColumn
    Private m_dcCreatedOn As DataColumn
    Private m_dcUpdatedBy As DataColumn
    Private m_dcUpdatedOn As DataColumn
    Private m_dcSystem As DataColumn
    Private m_dcSystemKey As DataColumn
    Private m_dcVersion As DataColumn

    Private m_dcPaymentTermsID As DataColumn
    Private m_dcIsMill As DataColumn
    Private m_dcIsTransport As DataColumn

    Private m_dcEDIFileFormat As DataColumn
    Private m_dcEDIReference As DataColumn
    Private m_dcEDIEMail As DataColumn
    Private m_dcEDISubjectHeaderSuffix As DataColumn

    Private m_dcRollRefReference As DataColumn
    Private m_dcRollRefEDIEmail As DataColumn
    Private m_dcRollReferenceInterface As DataColumn
    Private m_dcPOEDIReference As DataColumn
    Private m_dcPOEDIEmail As DataColumn
    Private m_dcPOEDIInterfaceOut As DataColumn
    Private m_dcPOEDIInterfaceIn As DataColumn
    Private m_dcPOEDIReferenceReturn As DataColumn
    Private m_dcPOEDIEmailReturn As DataColumn

    Private m_dcFacilityID As DataColumn

    Private m_dcIsEstimateSupplier As DataColumn


    ''' <summary>
    ''' Names the table Supplier, the same name Fill uses, and runs InitClass between BeginInit and
    ''' EndInit so its setup is applied as one initialization.
    ''' </summary>
    Public Sub New()
      MyBase.New()
      Me.TableName = "Supplier"
      Me.BeginInit()
      Me.InitClass()
      Me.EndInit()
    End Sub

    ''' <summary>
    ''' Builds an empty typed table from an existing untyped one. CaseSensitive, Locale and
    ''' Namespace are copied only where the source overrides its DataSet's setting, and are
    ''' otherwise left to be inherited. table.DataSet is read without a check, so the source must
    ''' belong to a DataSet. No rows or columns are copied here.
    ''' </summary>
    Friend Sub New(ByVal table As DataTable)
      MyBase.New()
      Me.TableName = table.TableName
      If table.CaseSensitive <> table.DataSet.CaseSensitive Then Me.CaseSensitive = table.CaseSensitive
      ' Locales are compared by name through ToString, so en-GB against en-US counts as a
      ' difference and is copied.
      If table.Locale.ToString <> table.DataSet.Locale.ToString Then Me.Locale = table.Locale
      If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
      Me.Prefix = table.Prefix
      Me.MinimumCapacity = table.MinimumCapacity
    End Sub

    ''' <summary>
    ''' Deserialization constructor: the base restores schema and data from info, then InitVars
    ''' runs, the same step Clone takes after its base copy.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
      Me.InitVars()
    End Sub

#Region " Strongly-typed class properties "
    ''' <summary>
    ''' Each accessor returns its stored field as it stands, so it yields Nothing until that field
    ''' has been assigned.
    ''' </summary>
    Public ReadOnly Property SupplierIDColumn() As DataColumn
      Get
        Return Me.m_dcSupplierID
      End Get
    End Property
    Public ReadOnly Property NameColumn() As DataColumn
      Get
        Return Me.m_dcName
      End Get
    End Property
    Public ReadOnly Property SupplierTypeIDColumn() As DataColumn
      Get
        Return Me.m_dcSupplierTypeID
      End Get
    End Property
    Public ReadOnly Property CurrencyIDColumn() As DataColumn
      Get
        Return Me.m_dcCurrencyID
      End Get
    End Property
    Public ReadOnly Property ExternalReferenceColumn() As DataColumn
      Get
        Return Me.m_dcExternalReference
      End Get
    End Property
    Public ReadOnly Property TaxCodeIDColumn() As DataColumn
      Get
        Return Me.m_dcTaxCodeID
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
    Public ReadOnly Property SystemColumn() As DataColumn
      Get
        Return Me.m_dcSystem
      End Get
    End Property
    Public ReadOnly Property SystemKeyColumn() As DataColumn
      Get
        Return Me.m_dcSystemKey
      End Get
    End Property
    Public ReadOnly Property VersionColumn() As DataColumn
      Get
        Return Me.m_dcVersion
      End Get
    End Property
    Public ReadOnly Property PaymentTermsIDColumn() As DataColumn
      Get
        Return Me.m_dcPaymentTermsID
      End Get
    End Property
    Public ReadOnly Property IsMillColumn() As DataColumn
      Get
        Return Me.m_dcIsMill
      End Get
    End Property
    Public ReadOnly Property IsTransportColumn() As DataColumn
      Get
        Return Me.m_dcIsTransport
      End Get
    End Property
    Public ReadOnly Property EDIFileFormatColumn() As DataColumn
      Get
        Return Me.m_dcEDIFileFormat
      End Get
    End Property
    Public ReadOnly Property EDIReferenceColumn() As DataColumn
      Get
        Return Me.m_dcEDIReference
      End Get
    End Property
    Public ReadOnly Property EDIEMailColumn() As DataColumn
      Get
        Return Me.m_dcEDIEMail
      End Get
    End Property
    Public ReadOnly Property EDISubjectHeaderSuffixColumn() As DataColumn
      Get
        Return Me.m_dcEDISubjectHeaderSuffix
      End Get
    End Property
    Public ReadOnly Property RollRefReferenceColumn() As DataColumn
      Get
        Return Me.m_dcRollRefReference
      End Get
    End Property
    Public ReadOnly Property RollRefEDIEmailColumn() As DataColumn
      Get
        Return Me.m_dcRollRefEDIEmail
      End Get
    End Property
    Public ReadOnly Property RollReferenceInterfaceColumn() As DataColumn
      Get
        Return Me.m_dcRollReferenceInterface
      End Get
    End Property
    Public ReadOnly Property POEDIReferenceColumn() As DataColumn
      Get
        Return Me.m_dcPOEDIReference
      End Get
    End Property
    Public ReadOnly Property POEDIEmailColumn() As DataColumn
      Get
        Return Me.m_dcPOEDIEmail
      End Get
    End Property
    Public ReadOnly Property POEDIInterfaceOutColumn() As DataColumn
      Get
        Return Me.m_dcPOEDIInterfaceOut
      End Get
    End Property
    Public ReadOnly Property POEDIInterfaceInColumn() As DataColumn
      Get
        Return Me.m_dcPOEDIInterfaceIn
      End Get
    End Property
    Public ReadOnly Property POEDIReferenceReturnColumn() As DataColumn
      Get
        Return Me.m_dcPOEDIReferenceReturn
      End Get
    End Property
    Public ReadOnly Property POEDIEmailReturnColumn() As DataColumn
      Get
        Return Me.m_dcPOEDIEmailReturn
      End Get
    End Property
    Public ReadOnly Property FacilityIDColumn() As DataColumn
      Get
        Return Me.m_dcFacilityID
      End Get
    End Property
    Public ReadOnly Property IsEstimateSupplierColumn() As DataColumn
      Get
        Return Me.m_dcIsEstimateSupplier
      End Get
    End Property
    ''' <summary>
    ''' Count reports Rows.Count, which still includes rows marked Deleted until AcceptChanges
    ''' removes them.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
      Get
        Return Me.Rows.Count
      End Get
    End Property

    ''' <summary>
    ''' Casts Rows(index) to the typed row. An index outside 0 to Count-1 throws
    ''' IndexOutOfRangeException from the row collection, and a row that is not a clsDrSMSupplier
    ''' throws InvalidCastException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrSMSupplier
      Get
        Return CType(Me.Rows(index), clsDrSMSupplier)
      End Get
    End Property

    Public Event SupplierRowChanging As SupplierRowChangeEventHandler
    Public Event SupplierRowChanged As SupplierRowChangeEventHandler
    Public Event SupplierRowDeleting As SupplierRowChangeEventHandler
    Public Event SupplierRowDeleted As SupplierRowChangeEventHandler
#End Region

#Region " Public methods"
    ''' <summary>
    ''' The row must come from this table's NewRow and must not be added yet; Rows.Add throws for a
    ''' row that already belongs to a table.
    ''' </summary>
    Public Overloads Sub AddSupplierRow _
    ( _
      ByVal row As clsDrSMSupplier _
    )
      Me.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Every column receives a value, so this overload cannot store DBNull: the Integer, DateTime,
    ''' Boolean and Byte parameters always carry one, such as 0 or False.
    ''' </summary>
    Public Overloads Function AddSupplierRow _
    ( _
      ByVal SupplierID As Integer, _
      ByVal Name As String, _
      ByVal SupplierTypeID As Integer, _
      ByVal CurrencyID As Integer, _
      ByVal ExternalReference As String, _
      ByVal TaxCodeID As Integer, _
      ByVal CreatedBy As String, _
      ByVal CreatedOn As DateTime, _
      ByVal UpdatedBy As String, _
      ByVal UpdatedOn As DateTime, _
      ByVal System As Byte, _
      ByVal SystemKey As Byte, _
      ByVal Version As Integer, _
      ByVal PaymentTermsID As Integer, _
      ByVal IsMill As Boolean, _
      ByVal IsTransport As Boolean, _
      ByVal EDIFileFormat As Integer, _
      ByVal EDIReference As String, _
      ByVal EDIEMail As String, _
      ByVal EDISubjectHeaderSuffix As String, _
      ByVal RollRefReference As String, _
      ByVal RollRefEDIEmail As String, _
      ByVal RollReferenceInterface As Integer, _
      ByVal POEDIReference As String, _
      ByVal POEDIEmail As String, _
      ByVal POEDIInterfaceOut As Integer, _
      ByVal POEDIInterfaceIn As Integer, _
      ByVal POEDIReferenceReturn As String, _
      ByVal POEDIEmailReturn As String, _
      ByVal FacilityID As Integer, _
      ByVal IsEstimateSupplier As Boolean _
    ) As clsDrSMSupplier
      Dim rowSupplier As clsDrSMSupplier = CType(Me.NewRow, clsDrSMSupplier)
      ' Values are assigned by position, so the array order must follow the table's column order:
      ' SupplierID goes to column 0, Name to column 1, and IsEstimateSupplier to column 30 of 31.
      Dim columnValuesArray() As Object = New Object() {SupplierID, Name, SupplierTypeID, CurrencyID, ExternalReference, TaxCodeID, CreatedBy, CreatedOn, UpdatedBy, UpdatedOn, System, SystemKey, Version, PaymentTermsID, IsMill, IsTransport, EDIFileFormat, EDIReference, EDIEMail, EDISubjectHeaderSuffix, RollRefReference, RollRefEDIEmail, RollReferenceInterface, POEDIReference, POEDIEmail, POEDIInterfaceOut, POEDIInterfaceIn, POEDIReferenceReturn, POEDIEmailReturn, FacilityID, IsEstimateSupplier}
      ' Setting ItemArray converts each value to its column's type, while constraint checks such
      ' as a primary key happen when Rows.Add runs.
      rowSupplier.ItemArray = columnValuesArray
      Me.Rows.Add(rowSupplier)
      Return rowSupplier
    End Function


    ''' <summary>
    ''' MyBase.Clone creates the copy through CreateInstance, which is why the cast to
    ''' clsDtSMSupplier succeeds. InitVars then runs on the copy, which has the schema but no rows.
    ''' </summary>
    Public Overrides Function Clone() As DataTable
      Dim cln As clsDtSMSupplier = CType(MyBase.Clone, clsDtSMSupplier)
      cln.InitVars()
      Return cln
    End Function

    ''' <summary>
    ''' This override makes DataTable.Clone and Copy produce a clsDtSMSupplier instead of a plain
    ''' DataTable.
    ''' </summary>
    Protected Overrides Function CreateInstance() As DataTable
      Return New clsDtSMSupplier()
    End Function

#End Region

  End Class

End Class
