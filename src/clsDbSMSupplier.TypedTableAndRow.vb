' Defines a strongly typed supplier table and its row class on top of ADO.NET's DataTable and
' DataRow. The table builds its schema, setting each column's name, CLR type and whether it may
' hold DBNull. It can also re-bind its column fields by name to an existing schema. Rows are built
' only through the table's row-builder override, so every row it holds is a clsDrSMSupplier, and
' the base change and delete notifications are re-raised as typed events with the row already
' cast. Each row property reads or writes one cell through the owning table's column object.
' Nullable columns pair their getter with IsXNull and SetXNull helpers, so callers can test for
' DBNull before reading.
Partial Friend NotInheritable Class clsDbSMSupplier


  Partial Friend Class clsDtSMSupplier
    Inherits TypedTableBase(Of clsDrSMSupplier)


#Region " implementation / hide behaviour from user"

    ''' <summary>
    ''' Re-reads every column field from the existing Columns collection by name instead of creating
    ''' columns, for a table whose schema is already in place. The names must match the strings used
    ''' in InitClass exactly. A name that is not found leaves its field Nothing, and the row
    ''' properties that pass that field to the row indexer then fail.
    ''' </summary>
    Friend Sub InitVars()
      Me.m_dcSupplierID = Me.Columns("SupplierID")
      Me.m_dcName = Me.Columns("Name")
      Me.m_dcSupplierTypeID = Me.Columns("SupplierTypeID")
      Me.m_dcCurrencyID = Me.Columns("CurrencyID")
      Me.m_dcExternalReference = Me.Columns("ExternalReference")
      Me.m_dcTaxCodeID = Me.Columns("TaxCodeID")
      Me.m_dcCreatedBy = Me.Columns("CreatedBy")
      Me.m_dcCreatedOn = Me.Columns("CreatedOn")
      Me.m_dcUpdatedBy = Me.Columns("UpdatedBy")
      Me.m_dcUpdatedOn = Me.Columns("UpdatedOn")
      Me.m_dcSystem = Me.Columns("System")
      Me.m_dcSystemKey = Me.Columns("SystemKey")
      Me.m_dcVersion = Me.Columns("Version")
      Me.m_dcPaymentTermsID = Me.Columns("PaymentTermsID")
      Me.m_dcIsMill = Me.Columns("IsMill")
      Me.m_dcIsTransport = Me.Columns("IsTransport")
      Me.m_dcEDIFileFormat = Me.Columns("EDIFileFormat")
      Me.m_dcEDIReference = Me.Columns("EDIReference")
      Me.m_dcEDIEMail = Me.Columns("EDIEMail")
      Me.m_dcEDISubjectHeaderSuffix = Me.Columns("EDISubjectHeaderSuffix")
      Me.m_dcRollRefReference = Me.Columns("RollRefReference")
      Me.m_dcRollRefEDIEmail = Me.Columns("RollRefEDIEmail")
      Me.m_dcRollReferenceInterface = Me.Columns("RollReferenceInterface")
      Me.m_dcPOEDIReference = Me.Columns("POEDIReference")
      Me.m_dcPOEDIEmail = Me.Columns("POEDIEmail")
      Me.m_dcPOEDIInterfaceOut = Me.Columns("POEDIInterfaceOut")
      Me.m_dcPOEDIInterfaceIn = Me.Columns("POEDIInterfaceIn")
      Me.m_dcPOEDIReferenceReturn = Me.Columns("POEDIReferenceReturn")
      Me.m_dcPOEDIEmailReturn = Me.Columns("POEDIEmailReturn")
      Me.m_dcFacilityID = Me.Columns("FacilityID")
      Me.m_dcIsEstimateSupplier = Me.Columns("IsEstimateSupplier")
    End Sub

    ''' <summary>
    ''' Builds the schema from scratch. Each column is created with its CLR type and element
    ''' mapping, has its nullability set, and is then added, so the add order fixes each ordinal:
    ''' SupplierID is 0, Name 1, SupplierTypeID 2, CurrencyID 3, and so on. A new row starts with
    ''' DBNull in every column, so columns with AllowDBNull False must be assigned before the row
    ''' goes into Rows, or the add throws NoNullAllowedException.
    ''' </summary>
    Private Sub InitClass()
      Me.m_dcSupplierID = New DataColumn("SupplierID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      ' SupplierID, Name, CurrencyID, System, SystemKey, Version, IsMill and IsTransport are set
      ' non-nullable in this method. Their row getters do a plain cast with no
      ' StrongTypingException wrapping and no IsNull or SetNull pair.
      Me.m_dcSupplierID.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcSupplierID)
      Me.m_dcName = New DataColumn("Name", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcName.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcName)
      Me.m_dcSupplierTypeID = New DataColumn("SupplierTypeID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcSupplierTypeID.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcSupplierTypeID)
      Me.m_dcCurrencyID = New DataColumn("CurrencyID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcCurrencyID.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcCurrencyID)
      Me.m_dcExternalReference = New DataColumn("ExternalReference", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcExternalReference.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcExternalReference)
      Me.m_dcTaxCodeID = New DataColumn("TaxCodeID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcTaxCodeID.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcTaxCodeID)
      Me.m_dcCreatedBy = New DataColumn("CreatedBy", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcCreatedBy.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcCreatedBy)
      Me.m_dcCreatedOn = New DataColumn("CreatedOn", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
      Me.m_dcCreatedOn.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcCreatedOn)
      Me.m_dcUpdatedBy = New DataColumn("UpdatedBy", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcUpdatedBy.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcUpdatedBy)
      Me.m_dcUpdatedOn = New DataColumn("UpdatedOn", GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
      Me.m_dcUpdatedOn.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcUpdatedOn)
      ' System and SystemKey are Byte columns, so they hold only 0 through 255. The matching row
      ' properties are typed Byte to agree.
      Me.m_dcSystem = New DataColumn("System", GetType(System.Byte), Nothing, System.Data.MappingType.Element)
      Me.m_dcSystem.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcSystem)
      Me.m_dcSystemKey = New DataColumn("SystemKey", GetType(System.Byte), Nothing, System.Data.MappingType.Element)
      Me.m_dcSystemKey.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcSystemKey)
      ' Non-nullable Int32. Any caller building a new row must supply it along with the other
      ' non-nullable columns before the row is added.
      Me.m_dcVersion = New DataColumn("Version", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcVersion.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcVersion)
      Me.m_dcPaymentTermsID = New DataColumn("PaymentTermsID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcPaymentTermsID.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcPaymentTermsID)
      Me.m_dcIsMill = New DataColumn("IsMill", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
      Me.m_dcIsMill.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcIsMill)
      Me.m_dcIsTransport = New DataColumn("IsTransport", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
      Me.m_dcIsTransport.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcIsTransport)
      Me.m_dcEDIFileFormat = New DataColumn("EDIFileFormat", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcEDIFileFormat.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcEDIFileFormat)
      Me.m_dcEDIReference = New DataColumn("EDIReference", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcEDIReference.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcEDIReference)
      Me.m_dcEDIEMail = New DataColumn("EDIEMail", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcEDIEMail.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcEDIEMail)
      Me.m_dcEDISubjectHeaderSuffix = New DataColumn("EDISubjectHeaderSuffix", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcEDISubjectHeaderSuffix.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcEDISubjectHeaderSuffix)
      Me.m_dcRollRefReference = New DataColumn("RollRefReference", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcRollRefReference.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcRollRefReference)
      Me.m_dcRollRefEDIEmail = New DataColumn("RollRefEDIEmail", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcRollRefEDIEmail.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcRollRefEDIEmail)
      Me.m_dcRollReferenceInterface = New DataColumn("RollReferenceInterface", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcRollReferenceInterface.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcRollReferenceInterface)
      Me.m_dcPOEDIReference = New DataColumn("POEDIReference", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcPOEDIReference.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcPOEDIReference)
      Me.m_dcPOEDIEmail = New DataColumn("POEDIEmail", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcPOEDIEmail.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcPOEDIEmail)
      Me.m_dcPOEDIInterfaceOut = New DataColumn("POEDIInterfaceOut", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcPOEDIInterfaceOut.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcPOEDIInterfaceOut)
      Me.m_dcPOEDIInterfaceIn = New DataColumn("POEDIInterfaceIn", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcPOEDIInterfaceIn.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcPOEDIInterfaceIn)
      Me.m_dcPOEDIReferenceReturn = New DataColumn("POEDIReferenceReturn", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcPOEDIReferenceReturn.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcPOEDIReferenceReturn)
      Me.m_dcPOEDIEmailReturn = New DataColumn("POEDIEmailReturn", GetType(System.String), Nothing, System.Data.MappingType.Element)
      Me.m_dcPOEDIEmailReturn.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcPOEDIEmailReturn)
      Me.m_dcFacilityID = New DataColumn("FacilityID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
      Me.m_dcFacilityID.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcFacilityID)
      ' Unlike IsMill and IsTransport, this Boolean column accepts DBNull, so a row can hold True,
      ' False or no value at all.
      Me.m_dcIsEstimateSupplier = New DataColumn("IsEstimateSupplier", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
      Me.m_dcIsEstimateSupplier.AllowDBNull = True
      MyBase.Columns.Add(Me.m_dcIsEstimateSupplier)
    End Sub

    ''' <summary>
    ''' NewRow goes through NewRowFromBuilder below, which is why this cast always succeeds. The
    ''' returned row is detached: it has the table's schema but is not in Rows until it is passed to
    ''' Rows.Add, and its non-nullable columns need values first.
    ''' </summary>
    Public Function NewSupplierRow() As clsDrSMSupplier
      Return CType(Me.NewRow, clsDrSMSupplier)
    End Function

    ''' <summary>
    ''' The only place rows of this table are constructed. Returning clsDrSMSupplier here is what
    ''' lets NewSupplierRow and the event overrides cast e.Row without a check. If the row type
    ''' changes, GetRowType must change with it.
    ''' </summary>
    Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
      Return New clsDrSMSupplier(builder)
    End Function

    ''' <summary>
    ''' Reports the row class to the DataTable base, which uses it when it creates row arrays. It
    ''' must name the same type that NewRowFromBuilder returns.
    ''' </summary>
    Protected Overrides Function GetRowType() As System.Type
      Return GetType(clsDrSMSupplier)
    End Function

    ''' <summary>
    ''' The base call comes first, so subscribers to the standard RowChanged event hear before the
    ''' typed event fires. The typed event passes the same DataRowAction, such as Add or Change,
    ''' with the row already cast. Setting a property on an attached row ends up here.
    ''' </summary>
    Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowChanged(e)
      RaiseEvent SupplierRowChanged(Me, New clsDtSMSupplierRowChangeEventArgs(CType(e.Row, clsDrSMSupplier), e.Action))
    End Sub

    ''' <summary>
    ''' Runs before a change is applied. An exception thrown by a handler of either the standard or
    ''' the typed event propagates out of the change, so that change does not take effect.
    ''' </summary>
    Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowChanging(e)
      RaiseEvent SupplierRowChanging(Me, New clsDtSMSupplierRowChangeEventArgs(CType(e.Row, clsDrSMSupplier), e.Action))
    End Sub

    ''' <summary>
    ''' Runs after the row has been marked deleted. Reading current values from e.Row inside a
    ''' handler throws DeletedRowInaccessibleException, so handlers can use only original-version
    ''' values or the row reference itself.
    ''' </summary>
    Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowDeleted(e)
      RaiseEvent SupplierRowDeleted(Me, New clsDtSMSupplierRowChangeEventArgs(CType(e.Row, clsDrSMSupplier), e.Action))
    End Sub

    ''' <summary>
    ''' Runs before the delete takes effect, while the row's current values can still be read. As in
    ''' the other overrides, the base event fires before the typed one.
    ''' </summary>
    Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowDeleting(e)
      RaiseEvent SupplierRowDeleting(Me, New clsDtSMSupplierRowChangeEventArgs(CType(e.Row, clsDrSMSupplier), e.Action))
    End Sub

    ''' <summary>
    ''' Rows.Remove deletes the row and accepts that change at once. The row therefore leaves the
    ''' table entirely and no Deleted row stays behind for an adapter to send. Calling Delete on the
    ''' row instead keeps the deletion pending.
    ''' </summary>
    Public Sub RemoveSupplierRow(ByVal row As clsDrSMSupplier)
      Me.Rows.Remove(row)
    End Sub

#End Region

    ''' <summary>
    ''' Handler signature for the typed row events raised by the overrides above. The argument
    ''' carries the cast row and the DataRowAction.
    ''' </summary>
    Public Delegate Sub SupplierRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtSMSupplierRowChangeEventArgs)

  End Class


  Partial Friend Class clsDrSMSupplier
    Inherits DataRow

#Region " implementation / hide behaviour from user"

    ''' <summary>
    ''' The owning table, cast once to its typed class when the row is built. Every property uses it
    ''' to reach its column object without casting Table on each access.
    ''' </summary>
    Private m_dtSupplier As clsDtSMSupplier

    ''' <summary>
    ''' Declared Friend so that rows come only from the table's NewRowFromBuilder. The builder has
    ''' already bound the row to its table, which is why Table can be read and cast here.
    ''' </summary>
    Friend Sub New(ByVal rb As DataRowBuilder)
      MyBase.New(rb)
      Me.m_dtSupplier = CType(Me.Table, clsDtSMSupplier)
    End Sub

#End Region

    ''' <summary>
    ''' Reads a non-nullable column with a plain CType. If the cell still holds DBNull, as in a
    ''' detached new row not yet filled, the cast throws InvalidCastException directly rather than
    ''' StrongTypingException.
    ''' </summary>
    Public Property SupplierID() As Integer
      Get
        Return CType(Me(Me.m_dtSupplier.SupplierIDColumn), Integer)
      End Get
      Set(ByVal Value As Integer)
        ' Assigning to an attached row outside BeginEdit raises the table's RowChanging and
        ' RowChanged with action Change, through the overrides in the table class.
        Me(Me.m_dtSupplier.SupplierIDColumn) = Value
      End Set
    End Property

    Public Property Name() As String
      Get
        Return CType(Me(Me.m_dtSupplier.NameColumn), String)
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.NameColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Nullable getter pattern. A CType from DBNull to Integer throws InvalidCastException, which
    ''' is rethrown as StrongTypingException with the original as inner. For example, for a supplier
    ''' with no type id, IsSupplierTypeIDNull returns True and reading SupplierTypeID throws, so
    ''' callers test first.
    ''' </summary>
    Public Property SupplierTypeID() As Integer
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.SupplierTypeIDColumn), Integer)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'SupplierTypeID' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As Integer)
        Me(Me.m_dtSupplier.SupplierTypeIDColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Calls DataRow.IsNull on the column object and returns True exactly when the cell holds
    ''' DBNull.
    ''' </summary>
    Public Function IsSupplierTypeIDNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.SupplierTypeIDColumn)
    End Function

    ''' <summary>
    ''' Convert.DBNull is DBNull.Value. This method is the only typed way to clear the value,
    ''' because assigning Nothing to the Integer setter stores 0, not DBNull.
    ''' </summary>
    Public Sub SetSupplierTypeIDNull()
      Me(Me.m_dtSupplier.SupplierTypeIDColumn) = Convert.DBNull
    End Sub

    Public Property CurrencyID() As Integer
      Get
        Return CType(Me(Me.m_dtSupplier.CurrencyIDColumn), Integer)
      End Get
      Set(ByVal Value As Integer)
        Me(Me.m_dtSupplier.CurrencyIDColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' String columns follow the same pattern: a DBNull cell makes the getter throw
    ''' StrongTypingException rather than return Nothing.
    ''' </summary>
    Public Property ExternalReference() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.ExternalReferenceColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'ExternalReference' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.ExternalReferenceColumn) = Value
      End Set
    End Property

    Public Function IsExternalReferenceNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.ExternalReferenceColumn)
    End Function

    ''' <summary>
    ''' After this call, IsExternalReferenceNull returns True until a string is assigned through the
    ''' setter.
    ''' </summary>
    Public Sub SetExternalReferenceNull()
      Me(Me.m_dtSupplier.ExternalReferenceColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Same nullable Integer pattern as SupplierTypeID. Assigning Nothing stores 0, which is a real
    ''' value as far as IsTaxCodeIDNull is concerned.
    ''' </summary>
    Public Property TaxCodeID() As Integer
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.TaxCodeIDColumn), Integer)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'TaxCodeID' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As Integer)
        Me(Me.m_dtSupplier.TaxCodeIDColumn) = Value
      End Set
    End Property

    Public Function IsTaxCodeIDNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.TaxCodeIDColumn)
    End Function

    Public Sub SetTaxCodeIDNull()
      Me(Me.m_dtSupplier.TaxCodeIDColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Nullable string getter. An audit value that was never written reads as a
    ''' StrongTypingException, not an empty result.
    ''' </summary>
    Public Property CreatedBy() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.CreatedByColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'CreatedBy' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.CreatedByColumn) = Value
      End Set
    End Property

    Public Function IsCreatedByNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.CreatedByColumn)
    End Function

    Public Sub SetCreatedByNull()
      Me(Me.m_dtSupplier.CreatedByColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Date is a value type, so an empty cell cannot come back as a return value. DBNull therefore
    ''' surfaces as StrongTypingException, and callers check IsCreatedOnNull first.
    ''' </summary>
    Public Property CreatedOn() As Date
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.CreatedOnColumn), Date)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'CreatedOn' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As Date)
        Me(Me.m_dtSupplier.CreatedOnColumn) = Value
      End Set
    End Property

    Public Function IsCreatedOnNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.CreatedOnColumn)
    End Function

    ''' <summary>
    ''' The CreatedOn setter always stores a concrete Date; clearing the cell needs this method.
    ''' </summary>
    Public Sub SetCreatedOnNull()
      Me(Me.m_dtSupplier.CreatedOnColumn) = Convert.DBNull
    End Sub

    Public Property UpdatedBy() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.UpdatedByColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'UpdatedBy' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.UpdatedByColumn) = Value
      End Set
    End Property

    Public Function IsUpdatedByNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.UpdatedByColumn)
    End Function

    Public Sub SetUpdatedByNull()
      Me(Me.m_dtSupplier.UpdatedByColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Same Date pattern as CreatedOn. Assigning Nothing to the setter stores Date.MinValue rather
    ''' than DBNull.
    ''' </summary>
    Public Property UpdatedOn() As Date
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.UpdatedOnColumn), Date)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'UpdatedOn' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As Date)
        Me(Me.m_dtSupplier.UpdatedOnColumn) = Value
      End Set
    End Property

    Public Function IsUpdatedOnNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.UpdatedOnColumn)
    End Function

    Public Sub SetUpdatedOnNull()
      Me(Me.m_dtSupplier.UpdatedOnColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' A Byte cast on a non-nullable column. Because this class has a member named System, an
    ''' unqualified System inside it binds to this property, so references to the System namespace
    ''' within the row class need Global.System.
    ''' </summary>
    Public Property System() As Byte
      Get
        Return CType(Me(Me.m_dtSupplier.SystemColumn), Byte)
      End Get
      Set(ByVal Value As Byte)
        Me(Me.m_dtSupplier.SystemColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' A Byte cast on a non-nullable column. A DBNull left in a new row surfaces here as
    ''' InvalidCastException.
    ''' </summary>
    Public Property SystemKey() As Byte
      Get
        Return CType(Me(Me.m_dtSupplier.SystemKeyColumn), Byte)
      End Get
      Set(ByVal Value As Byte)
        Me(Me.m_dtSupplier.SystemKeyColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' A plain Integer cast on a non-nullable column, with no DBNull handling and no IsNull pair.
    ''' </summary>
    Public Property Version() As Integer
      Get
        Return CType(Me(Me.m_dtSupplier.VersionColumn), Integer)
      End Get
      Set(ByVal Value As Integer)
        Me(Me.m_dtSupplier.VersionColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Same nullable Integer pattern. Use IsPaymentTermsIDNull before reading and
    ''' SetPaymentTermsIDNull to clear the value.
    ''' </summary>
    Public Property PaymentTermsID() As Integer
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.PaymentTermsIDColumn), Integer)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'PaymentTermsID' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As Integer)
        Me(Me.m_dtSupplier.PaymentTermsIDColumn) = Value
      End Set
    End Property

    Public Function IsPaymentTermsIDNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.PaymentTermsIDColumn)
    End Function

    Public Sub SetPaymentTermsIDNull()
      Me(Me.m_dtSupplier.PaymentTermsIDColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Non-nullable Boolean. No IsIsMillNull pair exists because the column rejects DBNull.
    ''' </summary>
    Public Property IsMill() As Boolean
      Get
        Return CType(Me(Me.m_dtSupplier.IsMillColumn), Boolean)
      End Get
      Set(ByVal Value As Boolean)
        Me(Me.m_dtSupplier.IsMillColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Same as IsMill: a Boolean column that rejects DBNull, read with a plain cast.
    ''' </summary>
    Public Property IsTransport() As Boolean
      Get
        Return CType(Me(Me.m_dtSupplier.IsTransportColumn), Boolean)
      End Get
      Set(ByVal Value As Boolean)
        Me(Me.m_dtSupplier.IsTransportColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' The integer is stored exactly as given. Nothing in this class checks it against a set of
    ''' allowed values, so any Int32 is accepted.
    ''' </summary>
    Public Property EDIFileFormat() As Integer
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.EDIFileFormatColumn), Integer)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'EDIFileFormat' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As Integer)
        Me(Me.m_dtSupplier.EDIFileFormatColumn) = Value
      End Set
    End Property

    Public Function IsEDIFileFormatNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.EDIFileFormatColumn)
    End Function

    Public Sub SetEDIFileFormatNull()
      Me(Me.m_dtSupplier.EDIFileFormatColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Nullable string getter; DBNull is reported as StrongTypingException.
    ''' </summary>
    Public Property EDIReference() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.EDIReferenceColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'EDIReference' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.EDIReferenceColumn) = Value
      End Set
    End Property

    Public Function IsEDIReferenceNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.EDIReferenceColumn)
    End Function

    Public Sub SetEDIReferenceNull()
      Me(Me.m_dtSupplier.EDIReferenceColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' The text is stored and returned exactly as given. Nothing here checks its format.
    ''' </summary>
    Public Property EDIEMail() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.EDIEMailColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'EDIEMail' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.EDIEMailColumn) = Value
      End Set
    End Property

    Public Function IsEDIEMailNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.EDIEMailColumn)
    End Function

    Public Sub SetEDIEMailNull()
      Me(Me.m_dtSupplier.EDIEMailColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Nullable string getter following the same DBNull-to-StrongTypingException rule as the other
    ''' string columns.
    ''' </summary>
    Public Property EDISubjectHeaderSuffix() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.EDISubjectHeaderSuffixColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'EDISubjectHeaderSuffix' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.EDISubjectHeaderSuffixColumn) = Value
      End Set
    End Property

    Public Function IsEDISubjectHeaderSuffixNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.EDISubjectHeaderSuffixColumn)
    End Function

    Public Sub SetEDISubjectHeaderSuffixNull()
      Me(Me.m_dtSupplier.EDISubjectHeaderSuffixColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Nullable string. Clear it with SetRollRefReferenceNull rather than by assigning Nothing.
    ''' </summary>
    Public Property RollRefReference() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.RollRefReferenceColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'RollRefReference' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.RollRefReferenceColumn) = Value
      End Set
    End Property

    Public Function IsRollRefReferenceNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.RollRefReferenceColumn)
    End Function

    Public Sub SetRollRefReferenceNull()
      Me(Me.m_dtSupplier.RollRefReferenceColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Nullable string getter following the same DBNull-to-StrongTypingException rule as the other
    ''' string columns.
    ''' </summary>
    Public Property RollRefEDIEmail() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.RollRefEDIEmailColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'RollRefEDIEmail' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.RollRefEDIEmailColumn) = Value
      End Set
    End Property

    Public Function IsRollRefEDIEmailNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.RollRefEDIEmailColumn)
    End Function

    Public Sub SetRollRefEDIEmailNull()
      Me(Me.m_dtSupplier.RollRefEDIEmailColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Nullable Integer, read through the same guarded cast. Assigning Nothing stores 0 rather than
    ''' DBNull.
    ''' </summary>
    Public Property RollReferenceInterface() As Integer
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.RollReferenceInterfaceColumn), Integer)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'RollReferenceInterface' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As Integer)
        Me(Me.m_dtSupplier.RollReferenceInterfaceColumn) = Value
      End Set
    End Property

    Public Function IsRollReferenceInterfaceNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.RollReferenceInterfaceColumn)
    End Function

    Public Sub SetRollReferenceInterfaceNull()
      Me(Me.m_dtSupplier.RollReferenceInterfaceColumn) = Convert.DBNull
    End Sub

    ''' <summary>
    ''' Nullable string getter. Check IsPOEDIReferenceNull before reading it.
    ''' </summary>
    Public Property POEDIReference() As String
      Get
        Try
          Return CType(Me(Me.m_dtSupplier.POEDIReferenceColumn), String)
        Catch e As InvalidCastException
          Throw New StrongTypingException("The value for column 'POEDIReference' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set(ByVal Value As String)
        Me(Me.m_dtSupplier.POEDIReferenceColumn) = Value
      End Set
    End Property

    Public Function IsPOEDIReferenceNull() As Boolean
      Return Me.IsNull(Me.m_dtSupplier.POEDIReferenceColumn)
    End Function

    Public Sub SetPOEDIReferenceNull()
      ' Stores DBNull. After this, IsPOEDIReferenceNull returns True and the getter throws until a
      ' string is assigned.
      Me(Me.m_dtSupplier.POEDIReferenceColumn) = Convert.DBNull
    End Sub

  End Class

End Class
