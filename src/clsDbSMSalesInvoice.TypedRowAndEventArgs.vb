Partial Friend NotInheritable Class clsDbSMSalesInvoice

    Partial Friend Class clsDrSMSalesInvoice
        Inherits DataRow

#Region "Audit Properties"
        ''' <summary>
        ''' Each nullable column below has the same three members: a typed property that reads and
        ''' writes the cell through the column object held by m_dtSalesInvoice, an Is...Null test
        ''' and a Set...Null clear. For a safe read, test first, for example If Not
        ''' row.IsExportedByNull() Then name = row.ExportedBy.
        ''' </summary>
        Public Property ExportedBy() As String
            Get
                ' A DBNull cell makes CType throw InvalidCastException. It is rethrown as
                ' StrongTypingException with the cast error as the inner exception, so call
                ' IsExportedByNull before reading.
                Try
                    Return CType(Me(Me.m_dtSalesInvoice.ExportedByColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ExportedBy' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' The write goes through the DataRow indexer, so the owning table's column-change
                ' events fire. An Unchanged row becomes Modified, and an Added row stays Added.
                Me(Me.m_dtSalesInvoice.ExportedByColumn) = value
            End Set
        End Property
        ''' <summary>
        ''' IsNull checks the row's current value for DBNull and does not throw on an empty cell, so
        ''' it is the guard to call before the getter.
        ''' </summary>
        Public Function IsExportedByNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesInvoice.ExportedByColumn)
        End Function
        Public Sub SetExportedByNull()
            ' Use this to clear the cell. Afterwards IsExportedByNull returns True and the getter
            ' throws.
            Me(Me.m_dtSalesInvoice.ExportedByColumn) = System.Convert.DBNull
        End Sub
        Public Property ExportedOn() As Date
            Get
                ' Date is a value type and cannot hold DBNull, so an empty cell always throws
                ' here. Test IsExportedOnNull first.
                Try
                    Return CType(Me(Me.m_dtSalesInvoice.ExportedOnColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ExportedOn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                ' The parameter is a Date, so this setter can never store an empty value.
                ' SetExportedOnNull is the only member here that clears the cell.
                Me(Me.m_dtSalesInvoice.ExportedOnColumn) = value
            End Set
        End Property
        Public Function IsExportedOnNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesInvoice.ExportedOnColumn)
        End Function
        ''' <summary>
        ''' It assigns System.Convert.DBNull, the marker that IsNull tests for, rather than a
        ''' default Date such as Date.MinValue, which would count as a real value.
        ''' </summary>
        Public Sub SetExportedOnNull()
            Me(Me.m_dtSalesInvoice.ExportedOnColumn) = System.Convert.DBNull
        End Sub
        ''' <summary>
        ''' CreatedBy and CreatedOn are separate cells, so setting or clearing one leaves the other
        ''' as it was.
        ''' </summary>
        Public Property CreatedBy() As String
            Get
                Try
                    Return CType(Me(Me.m_dtSalesInvoice.CreatedByColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CreatedBy' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSalesInvoice.CreatedByColumn) = value
            End Set
        End Property
        Public Function IsCreatedByNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesInvoice.CreatedByColumn)
        End Function
        Public Sub SetCreatedByNull()
            Me(Me.m_dtSalesInvoice.CreatedByColumn) = System.Convert.DBNull
        End Sub
        Public Property CreatedOn() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtSalesInvoice.CreatedOnColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CreatedOn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtSalesInvoice.CreatedOnColumn) = value
            End Set
        End Property
        Public Function IsCreatedOnNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesInvoice.CreatedOnColumn)
        End Function
        Public Sub SetCreatedOnNull()
            Me(Me.m_dtSalesInvoice.CreatedOnColumn) = System.Convert.DBNull
        End Sub
        ''' <summary>
        ''' These setters only write their own cell. Nothing in these properties stamps UpdatedBy or
        ''' UpdatedOn or changes Version when another column is written, so callers must assign each
        ''' one explicitly.
        ''' </summary>
        Public Property UpdatedBy() As String
            Get
                Try
                    Return CType(Me(Me.m_dtSalesInvoice.UpdatedByColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'UpdatedBy' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSalesInvoice.UpdatedByColumn) = value
            End Set
        End Property
        Public Function IsUpdatedByNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesInvoice.UpdatedByColumn)
        End Function
        Public Sub SetUpdatedByNull()
            Me(Me.m_dtSalesInvoice.UpdatedByColumn) = System.Convert.DBNull
        End Sub
        Public Property UpdatedOn() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtSalesInvoice.UpdatedOnColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'UpdatedOn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtSalesInvoice.UpdatedOnColumn) = value
            End Set
        End Property
        Public Function IsUpdatedOnNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesInvoice.UpdatedOnColumn)
        End Function
        Public Sub SetUpdatedOnNull()
            Me(Me.m_dtSalesInvoice.UpdatedOnColumn) = System.Convert.DBNull
        End Sub
        ''' <summary>
        ''' There is no Try here and no IsVersionNull or SetVersionNull. A DBNull cell surfaces as a
        ''' plain InvalidCastException from CType.
        ''' </summary>
        Public Property Version() As Integer
            Get
                ' CType from Object goes through the Visual Basic runtime conversion, so a cell
                ' holding another numeric or string value is converted to Integer. A value outside
                ' the Integer range, such as 3000000000, raises OverflowException.
                Return CType(Me(Me.m_dtSalesInvoice.VersionColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                ' The value is stored exactly as given. Nothing here increments it.
                Me(Me.m_dtSalesInvoice.VersionColumn) = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Like Version, a DBNull cell throws a plain InvalidCastException, and no null test or
        ''' clear method exists.
        ''' </summary>
        Public Property PaymentReceived() As Boolean
            Get
                ' CType to Boolean through the Visual Basic runtime converts numbers as well: 0
                ' becomes False and any other number, such as 5, becomes True. The strings "True"
                ' and "False" are also accepted.
                Return CType(Me(Me.m_dtSalesInvoice.PaymentReceivedColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSalesInvoice.PaymentReceivedColumn) = value
            End Set
        End Property
        ''' <summary>
        ''' The row does not tie this column or PaymentReceivedOn to PaymentReceived. Each is set or
        ''' cleared on its own.
        ''' </summary>
        Public Property PaymentReceivedBy() As String
            Get
                Try
                    Return CType(Me(Me.m_dtSalesInvoice.PaymentReceivedByColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PaymentReceivedBy' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSalesInvoice.PaymentReceivedByColumn) = value
            End Set
        End Property
        Public Function IsPaymentReceivedByNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesInvoice.PaymentReceivedByColumn)
        End Function
        Public Sub SetPaymentReceivedByNull()
            Me(Me.m_dtSalesInvoice.PaymentReceivedByColumn) = System.Convert.DBNull
        End Sub
        Public Property PaymentReceivedOn() As Date
            Get
                ' An empty cell throws StrongTypingException. Check IsPaymentReceivedOnNull first.
                Try
                    Return CType(Me(Me.m_dtSalesInvoice.PaymentReceivedOnColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PaymentReceivedOn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtSalesInvoice.PaymentReceivedOnColumn) = value
            End Set
        End Property
        Public Function IsPaymentReceivedOnNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesInvoice.PaymentReceivedOnColumn)
        End Function
        Public Sub SetPaymentReceivedOnNull()
            Me(Me.m_dtSalesInvoice.PaymentReceivedOnColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the changed row and its DataRowAction, such as Add, Change or Delete, to handlers of
    ''' SalesInvoiceRowChangeEventHandler.
    ''' </summary>
    Friend Class clsDtSMSalesInvoiceRowChangeEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' This field holds a reference to the row object, not a snapshot. Reading it after the
        ''' event shows the row's current values, including any later edits.
        ''' </summary>
        Private eventRow As clsDrSMSalesInvoice
        ''' <summary>
        ''' DataRowAction is an enum, so the action is copied by value and keeps the value given
        ''' when the arguments were built.
        ''' </summary>
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores both values once. Row and Action are read-only afterwards.
        ''' </summary>
        Public Sub New(ByVal row As clsDrSMSalesInvoice, ByVal action As DataRowAction)
            MyBase.New()
            ' No check is made here, so a Nothing row is stored and later returned by Row as
            ' Nothing.
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' Returns the row passed to the constructor. A handler that writes through it changes the
        ''' underlying row, which can raise further change events on its table.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrSMSalesInvoice
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' Handlers branch on this value. Once a delete has taken effect, reading the row's typed
        ''' properties throws DeletedRowInaccessibleException, because they read the current
        ''' version.
        ''' </summary>
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

End Class
