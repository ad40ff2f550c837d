Option Strict Off
Option Explicit On


Partial Friend NotInheritable Class clsDbSMCustomer

    Partial Friend Class clsDrSMCustomer
        Inherits DataRow

        ''' <summary>
        ''' The column can be null. Reading DBNull makes the Integer cast throw, so callers should
        ''' test IsCustomerTypeIDNull first.
        ''' </summary>
        Public Property CustomerTypeID() As Integer
            Get
                ' The row indexer returns Object, and CType converts it back at run time: a cell
                ' holding a boxed Integer such as 42 returns 42. A DBNull cell fails the
                ' conversion, and the Catch below rethrows that failure with the column name in
                ' the message.
                Try
                    Return CType(Me(Me.m_dtCustomer.CustomerTypeIDColumn), Integer)
                Catch e As InvalidCastException
                    ' Only InvalidCastException is wrapped, and the original is kept as the inner
                    ' exception. Other conversion errors propagate unchanged.
                    Throw New StrongTypingException("The value for column 'CustomerTypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' Writing through the DataRow indexer takes the row's normal change path, so the
                ' table's column-change events and its type and constraint checks apply to this
                ' value. An Integer argument can never be DBNull, so SetCustomerTypeIDNull is the
                ' only way to empty the cell.
                Me(Me.m_dtCustomer.CustomerTypeIDColumn) = Value
            End Set
        End Property

        Public Function IsCustomerTypeIDNull() As Boolean
            ' DataRow.IsNull with a column object checks the same default row version that the
            ' indexer in the getter reads, so this test and a following read agree.
            Return Me.IsNull(Me.m_dtCustomer.CustomerTypeIDColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull, which is the value IsCustomerTypeIDNull tests for.
        ''' </summary>
        Public Sub SetCustomerTypeIDNull()
            ' Convert.DBNull is the same object as DBNull.Value, the marker DataRow keeps for an
            ' empty cell.
            Me(Me.m_dtCustomer.CustomerTypeIDColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same null pattern as the other columns. A null date throws StrongTypingException rather
        ''' than returning a default date.
        ''' </summary>
        Public Property UpdatedOn() As Date
            Get
                Try
                    ' Example: a cell holding a boxed Date is returned unchanged. A DBNull cell
                    ' ends in the rethrow below, whose message names UpdatedOn, so a caller can
                    ' tell which column was empty.
                    Return CType(Me(Me.m_dtCustomer.UpdatedOnColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'UpdatedOn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                ' Date is a value type, so passing Nothing here arrives as Date.MinValue and is
                ' stored as a real date. Only SetUpdatedOnNull makes IsUpdatedOnNull return True.
                Me(Me.m_dtCustomer.UpdatedOnColumn) = Value
            End Set
        End Property

        Public Function IsUpdatedOnNull() As Boolean
            ' Call this before reading UpdatedOn whenever a row may lack the value, because the
            ' getter has no fallback date.
            Return Me.IsNull(Me.m_dtCustomer.UpdatedOnColumn)
        End Function

        Public Sub SetUpdatedOnNull()
            Me(Me.m_dtCustomer.UpdatedOnColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The string columns follow the same rule: DBNull is not turned into Nothing or an empty
        ''' string, it throws.
        ''' </summary>
        Public Property UpdatedBy() As String
            Get
                Try
                    ' An empty string stored in the cell reads back as an empty string. Only
                    ' DBNull reaches the Catch.
                    Return CType(Me(Me.m_dtCustomer.UpdatedByColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'UpdatedBy' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' The string is stored as given. No trimming or length handling happens here, so
                ' any limit on the column is enforced by the DataRow or the table, not by this
                ' setter.
                Me(Me.m_dtCustomer.UpdatedByColumn) = Value
            End Set
        End Property

        Public Function IsUpdatedByNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.UpdatedByColumn)
        End Function

        Public Sub SetUpdatedByNull()
            Me(Me.m_dtCustomer.UpdatedByColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property CreatedOn() As Date
            Get
                Try
                    ' CreatedOn and UpdatedOn are separate cells. Nothing here links them, so a
                    ' row can hold one date and have the other null.
                    Return CType(Me(Me.m_dtCustomer.CreatedOnColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CreatedOn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                ' As with UpdatedOn, a Date argument can't express null. Use SetCreatedOnNull to
                ' clear the cell.
                Me(Me.m_dtCustomer.CreatedOnColumn) = Value
            End Set
        End Property

        Public Function IsCreatedOnNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.CreatedOnColumn)
        End Function

        Public Sub SetCreatedOnNull()
            Me(Me.m_dtCustomer.CreatedOnColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property CreatedBy() As String
            Get
                Try
                    ' Same conversion path as UpdatedBy: a stored string is returned as is, and
                    ' DBNull is wrapped in StrongTypingException.
                    Return CType(Me(Me.m_dtCustomer.CreatedByColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CreatedBy' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtCustomer.CreatedByColumn) = Value
            End Set
        End Property

        Public Function IsCreatedByNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.CreatedByColumn)
        End Function

        Public Sub SetCreatedByNull()
            Me(Me.m_dtCustomer.CreatedByColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' There is no Try and no null pair here. A DBNull surfaces as a plain
        ''' InvalidCastException, not a StrongTypingException.
        ''' </summary>
        Public Property Version() As Integer
            Get
                ' There is no IsVersionNull, so code that may meet a row without a Version value
                ' must call DataRow.IsNull on the Version column itself, or handle the
                ' InvalidCastException.
                Return CType(Me(Me.m_dtCustomer.VersionColumn), Integer)
            End Get
            Set(ByVal Value As Integer)
                ' The given Integer is written as is. Nothing here increments it or compares it
                ' with the previous value.
                Me(Me.m_dtCustomer.VersionColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts only 0 to 255. A larger stored number would raise OverflowException
        ''' on read, which is not wrapped.
        ''' </summary>
        Public Property System() As Byte
            Get
                Try
                    ' A boxed Byte such as 7 comes back unchanged. The only failure that gets
                    ' wrapped is the DBNull cast.
                    Return CType(Me(Me.m_dtCustomer.SystemColumn), Byte)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'System' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Byte)
                ' Because the parameter is a Byte, a caller that converts 300 to Byte fails before
                ' this setter runs.
                Me(Me.m_dtCustomer.SystemColumn) = Value
            End Set
        End Property

        Public Function IsSystemNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.SystemColumn)
        End Function

        Public Sub SetSystemNull()
            Me(Me.m_dtCustomer.SystemColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' ExternalReference can be null and follows the same pattern as the other string columns.
        ''' </summary>
        Public Property ExternalReference() As String
            Get
                Try
                    ' Follows the same flow as the other string getters: a stored value is
                    ' returned as is, and DBNull becomes StrongTypingException.
                    Return CType(Me(Me.m_dtCustomer.ExternalReferenceColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ExternalReference' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Writing a string here leaves IsExternalReferenceNull False. Only
                ' SetExternalReferenceNull makes it True again.
                Me(Me.m_dtCustomer.ExternalReferenceColumn) = Value
            End Set
        End Property

        Public Function IsExternalReferenceNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.ExternalReferenceColumn)
        End Function

        Public Sub SetExternalReferenceNull()
            Me(Me.m_dtCustomer.ExternalReferenceColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Like Version, this property has no null helpers, and reading DBNull throws
        ''' InvalidCastException directly.
        ''' </summary>
        Public Property CurrencyID() As Integer
            Get
                ' With no Try, a DBNull cell surfaces as the raw conversion error, and no message
                ' names CurrencyID.
                Return CType(Me(Me.m_dtCustomer.CurrencyIDColumn), Integer)
            End Get
            Set(ByVal Value As Integer)
                ' Because there is no SetCurrencyIDNull, this typed row gives no way to clear the
                ' cell once it has been set.
                Me(Me.m_dtCustomer.CurrencyIDColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' TaxCodeID and PaymentTermsID each have their own null flag, so either can be absent
        ''' independently of the other.
        ''' </summary>
        Public Property TaxCodeID() As Integer
            Get
                Try
                    ' The cast and wrap are the same as for CustomerTypeID. Test IsTaxCodeIDNull
                    ' before reading.
                    Return CType(Me(Me.m_dtCustomer.TaxCodeIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'TaxCodeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' Setting TaxCodeID has no effect on PaymentTermsID or on their null flags.
                Me(Me.m_dtCustomer.TaxCodeIDColumn) = Value
            End Set
        End Property

        Public Function IsTaxCodeIDNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.TaxCodeIDColumn)
        End Function

        Public Sub SetTaxCodeIDNull()
            Me(Me.m_dtCustomer.TaxCodeIDColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property PaymentTermsID() As Integer
            Get
                Try
                    ' A DBNull PaymentTermsID throws even when TaxCodeID holds a value, because
                    ' each getter checks only its own cell.
                    Return CType(Me(Me.m_dtCustomer.PaymentTermsIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PaymentTermsID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(Me.m_dtCustomer.PaymentTermsIDColumn) = Value
            End Set
        End Property

        Public Function IsPaymentTermsIDNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.PaymentTermsIDColumn)
        End Function

        Public Sub SetPaymentTermsIDNull()
            Me(Me.m_dtCustomer.PaymentTermsIDColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Each EDI column has its own null flag, so a row can hold some EDI values and not others.
        ''' Check each one before reading it.
        ''' </summary>
        Public Property EDIFileFormat() As Integer
            Get
                Try
                    ' The number is returned as stored. Nothing here checks it against a list of
                    ' allowed formats.
                    Return CType(Me(Me.m_dtCustomer.EDIFileFormatColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'EDIFileFormat' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' Any Integer is accepted, including 0 and negative numbers.
                Me(Me.m_dtCustomer.EDIFileFormatColumn) = Value
            End Set
        End Property

        Public Function IsEDIFileFormatNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.EDIFileFormatColumn)
        End Function

        Public Sub SetEDIFileFormatNull()
            Me(Me.m_dtCustomer.EDIFileFormatColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property EDIReference() As String
            Get
                Try
                    ' Returns the stored text unchanged, with DBNull wrapped like the other string
                    ' columns.
                    Return CType(Me(Me.m_dtCustomer.EDIReferenceColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'EDIReference' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtCustomer.EDIReferenceColumn) = Value
            End Set
        End Property

        Public Function IsEDIReferenceNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.EDIReferenceColumn)
        End Function

        Public Sub SetEDIReferenceNull()
            Me(Me.m_dtCustomer.EDIReferenceColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property EDIEMail() As String
            Get
                Try
                    ' The address text is not parsed or validated on read. It is returned exactly
                    ' as stored.
                    Return CType(Me(Me.m_dtCustomer.EDIEMailColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'EDIEMail' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' No format check is done on write either. Any string, including an empty one, is
                ' stored and reads back the same.
                Me(Me.m_dtCustomer.EDIEMailColumn) = Value
            End Set
        End Property

        Public Function IsEDIEMailNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.EDIEMailColumn)
        End Function

        Public Sub SetEDIEMailNull()
            Me(Me.m_dtCustomer.EDIEMailColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property EDISubjectHeaderSuffix() As String
            Get
                Try
                    ' An empty suffix and a missing suffix stay different here: empty reads back
                    ' as empty text, and missing throws.
                    Return CType(Me(Me.m_dtCustomer.EDISubjectHeaderSuffixColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'EDISubjectHeaderSuffix' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtCustomer.EDISubjectHeaderSuffixColumn) = Value
            End Set
        End Property

        Public Function IsEDISubjectHeaderSuffixNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.EDISubjectHeaderSuffixColumn)
        End Function

        Public Sub SetEDISubjectHeaderSuffixNull()
            ' After this call IsEDISubjectHeaderSuffixNull returns True, and the getter throws
            ' until a string is written again.
            Me(Me.m_dtCustomer.EDISubjectHeaderSuffixColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the row and the DataRowAction for one row-change event. Both are fixed at
    ''' construction and exposed read-only.
    ''' </summary>
    Friend Class clsDtSMCustomerRowChangeEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Holds the typed row the event concerns. It is set only in the constructor, so the value
        ''' never changes for the life of the args object.
        ''' </summary>
        Private eventRow As clsDrSMCustomer

        ''' <summary>
        ''' Holds which DataRowAction raised the event, for example Add, Change or Delete.
        ''' </summary>
        Private eventAction As DataRowAction

        ''' <summary>
        ''' The row is stored as given. Nothing is not rejected here.
        ''' </summary>
        Public Sub New(ByVal row As clsDrSMCustomer, ByVal action As DataRowAction)
            ' The base EventArgs constructor carries no data. Everything the handler needs is in
            ' the two fields assigned next.
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' Returns the stored reference, not a copy, so a handler that edits this row edits the row
        ''' in its table.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrSMCustomer
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' Handlers use this value to tell apart the kinds of change that share one event, such as
        ''' an added row and a deleted one.
        ''' </summary>
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class

End Class
