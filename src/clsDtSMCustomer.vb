' Defines the typed DataTable for customers, whose seventeen columns are created in InitClass and
' cached in private fields. Those fields are read by the column properties and by clsDrSMCustomer.
' The public constructor builds the schema between BeginInit and EndInit. The serialization
' constructor and Clone instead bind to already existing columns by name through InitVars, so
' InitClass and InitVars must stay in step. Rows are created as clsDrSMCustomer through
' NewRowFromBuilder, which lets the overridden change notifications cast each row and raise typed
' events after the standard DataTable ones.
Partial Friend Class clsDbSMCustomer

Friend Class clsDtSMCustomer

  Inherits TypedTableBase(Of clsDrSMCustomer)

#Region "Private Members"

  ''' <summary>
  ''' Cached column references. Each is Nothing until InitClass or InitVars has run.
  ''' </summary>
  Private m_dcCustomerID As DataColumn
  Private m_dcName As DataColumn
  Private m_dcCustomerTypeID As DataColumn
  Private m_dcUpdatedOn As DataColumn
  Private m_dcUpdatedBy As DataColumn
  Private m_dcCreatedOn As DataColumn
  Private m_dcCreatedBy As DataColumn
  Private m_dcVersion As DataColumn
  Private m_dcSystem As DataColumn
  Private m_dcExternalReference As DataColumn
  Private m_dcCurrencyID As DataColumn
  Private m_dcTaxCodeID As DataColumn
  Private m_dcPaymentTermsID As DataColumn
  Private m_dcEDIFileFormat As DataColumn
  Private m_dcEDIReference As DataColumn
  Private m_dcEDIEMail As DataColumn
  Private m_dcEDISubjectHeaderSuffix As DataColumn

#End Region

#Region "Events"

  ''' <summary>
  ''' Raised by the matching On... override after the base DataTable event, with the row already
  ''' cast to clsDrSMCustomer.
  ''' </summary>
  Public Event CustomerRowChanging As CustomerRowChangeEventHandler

  Public Event CustomerRowChanged As CustomerRowChangeEventHandler

  Public Event CustomerRowDeleting As CustomerRowChangeEventHandler

  Public Event CustomerRowDeleted As CustomerRowChangeEventHandler

#End Region

#Region "Delegates"
  ''' <summary>
  ''' Shared handler shape for the four typed row events; the args carry the typed row and its
  ''' DataRowAction.
  ''' </summary>
  Public Delegate Sub CustomerRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtSMCustomerRowChangeEventArgs)
#End Region

#Region "Constructors"

  ''' <summary>
  ''' Builds an empty table named "Customer" with the full column schema. BeginInit and EndInit
  ''' bracket the column setup.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    Me.TableName = "Customer"


    BeginInit()
    InitClass()
    EndInit()
  End Sub

  ''' <summary>
  ''' Copies naming and locale settings from an existing table but creates no columns and does not
  ''' call InitVars, so the column fields stay Nothing until InitVars runs against existing columns.
  ''' table.DataSet is dereferenced, so the source table must belong to a DataSet.
  ''' </summary>
  Friend Sub New(ByVal table As DataTable)
    MyBase.New()
    Me.TableName = table.TableName
    ' CaseSensitive, Locale and Namespace are copied only where the source table differs from its
    ' DataSet; the others keep their inherited values.
    If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
      Me.CaseSensitive = (table.CaseSensitive)
    End If
    If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
      Me.Locale = (table.Locale)
    End If
    If (table.Namespace <> table.DataSet.Namespace) Then
      Me.Namespace = table.Namespace
    End If
    Me.Prefix = table.Prefix
    Me.MinimumCapacity = table.MinimumCapacity
  End Sub

  ''' <summary>
  ''' The base constructor restores the columns from the serialized data, and InitVars then binds
  ''' the cached fields to them by name.
  ''' </summary>
  Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
    MyBase.New(info, context)
    InitVars()
  End Sub

#End Region

#Region "Properties"

  Public ReadOnly Property CustomerIDColumn() As DataColumn
    Get
      Return m_dcCustomerID
    End Get
  End Property

  Public ReadOnly Property NameColumn() As DataColumn
    Get
      Return m_dcName
    End Get
  End Property

  Public ReadOnly Property CustomerTypeIDColumn() As DataColumn
    Get
      Return m_dcCustomerTypeID
    End Get
  End Property

  Public ReadOnly Property UpdatedOnColumn() As DataColumn
    Get
      Return m_dcUpdatedOn
    End Get
  End Property

  Public ReadOnly Property UpdatedByColumn() As DataColumn
    Get
      Return m_dcUpdatedBy
    End Get
  End Property

  Public ReadOnly Property CreatedOnColumn() As DataColumn
    Get
      Return m_dcCreatedOn
    End Get
  End Property

  Public ReadOnly Property CreatedByColumn() As DataColumn
    Get
      Return m_dcCreatedBy
    End Get
  End Property

  Public ReadOnly Property VersionColumn() As DataColumn
    Get
      Return m_dcVersion
    End Get
  End Property

  Public ReadOnly Property SystemColumn() As DataColumn
    Get
      Return m_dcSystem
    End Get
  End Property

  Public ReadOnly Property ExternalReferenceColumn() As DataColumn
    Get
      Return m_dcExternalReference
    End Get
  End Property

  Public ReadOnly Property CurrencyIDColumn() As DataColumn
    Get
      Return m_dcCurrencyID
    End Get
  End Property

  Public ReadOnly Property TaxCodeIDColumn() As DataColumn
    Get
      Return m_dcTaxCodeID
    End Get
  End Property

  Public ReadOnly Property PaymentTermsIDColumn() As DataColumn
    Get
      Return m_dcPaymentTermsID
    End Get
  End Property

  Public ReadOnly Property EDIFileFormatColumn() As DataColumn
    Get
      Return m_dcEDIFileFormat
    End Get
  End Property

  Public ReadOnly Property EDIReferenceColumn() As DataColumn
    Get
      Return m_dcEDIReference
    End Get
  End Property

  Public ReadOnly Property EDIEMailColumn() As DataColumn
    Get
      Return m_dcEDIEMail
    End Get
  End Property

  Public ReadOnly Property EDISubjectHeaderSuffixColumn() As DataColumn
    Get
      Return m_dcEDISubjectHeaderSuffix
    End Get
  End Property

  ''' <summary>
  ''' Counts the Rows collection directly, so rows in the Deleted state are included.
  ''' </summary>
  Public ReadOnly Property Count() As Integer
    Get
      Return Me.Rows.Count
    End Get
  End Property

  ''' <summary>
  ''' Indexes Rows by position, so an index outside 0 to Count-1 throws. The cast holds because rows
  ''' are created by NewRowFromBuilder.
  ''' </summary>
  Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrSMCustomer
    Get
      Return CType(Me.Rows.Item(index), clsDrSMCustomer)
    End Get
  End Property

#End Region

#Region "Methods"

  ''' <summary>
  ''' The row must come from this table's NewCustomerRow and must not already be in Rows; otherwise
  ''' Add throws.
  ''' </summary>
  Public Sub AddCustomerRow(ByVal row As clsDrSMCustomer)
    Me.Rows.Add(row)
  End Sub

  ''' <summary>
  ''' Creates, fills and attaches a row in one call, so the row enters change tracking as Added.
  ''' Because every parameter is a non-nullable value or a string, this overload cannot leave a
  ''' value-type column as DBNull.
  ''' </summary>
  Public Function AddCustomerRow(ByVal CustomerID As Integer, ByVal Name As String, ByVal CustomerTypeID As Integer, ByVal UpdatedOn As Date, ByVal UpdatedBy As String, ByVal CreatedOn As Date, ByVal CreatedBy As String, ByVal Version As Integer, ByVal System As Byte, ByVal ExternalReference As String, ByVal CurrencyID As Integer, ByVal TaxCodeID As Integer, ByVal PaymentTermsID As Integer, ByVal EDIFileFormat As Integer, ByVal EDIReference As String, ByVal EDIEMail As String, ByVal EDISubjectHeaderSuffix As String) As clsDrSMCustomer

    Dim rowCustomer As clsDrSMCustomer = CType(Me.NewRow, clsDrSMCustomer)
    ' ItemArray assigns by position, so these 17 values must follow the column order of InitClass.
    ' For example, the ninth value, System, goes into the ninth column, System, typed Byte.
    Dim rowItems() As Object = {CustomerID, Name, CustomerTypeID, UpdatedOn, UpdatedBy, CreatedOn, CreatedBy, Version, System, ExternalReference, CurrencyID, TaxCodeID, PaymentTermsID, EDIFileFormat, EDIReference, EDIEMail, EDISubjectHeaderSuffix}

    rowCustomer.ItemArray = rowItems
    Me.Rows.Add(rowCustomer)
    Return rowCustomer
  End Function

  ''' <summary>
  ''' The base Clone creates the new table through CreateInstance. InitVars then rebinds the cached
  ''' fields by name to the clone's own Columns collection, so the clone's typed properties read its
  ''' columns rather than this table's.
  ''' </summary>
  Public Overrides Function Clone() As DataTable
    Dim dtClone As clsDtSMCustomer = CType(MyBase.Clone(), clsDtSMCustomer)
    dtClone.InitVars()
    Return dtClone
  End Function

  ''' <summary>
  ''' Lets base DataTable operations such as Clone produce this typed class instead of a plain
  ''' DataTable.
  ''' </summary>
  Protected Overrides Function CreateInstance() As DataTable
    Return New clsDtSMCustomer()
  End Function

  ''' <summary>
  ''' Binds by column name; a missing column leaves its field Nothing, and the failure appears later
  ''' when a row accessor uses it.
  ''' </summary>
  Friend Sub InitVars()
    m_dcCustomerID = Me.Columns("CustomerID")
    m_dcName = Me.Columns("Name")
    m_dcCustomerTypeID = Me.Columns("CustomerTypeID")
    m_dcUpdatedOn = Me.Columns("UpdatedOn")
    m_dcUpdatedBy = Me.Columns("UpdatedBy")
    m_dcCreatedOn = Me.Columns("CreatedOn")
    m_dcCreatedBy = Me.Columns("CreatedBy")
    m_dcVersion = Me.Columns("Version")
    m_dcSystem = Me.Columns("System")
    m_dcExternalReference = Me.Columns("ExternalReference")
    m_dcCurrencyID = Me.Columns("CurrencyID")
    m_dcTaxCodeID = Me.Columns("TaxCodeID")
    m_dcPaymentTermsID = Me.Columns("PaymentTermsID")
    m_dcEDIFileFormat = Me.Columns("EDIFileFormat")
    m_dcEDIReference = Me.Columns("EDIReference")
    m_dcEDIEMail = Me.Columns("EDIEMail")
    m_dcEDISubjectHeaderSuffix = Me.Columns("EDISubjectHeaderSuffix")
  End Sub

  ''' <summary>
  ''' The order of the columns here fixes the ItemArray positions that AddCustomerRow relies on.
  ''' Only CustomerID, Name, Version and CurrencyID reject DBNull, so a row lacking any of those
  ''' four values cannot be added to the table.
  ''' </summary>
  Private Sub InitClass()
    m_dcCustomerID = New DataColumn("CustomerID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
    m_dcCustomerID.AllowDBNull = False
    Me.Columns.Add(m_dcCustomerID)
    m_dcName = New DataColumn("Name", GetType(System.String), Nothing, System.Data.MappingType.Element)
    m_dcName.AllowDBNull = False
    Me.Columns.Add(m_dcName)
    m_dcCustomerTypeID = New DataColumn("CustomerTypeID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
    m_dcCustomerTypeID.AllowDBNull = True
    Me.Columns.Add(m_dcCustomerTypeID)
    m_dcUpdatedOn = New DataColumn("UpdatedOn", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
    m_dcUpdatedOn.AllowDBNull = True
    Me.Columns.Add(m_dcUpdatedOn)
    m_dcUpdatedBy = New DataColumn("UpdatedBy", GetType(System.String), Nothing, System.Data.MappingType.Element)
    m_dcUpdatedBy.AllowDBNull = True
    Me.Columns.Add(m_dcUpdatedBy)
    m_dcCreatedOn = New DataColumn("CreatedOn", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
    m_dcCreatedOn.AllowDBNull = True
    Me.Columns.Add(m_dcCreatedOn)
    m_dcCreatedBy = New DataColumn("CreatedBy", GetType(System.String), Nothing, System.Data.MappingType.Element)
    m_dcCreatedBy.AllowDBNull = True
    Me.Columns.Add(m_dcCreatedBy)
    m_dcVersion = New DataColumn("Version", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
    m_dcVersion.AllowDBNull = False
    Me.Columns.Add(m_dcVersion)
    m_dcSystem = New DataColumn("System", GetType(System.Byte), Nothing, System.Data.MappingType.Element)
    m_dcSystem.AllowDBNull = True
    Me.Columns.Add(m_dcSystem)
    m_dcExternalReference = New DataColumn("ExternalReference", GetType(System.String), Nothing, System.Data.MappingType.Element)
    m_dcExternalReference.AllowDBNull = True
    Me.Columns.Add(m_dcExternalReference)
    m_dcCurrencyID = New DataColumn("CurrencyID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
    m_dcCurrencyID.AllowDBNull = False
    Me.Columns.Add(m_dcCurrencyID)
    m_dcTaxCodeID = New DataColumn("TaxCodeID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
    m_dcTaxCodeID.AllowDBNull = True
    Me.Columns.Add(m_dcTaxCodeID)
    m_dcPaymentTermsID = New DataColumn("PaymentTermsID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
    m_dcPaymentTermsID.AllowDBNull = True
    Me.Columns.Add(m_dcPaymentTermsID)
    m_dcEDIFileFormat = New DataColumn("EDIFileFormat", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
    m_dcEDIFileFormat.AllowDBNull = True
    Me.Columns.Add(m_dcEDIFileFormat)
    m_dcEDIReference = New DataColumn("EDIReference", GetType(System.String), Nothing, System.Data.MappingType.Element)
    m_dcEDIReference.AllowDBNull = True
    Me.Columns.Add(m_dcEDIReference)
    m_dcEDIEMail = New DataColumn("EDIEMail", GetType(System.String), Nothing, System.Data.MappingType.Element)
    m_dcEDIEMail.AllowDBNull = True
    Me.Columns.Add(m_dcEDIEMail)
    m_dcEDISubjectHeaderSuffix = New DataColumn("EDISubjectHeaderSuffix", GetType(System.String), Nothing, System.Data.MappingType.Element)
    m_dcEDISubjectHeaderSuffix.AllowDBNull = True
    Me.Columns.Add(m_dcEDISubjectHeaderSuffix)
  End Sub

  ''' <summary>
  ''' Returns a row that has this table's schema but stays detached until it is passed to
  ''' AddCustomerRow.
  ''' </summary>
  Public Function NewCustomerRow() As clsDrSMCustomer
    Return CType(Me.NewRow, clsDrSMCustomer)
  End Function

  ''' <summary>
  ''' Called by the base DataTable whenever it creates a row, so the casts to clsDrSMCustomer
  ''' elsewhere in this class hold.
  ''' </summary>
  Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
    Return New clsDrSMCustomer(builder)
  End Function

  ''' <summary>
  ''' Tells the base class the row type it uses when creating arrays of rows.
  ''' </summary>
  Protected Overrides Function GetRowType() As System.Type
    Return GetType(clsDrSMCustomer)
  End Function

  ''' <summary>
  ''' Calls the base first so standard RowChanged handlers run before the typed ones. Testing the
  ''' hidden event field skips building event args when nothing is subscribed.
  ''' </summary>
  Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
    MyBase.OnRowChanged(e)
    If Not (Me.CustomerRowChangedEvent Is Nothing) Then
      RaiseEvent CustomerRowChanged(Me, New clsDtSMCustomerRowChangeEventArgs(CType(e.Row, clsDrSMCustomer), e.Action))
    End If
  End Sub

  ''' <summary>
  ''' Same pattern as OnRowChanged. An exception thrown by a CustomerRowChanging handler propagates
  ''' out of the change and stops it.
  ''' </summary>
  Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
    MyBase.OnRowChanging(e)
    If Not (Me.CustomerRowChangingEvent Is Nothing) Then
      RaiseEvent CustomerRowChanging(Me, New clsDtSMCustomerRowChangeEventArgs(CType(e.Row, clsDrSMCustomer), e.Action))
    End If
  End Sub

  ''' <summary>
  ''' After a delete, the row's current values can no longer be read, so handlers of this event
  ''' cannot use the CustomerID and Name properties on the row.
  ''' </summary>
  Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
    MyBase.OnRowDeleted(e)
    If Not (Me.CustomerRowDeletedEvent Is Nothing) Then
      RaiseEvent CustomerRowDeleted(Me, New clsDtSMCustomerRowChangeEventArgs(CType(e.Row, clsDrSMCustomer), e.Action))
    End If
  End Sub

  Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
    MyBase.OnRowDeleting(e)
    If Not (Me.CustomerRowDeletingEvent Is Nothing) Then
      RaiseEvent CustomerRowDeleting(Me, New clsDtSMCustomerRowChangeEventArgs(CType(e.Row, clsDrSMCustomer), e.Action))
    End If
  End Sub

  ''' <summary>
  ''' Removes the row outright instead of marking it Deleted, so a later adapter update sends no
  ''' DELETE for it.
  ''' </summary>
  Public Sub RemoveCustomerRow(ByVal row As clsDrSMCustomer)
    Me.Rows.Remove(row)
  End Sub

#End Region

End Class

End Class
