' Defines a strongly typed ADO.NET table and row pair for sales invoice records, nested in
' clsDbSMSalesInvoice. The table builds a fixed 29-column schema in InitClass, caches each
' DataColumn in a field that InitVars can re-bind by name, and produces only clsDrSMSalesInvoice
' rows through NewRowFromBuilder. Its row event overrides let the base class run first and then
' re-raise the event with the row cast to the typed class. Each row keeps a reference to its
' owning table and reads and writes columns through that table's column references. Columns that
' allow DBNull get a getter that turns a failed cast into StrongTypingException, plus IsXNull and
' SetXNull helpers so callers can test or clear the value without catching.
Partial Friend NotInheritable Class clsDbSMSalesInvoice
    Partial Friend Class clsDtSMSalesInvoice
        Inherits TypedTableBase(Of clsDrSMSalesInvoice)

#Region " Event Declarations "
        ''' <summary>
        ''' Raised from OnRowDeleted after the base DataTable has handled the deletion. By then the
        ''' row is in the Deleted state, so handlers reading its current column values get
        ''' DeletedRowInaccessibleException.
        ''' </summary>
        Public Event SalesInvoiceRowDeleted As SalesInvoiceRowChangeEventHandler
#End Region

#Region " Exposed Methods "

        ''' <summary>
        ''' Adds a row the caller has already filled, normally one from NewSalesInvoiceRow. Rows.Add
        ''' rejects a row that belongs to another table or is already in this one. It also rejects a
        ''' row with DBNull in any of the nine columns InitClass marks AllowDBNull = False.
        ''' </summary>
        Public Overloads Sub AddSalesInvoiceRow(ByVal row As clsDrSMSalesInvoice)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds and adds a row in one call. The values are placed by position, so the parameter
        ''' order must match the column order in InitClass exactly. For example, ExchangeRate is
        ''' element 12 of the array and so lands in the thirteenth column, ExchangeRate. Every
        ''' numeric and date parameter is a value type, so this overload cannot leave a nullable
        ''' column such as ContractID as DBNull. For that, use NewSalesInvoiceRow with the SetXNull
        ''' helpers and then the other overload.
        ''' </summary>
        Public Overloads Function AddSalesInvoiceRow(ByVal SalesInvoiceID As Integer, ByVal Name As String, ByVal Description As String, ByVal SalesInvoiceTypeID As Integer, ByVal InvoiceDate As Date, ByVal StatusID As Integer, ByVal CustomerID As Integer, ByVal CustomerBillingAddressID As Integer, ByVal CustomerReference As String, ByVal OrderCategory As Integer, ByVal CurrencyID As Integer, ByVal ExchangeRateDate As Date, ByVal ExchangeRate As Double, ByVal PaymentTermsID As Integer, ByVal PaymentDueBy As Date, ByVal TaxCodeID As Integer, ByVal ContractID As Integer, ByVal Notes As String, ByVal Exported As Boolean, ByVal ExportedBy As String, ByVal ExportedOn As Date, ByVal CreatedBy As String, ByVal CreatedOn As Date, ByVal UpdatedBy As String, ByVal UpdatedOn As Date, ByVal Version As Integer, ByVal PaymentReceived As Boolean, ByVal PaymentReceivedBy As String, ByVal PaymentReceivedOn As Date) As clsDrSMSalesInvoice
            ' NewRow goes through NewRowFromBuilder, which always returns a clsDrSMSalesInvoice,
            ' so this cast cannot fail.
            Dim rowclsDrSMSalesInvoice As clsDrSMSalesInvoice = CType(NewRow, clsDrSMSalesInvoice)
            Dim columnValuesArray() As Object = New Object() {SalesInvoiceID, Name, Description, SalesInvoiceTypeID, InvoiceDate, StatusID, CustomerID, CustomerBillingAddressID, CustomerReference, OrderCategory, CurrencyID, ExchangeRateDate, ExchangeRate, PaymentTermsID, PaymentDueBy, TaxCodeID, ContractID, Notes, Exported, ExportedBy, ExportedOn, CreatedBy, CreatedOn, UpdatedBy, UpdatedOn, Version, PaymentReceived, PaymentReceivedBy, PaymentReceivedOn}
            ' ItemArray needs exactly one element per column, here 29. A value of the wrong type
            ' for its column makes the assignment throw before the row is added.
            rowclsDrSMSalesInvoice.ItemArray = columnValuesArray
            ' Adding the row raises OnRowChanging and OnRowChanged with action Add. Those
            ' overrides then fire the typed events.
            Rows.Add(rowclsDrSMSalesInvoice)
            Return rowclsDrSMSalesInvoice
        End Function

        ''' <summary>
        ''' The base Clone copies only the schema, not the rows, and builds the new table through
        ''' CreateInstance. The cached column fields in the copy must then be pointed at the copy's
        ''' own columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtSMSalesInvoice = CType(MyBase.Clone(), clsDtSMSalesInvoice)
            ' Without this call, the clone's column accessors could reference columns owned by the
            ' source table. Rows of the clone would then index their values with foreign columns.
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The base class calls this whenever it needs a fresh table of the same kind. This keeps
        ''' clones typed so the cast in Clone succeeds.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtSMSalesInvoice
        End Function

        ''' <summary>
        ''' Looks up each cached column by name in the table's existing column collection. A name
        ''' that does not match one used in InitClass leaves its field as Nothing, because the
        ''' collection's string indexer returns Nothing for an unknown name.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcSalesInvoiceID = MyBase.Columns("SalesInvoiceID")
            Me.m_dcName = MyBase.Columns("Name")
            Me.m_dcDescription = MyBase.Columns("Description")
            Me.m_dcSalesInvoiceTypeID = MyBase.Columns("SalesInvoiceTypeID")
            Me.m_dcInvoiceDate = MyBase.Columns("InvoiceDate")
            Me.m_dcStatusID = MyBase.Columns("StatusID")
            Me.m_dcCustomerID = MyBase.Columns("CustomerID")
            Me.m_dcCustomerBillingAddressID = MyBase.Columns("CustomerBillingAddressID")
            Me.m_dcCustomerReference = MyBase.Columns("CustomerReference")
            Me.m_dcOrderCategory = MyBase.Columns("OrderCategory")
            Me.m_dcCurrencyID = MyBase.Columns("CurrencyID")
            Me.m_dcExchangeRateDate = MyBase.Columns("ExchangeRateDate")
            Me.m_dcExchangeRate = MyBase.Columns("ExchangeRate")
            Me.m_dcPaymentTermsID = MyBase.Columns("PaymentTermsID")
            Me.m_dcPaymentDueBy = MyBase.Columns("PaymentDueBy")
            Me.m_dcTaxCodeID = MyBase.Columns("TaxCodeID")
            Me.m_dcContractID = MyBase.Columns("ContractID")
            Me.m_dcNotes = MyBase.Columns("Notes")
            Me.m_dcExported = MyBase.Columns("Exported")
            Me.m_dcExportedBy = MyBase.Columns("ExportedBy")
            Me.m_dcExportedOn = MyBase.Columns("ExportedOn")
            Me.m_dcCreatedBy = MyBase.Columns("CreatedBy")
            Me.m_dcCreatedOn = MyBase.Columns("CreatedOn")
            Me.m_dcUpdatedBy = MyBase.Columns("UpdatedBy")
            Me.m_dcUpdatedOn = MyBase.Columns("UpdatedOn")
            Me.m_dcVersion = MyBase.Columns("Version")
            Me.m_dcPaymentReceived = MyBase.Columns("PaymentReceived")
            Me.m_dcPaymentReceivedBy = MyBase.Columns("PaymentReceivedBy")
            Me.m_dcPaymentReceivedOn = MyBase.Columns("PaymentReceivedOn")
        End Sub

        ''' <summary>
        ''' Creates the schema. The order of Columns.Add calls here sets the column order that
        ''' AddSalesInvoiceRow's positional ItemArray relies on. Nine columns are non-nullable:
        ''' SalesInvoiceID, Name, SalesInvoiceTypeID, InvoiceDate, StatusID, CustomerID, Exported,
        ''' Version and PaymentReceived. The other twenty accept DBNull.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcSalesInvoiceID = New DataColumn("SalesInvoiceID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            ' Non-nullable columns are read by row getters with no DBNull handling. Keep this flag
            ' and the getter style in step when changing a column.
            Me.m_dcSalesInvoiceID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcSalesInvoiceID)
            Me.m_dcName = New DataColumn("Name", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcName.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcName)
            Me.m_dcDescription = New DataColumn("Description", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcDescription.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcDescription)
            Me.m_dcSalesInvoiceTypeID = New DataColumn("SalesInvoiceTypeID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcSalesInvoiceTypeID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcSalesInvoiceTypeID)
            Me.m_dcInvoiceDate = New DataColumn("InvoiceDate", GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcInvoiceDate.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcInvoiceDate)
            Me.m_dcStatusID = New DataColumn("StatusID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcStatusID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcStatusID)
            Me.m_dcCustomerID = New DataColumn("CustomerID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcCustomerID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcCustomerID)
            Me.m_dcCustomerBillingAddressID = New DataColumn("CustomerBillingAddressID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcCustomerBillingAddressID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCustomerBillingAddressID)
            Me.m_dcCustomerReference = New DataColumn("CustomerReference", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcCustomerReference.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCustomerReference)
            Me.m_dcOrderCategory = New DataColumn("OrderCategory", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcOrderCategory.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcOrderCategory)
            Me.m_dcCurrencyID = New DataColumn("CurrencyID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcCurrencyID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCurrencyID)
            Me.m_dcExchangeRateDate = New DataColumn("ExchangeRateDate", GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcExchangeRateDate.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcExchangeRateDate)
            ' ExchangeRate is the only Double column. Its row property casts the stored value to
            ' Double.
            Me.m_dcExchangeRate = New DataColumn("ExchangeRate", GetType(Double), Nothing, System.Data.MappingType.Element)
            Me.m_dcExchangeRate.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcExchangeRate)
            Me.m_dcPaymentTermsID = New DataColumn("PaymentTermsID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcPaymentTermsID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPaymentTermsID)
            Me.m_dcPaymentDueBy = New DataColumn("PaymentDueBy", GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcPaymentDueBy.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPaymentDueBy)
            Me.m_dcTaxCodeID = New DataColumn("TaxCodeID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcTaxCodeID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTaxCodeID)
            Me.m_dcContractID = New DataColumn("ContractID", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcContractID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcContractID)
            Me.m_dcNotes = New DataColumn("Notes", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcNotes.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcNotes)
            Me.m_dcExported = New DataColumn("Exported", GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcExported.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcExported)
            Me.m_dcExportedBy = New DataColumn("ExportedBy", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcExportedBy.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcExportedBy)
            Me.m_dcExportedOn = New DataColumn("ExportedOn", GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcExportedOn.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcExportedOn)
            Me.m_dcCreatedBy = New DataColumn("CreatedBy", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcCreatedBy.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCreatedBy)
            Me.m_dcCreatedOn = New DataColumn("CreatedOn", GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcCreatedOn.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCreatedOn)
            Me.m_dcUpdatedBy = New DataColumn("UpdatedBy", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcUpdatedBy.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcUpdatedBy)
            Me.m_dcUpdatedOn = New DataColumn("UpdatedOn", GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcUpdatedOn.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcUpdatedOn)
            ' Version is non-nullable like the identifiers above it, so any row added must carry a
            ' value for it.
            Me.m_dcVersion = New DataColumn("Version", GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcVersion.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcVersion)
            Me.m_dcPaymentReceived = New DataColumn("PaymentReceived", GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcPaymentReceived.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcPaymentReceived)
            Me.m_dcPaymentReceivedBy = New DataColumn("PaymentReceivedBy", GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcPaymentReceivedBy.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPaymentReceivedBy)
            Me.m_dcPaymentReceivedOn = New DataColumn("PaymentReceivedOn", GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcPaymentReceivedOn.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPaymentReceivedOn)
        End Sub

        ''' <summary>
        ''' Returns a detached typed row that is not yet in Rows. Every column starts as DBNull
        ''' because none sets a default, so required columns must be set before
        ''' AddSalesInvoiceRow(row). Reading a required property first, such as SalesInvoiceID,
        ''' throws InvalidCastException from the cast.
        ''' </summary>
        Public Function NewSalesInvoiceRow() As clsDrSMSalesInvoice
            Return CType(Me.NewRow, clsDrSMSalesInvoice)
        End Function

        ''' <summary>
        ''' NewRow and data loading call this to create each row. Returning the typed row here is
        ''' what makes the casts in AddSalesInvoiceRow, NewSalesInvoiceRow and the event overrides
        ''' valid.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As DataRow
            Return New clsDrSMSalesInvoice(builder)
        End Function

        ''' <summary>
        ''' Reports the typed row class to the base DataTable so arrays of rows it builds are of
        ''' that type.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrSMSalesInvoice)
        End Function

        ''' <summary>
        ''' The base call runs first, so plain RowChanged subscribers see the change before the
        ''' typed SalesInvoiceRowChanged handlers. e.Action is passed through unchanged, for example
        ''' Add, Change, Commit or Rollback.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent SalesInvoiceRowChanged(Me, New clsDtSMSalesInvoiceRowChangeEventArgs(CType(e.Row, clsDrSMSalesInvoice), e.Action))
        End Sub

        ''' <summary>
        ''' Raised before the change is applied. An exception thrown by a handler propagates back to
        ''' the caller that made the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent SalesInvoiceRowChanging(Me, New clsDtSMSalesInvoiceRowChangeEventArgs(CType(e.Row, clsDrSMSalesInvoice), e.Action))
        End Sub

        ''' <summary>
        ''' Fires after row.Delete, or after accepting a deletion, with the row cast to the typed
        ''' class like the other overrides.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent SalesInvoiceRowDeleted(Me, New clsDtSMSalesInvoiceRowChangeEventArgs(CType(e.Row, clsDrSMSalesInvoice), e.Action))
        End Sub

        ''' <summary>
        ''' Fires before the row is marked deleted, while its values can still be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent SalesInvoiceRowDeleting(Me, New clsDtSMSalesInvoiceRowChangeEventArgs(CType(e.Row, clsDrSMSalesInvoice), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove takes the row out of the table entirely rather than marking it Deleted. A
        ''' removed row is therefore not part of the table's pending changes the way row.Delete
        ''' would leave it.
        ''' </summary>
        Public Sub RemoveSalesInvoiceRow(ByVal row As clsDrSMSalesInvoice)
            Rows.Remove(row)
        End Sub


#End Region

        ''' <summary>
        ''' Signature shared by the typed row events. The event arguments carry the typed row and
        ''' the DataRowAction.
        ''' </summary>
        Public Delegate Sub SalesInvoiceRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtSMSalesInvoiceRowChangeEventArgs)

    End Class

    '''******************************************************************************
    ''' ClassName           : clsDrSMSalesInvoice
    ''' 
    ''' <summary>
    ''' row class..capsule of table row and its defined attributes.  Also maintains a reference
    ''' to the strongly typed table object it belongs to.
    ''' </summary>
    ''' 
    '''******************************************************************************
    Partial Friend Class clsDrSMSalesInvoice
        Inherits DataRow

        ''' <summary>
        ''' The owning table, captured once at construction. Every property below reads its column
        ''' references from it.
        ''' </summary>
        Private m_dtSalesInvoice As clsDtSMSalesInvoice

        'Assign the Table property to the current table instance
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The builder has already attached the row to its table. The cast holds because rows
            ' are created only through the table's NewRowFromBuilder.
            m_dtSalesInvoice = CType(Me.Table, clsDtSMSalesInvoice)
        End Sub

        'Return or set the value for the specified column
        Public Property SalesInvoiceID() As Integer
            Get
                ' No DBNull handling is needed once the row is in the table, because the column
                ' disallows DBNull. On a detached row where the value was never set, the raw
                ' InvalidCastException surfaces.
                Return CType(Me(m_dtSalesInvoice.SalesInvoiceIDColumn), Integer)
            End Get
            Set(ByVal Value As Integer)
                ' Writing through the row indexer raises the column-changing events and rejects a
                ' value the column's Integer type cannot hold.
                Me(m_dtSalesInvoice.SalesInvoiceIDColumn) = Value
            End Set
        End Property

        'Return or set the value for the specified column
        Public Property Name() As String
            Get
                Return CType(Me(m_dtSalesInvoice.NameColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(m_dtSalesInvoice.NameColumn) = Value
            End Set
        End Property

        'Return or set the value for the specified column
        Public Property Description() As String
            Get
                ' Description allows DBNull, and casting DBNull to String throws
                ' InvalidCastException. This getter wraps it so callers see a
                ' StrongTypingException carrying the original exception.
                Try
                    Return CType(Me(m_dtSalesInvoice.DescriptionColumn), String)
                Catch e As InvalidCastException
                    ' The message text names 'dtDataTable' as written. Callers can avoid the
                    ' exception by checking IsDescriptionNull first.
                    Throw New StrongTypingException("The value for column 'Description' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(m_dtSalesInvoice.DescriptionColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Checks against the cached column, so it keeps working however the column is renamed in
        ''' the schema.
        ''' </summary>
        Public Function IsDescriptionNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.DescriptionColumn)
        End Function

        Public Sub SetDescriptionNull()
            ' Stores DBNull explicitly, the only way through this class to clear a nullable column
            ' once set.
            Me(m_dtSalesInvoice.DescriptionColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property SalesInvoiceTypeID() As Integer
            Get
                Return CType(Me(m_dtSalesInvoice.SalesInvoiceTypeIDColumn), Integer)
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtSalesInvoice.SalesInvoiceTypeIDColumn) = Value
            End Set
        End Property

        'Return or set the value for the specified column
        Public Property InvoiceDate() As Date
            Get
                Return CType(Me(m_dtSalesInvoice.InvoiceDateColumn), Date)
            End Get
            Set(ByVal Value As Date)
                Me(m_dtSalesInvoice.InvoiceDateColumn) = Value
            End Set
        End Property

        'Return or set the value for the specified column
        Public Property StatusID() As Integer
            Get
                Return CType(Me(m_dtSalesInvoice.StatusIDColumn), Integer)
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtSalesInvoice.StatusIDColumn) = Value
            End Set
        End Property

        'Return or set the value for the specified column
        Public Property CustomerID() As Integer
            Get
                Return CType(Me(m_dtSalesInvoice.CustomerIDColumn), Integer)
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtSalesInvoice.CustomerIDColumn) = Value
            End Set
        End Property

        'Return or set the value for the specified column
        Public Property CustomerBillingAddressID() As Integer
            Get
                Try
                    ' Same pattern as Description. An Integer column left as DBNull, for example
                    ' on a row created by NewSalesInvoiceRow and never set, ends in
                    ' StrongTypingException here.
                    Return CType(Me(m_dtSalesInvoice.CustomerBillingAddressIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CustomerBillingAddressID' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' There is no way to pass Nothing through this Integer setter.
                ' SetCustomerBillingAddressIDNull is the route to DBNull.
                Me(m_dtSalesInvoice.CustomerBillingAddressIDColumn) = Value
            End Set
        End Property

        Public Function IsCustomerBillingAddressIDNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.CustomerBillingAddressIDColumn)
        End Function

        Public Sub SetCustomerBillingAddressIDNull()
            Me(m_dtSalesInvoice.CustomerBillingAddressIDColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property CustomerReference() As String
            Get
                Try
                    ' The cast fails only on DBNull, since the column is typed String. The catch
                    ' therefore maps exactly the null case.
                    Return CType(Me(m_dtSalesInvoice.CustomerReferenceColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CustomerReference' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(m_dtSalesInvoice.CustomerReferenceColumn) = Value
            End Set
        End Property

        Public Function IsCustomerReferenceNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.CustomerReferenceColumn)
        End Function

        Public Sub SetCustomerReferenceNull()
            Me(m_dtSalesInvoice.CustomerReferenceColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property OrderCategory() As Integer
            Get
                Try
                    ' OrderCategory is held as Integer and follows the same nullable pattern as
                    ' the other optional identifiers.
                    Return CType(Me(m_dtSalesInvoice.OrderCategoryColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'OrderCategory' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtSalesInvoice.OrderCategoryColumn) = Value
            End Set
        End Property

        Public Function IsOrderCategoryNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.OrderCategoryColumn)
        End Function

        Public Sub SetOrderCategoryNull()
            Me(m_dtSalesInvoice.OrderCategoryColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property CurrencyID() As Integer
            Get
                Try
                    ' CurrencyID, ExchangeRateDate and ExchangeRate are each nullable on their
                    ' own. A row may carry a currency with no rate, so each must be checked
                    ' separately.
                    Return CType(Me(m_dtSalesInvoice.CurrencyIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CurrencyID' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtSalesInvoice.CurrencyIDColumn) = Value
            End Set
        End Property

        Public Function IsCurrencyIDNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.CurrencyIDColumn)
        End Function

        Public Sub SetCurrencyIDNull()
            Me(m_dtSalesInvoice.CurrencyIDColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property ExchangeRateDate() As Date
            Get
                Try
                    ' Casting DBNull to Date fails the same way as for the numeric columns, so the
                    ' same wrapping applies.
                    Return CType(Me(m_dtSalesInvoice.ExchangeRateDateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ExchangeRateDate' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(m_dtSalesInvoice.ExchangeRateDateColumn) = Value
            End Set
        End Property

        Public Function IsExchangeRateDateNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.ExchangeRateDateColumn)
        End Function

        Public Sub SetExchangeRateDateNull()
            Me(m_dtSalesInvoice.ExchangeRateDateColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property ExchangeRate() As Double
            Get
                Try
                    ' The stored value is a Double because of the column type. Only DBNull makes
                    ' this cast throw.
                    Return CType(Me(m_dtSalesInvoice.ExchangeRateColumn), Double)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ExchangeRate' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Double)
                Me(m_dtSalesInvoice.ExchangeRateColumn) = Value
            End Set
        End Property

        Public Function IsExchangeRateNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.ExchangeRateColumn)
        End Function

        Public Sub SetExchangeRateNull()
            Me(m_dtSalesInvoice.ExchangeRateColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property PaymentTermsID() As Integer
            Get
                Try
                    ' PaymentTermsID and PaymentDueBy are independent nullable columns. Neither
                    ' setter touches the other.
                    Return CType(Me(m_dtSalesInvoice.PaymentTermsIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PaymentTermsID' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtSalesInvoice.PaymentTermsIDColumn) = Value
            End Set
        End Property

        Public Function IsPaymentTermsIDNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.PaymentTermsIDColumn)
        End Function

        Public Sub SetPaymentTermsIDNull()
            Me(m_dtSalesInvoice.PaymentTermsIDColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property PaymentDueBy() As Date
            Get
                Try
                    Return CType(Me(m_dtSalesInvoice.PaymentDueByColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PaymentDueBy' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me(m_dtSalesInvoice.PaymentDueByColumn) = Value
            End Set
        End Property

        Public Function IsPaymentDueByNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.PaymentDueByColumn)
        End Function

        Public Sub SetPaymentDueByNull()
            Me(m_dtSalesInvoice.PaymentDueByColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property TaxCodeID() As Integer
            Get
                Try
                    ' TaxCodeID is optional in the schema. Callers needing a value should test
                    ' IsTaxCodeIDNull before reading.
                    Return CType(Me(m_dtSalesInvoice.TaxCodeIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'TaxCodeID' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtSalesInvoice.TaxCodeIDColumn) = Value
            End Set
        End Property

        Public Function IsTaxCodeIDNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.TaxCodeIDColumn)
        End Function

        Public Sub SetTaxCodeIDNull()
            Me(m_dtSalesInvoice.TaxCodeIDColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property ContractID() As Integer
            Get
                Try
                    ' ContractID follows the nullable Integer pattern, and AddSalesInvoiceRow's
                    ' value parameter cannot leave it DBNull.
                    Return CType(Me(m_dtSalesInvoice.ContractIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ContractID' in table 'dtDataTable' is DBNull.",
                                              e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtSalesInvoice.ContractIDColumn) = Value
            End Set
        End Property

        Public Function IsContractIDNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.ContractIDColumn)
        End Function

        Public Sub SetContractIDNull()
            Me(m_dtSalesInvoice.ContractIDColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property Notes() As String
            Get
                Try
                    ' Notes is a nullable String. Reading it while DBNull throws
                    ' StrongTypingException rather than returning Nothing.
                    Return CType(Me(m_dtSalesInvoice.NotesColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'Notes' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(m_dtSalesInvoice.NotesColumn) = Value
            End Set
        End Property

        Public Function IsNotesNull() As Boolean
            Return Me.IsNull(m_dtSalesInvoice.NotesColumn)
        End Function

        Public Sub SetNotesNull()
            Me(m_dtSalesInvoice.NotesColumn) = System.Convert.DBNull
        End Sub

        'Return or set the value for the specified column
        Public Property Exported() As Boolean
            Get
                ' Exported is non-nullable, so the getter has no DBNull handling. It relies on
                ' every added row carrying a Boolean here.
                Return CType(Me(m_dtSalesInvoice.ExportedColumn), Boolean)
            End Get
            Set(ByVal Value As Boolean)
                Me(m_dtSalesInvoice.ExportedColumn) = Value
            End Set
        End Property

    End Class

End Class
