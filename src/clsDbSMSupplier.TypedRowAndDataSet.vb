' Gives typed access to a single supplier table. A DataRow subclass exposes each supplier column
' as a typed property, with a matching null test and null-setter. An event-args class carries a
' row and its DataRowAction, and a DataSet subclass owns the table named "Supplier". The DataSet
' builds that table in InitClass and keeps its cached dtSupplier field in step through InitVars,
' which runs after a table is removed, after cloning and after schema-bearing input is read. When
' XML or serialized input carries its own schema, that input is first read into a plain DataSet,
' its "Supplier" table is wrapped in the typed table, and everything else is merged in with
' MissingSchemaAction.Add.
Option Strict On
Option Explicit On 

Partial Friend NotInheritable Class clsDbSMSupplier

    Partial Friend Class clsDrSMSupplier
        Inherits DataRow

        Public Property POEDIEmail As String
            Get
                ' A DBNull cell cannot be cast to String, so the InvalidCastException is rethrown
                ' as StrongTypingException with the original as its inner exception; callers
                ' should check IsPOEDIEmailNull before reading.
                Try
                    Return CType(Me(Me.m_dtSupplier.POEDIEmailColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POEDIEmail' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSupplier.POEDIEmailColumn) = value
            End Set
        End Property

        Public Function IsPOEDIEmailNull() As Boolean
            Return Me.IsNull(Me.m_dtSupplier.POEDIEmailColumn)
        End Function

        Public Sub SetPOEDIEmailNull()
            ' Storing DBNull, not an empty string, is what makes IsPOEDIEmailNull return True and
            ' makes the getter throw afterwards.
            Me(Me.m_dtSupplier.POEDIEmailColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property POEDIInterfaceOut As Integer
            Get
                Try
                    ' The Integer getters fail the same way on DBNull, so a null interface value
                    ' never comes back as 0; test IsPOEDIInterfaceOutNull first.
                    Return CType(Me(Me.m_dtSupplier.POEDIInterfaceOutColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POEDIInterfaceOut' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtSupplier.POEDIInterfaceOutColumn) = value
            End Set
        End Property

        Public Function IsPOEDIInterfaceOutNull() As Boolean
            Return Me.IsNull(Me.m_dtSupplier.POEDIInterfaceOutColumn)
        End Function

        Public Sub SetPOEDIInterfaceOutNull()
            Me(Me.m_dtSupplier.POEDIInterfaceOutColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property POEDIInterfaceIn As Integer
            Get
                Try
                    ' Same rule as POEDIInterfaceOut: a DBNull cell raises StrongTypingException
                    ' instead of returning a default.
                    Return CType(Me(Me.m_dtSupplier.POEDIInterfaceInColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POEDIInterfaceIn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtSupplier.POEDIInterfaceInColumn) = value
            End Set
        End Property

        Public Function IsPOEDIInterfaceInNull() As Boolean
            Return Me.IsNull(Me.m_dtSupplier.POEDIInterfaceInColumn)
        End Function

        Public Sub SetPOEDIInterfaceInNull()
            Me(Me.m_dtSupplier.POEDIInterfaceInColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property POEDIReferenceReturn As String
            Get
                Try
                    Return CType(Me(Me.m_dtSupplier.POEDIReferenceReturnColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POEDIReferenceReturn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSupplier.POEDIReferenceReturnColumn) = value
            End Set
        End Property

        Public Function IsPOEDIReferenceReturnNull() As Boolean
            Return Me.IsNull(Me.m_dtSupplier.POEDIReferenceReturnColumn)
        End Function

        Public Sub SetPOEDIReferenceReturnNull()
            Me(Me.m_dtSupplier.POEDIReferenceReturnColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property POEDIEmailReturn As String
            Get
                Try
                    Return CType(Me(Me.m_dtSupplier.POEDIEmailReturnColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POEDIEmailReturn' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSupplier.POEDIEmailReturnColumn) = value
            End Set
        End Property

        Public Function IsPOEDIEmailReturnNull() As Boolean
            Return Me.IsNull(Me.m_dtSupplier.POEDIEmailReturnColumn)
        End Function

        Public Sub SetPOEDIEmailReturnNull()
            Me(Me.m_dtSupplier.POEDIEmailReturnColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property FacilityID As Integer
            Get
                Try
                    ' A DBNull FacilityID raises StrongTypingException rather than yielding 0, so
                    ' 0 and "no facility" stay distinct.
                    Return CType(Me(Me.m_dtSupplier.FacilityIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'FacilityID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtSupplier.FacilityIDColumn) = value
            End Set
        End Property

        Public Function IsFacilityIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSupplier.FacilityIDColumn)
        End Function

        Public Sub SetFacilityIDNull()
            Me(Me.m_dtSupplier.FacilityIDColumn) = Global.System.Convert.DBNull
        End Sub


        Public Property IsEstimateSupplier As Boolean
            Get
                Try
                    ' A DBNull cell throws here instead of reading as False;
                    ' IsIsEstimateSupplierNull tells "not set" apart from False.
                    Return CType(Me(Me.m_dtSupplier.IsEstimateSupplierColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'IsEstimateSupplier' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSupplier.IsEstimateSupplierColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The doubled "Is" comes from applying the Is&lt;column&gt;Null pattern to a column whose
        ''' name already starts with Is.
        ''' </summary>
        Public Function IsIsEstimateSupplierNull() As Boolean
            Return Me.IsNull(Me.m_dtSupplier.IsEstimateSupplierColumn)
        End Function

        Public Sub SetIsEstimateSupplierNull()
            Me(Me.m_dtSupplier.IsEstimateSupplierColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Carries the row and the DataRowAction to handlers of the SupplierRowChangeEventHandler
    ''' delegate declared on the DataSet.
    ''' </summary>
    Friend Class clsDtSMSupplierRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrSMSupplier
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Both values are stored as given, with no checks, so Row can be Nothing if the caller
        ''' passes Nothing.
        ''' </summary>
        Public Sub New(ByVal row As clsDrSMSupplier, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrSMSupplier
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class

End Class

#Region " TYPED DATASET "
    '''<summary>
    '''Represents the strongly named DataSet class.
    '''</summary>
    Friend Class clsDsSMSupplier
        Inherits DataSet

        ''' <summary>
        ''' Cached reference to the typed table in Tables; InitVars refreshes it and sets it to
        ''' Nothing when no "Supplier" table is present.
        ''' </summary>
        Private dtSupplier As clsDbSMSupplier.clsDtSMSupplier

        ''' <summary>
        ''' Starts as IncludeSchema; InitClass sets it again and Clone copies it to the clone.
        ''' </summary>
        Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

        <System.Diagnostics.DebuggerStepThrough()> _
        Public Sub New()
            MyBase.New()
            ' BeginInit/EndInit wrap InitClass, so the table is added as one initialization step.
            Me.BeginInit()
            Me.InitClass()
            ' The handlers are attached after InitClass, so adding the Supplier table there raises
            ' no SchemaChanged call.
            Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
            Me.EndInit()
        End Sub
        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The False argument stops the base class from building the schema itself; the
            ' branches below restore it from the serialized data.
            MyBase.New(info, context, False)
            ' In binary form the base constructor has already restored the tables, so only the
            ' field is rebound; the False leaves the table's own InitVars uncalled.
            If (Me.IsBinarySerialized(info, context) = True) Then
                Me.InitVars(False)
                Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
                AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
                AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
                Return
            End If
            ' For XML serialization the schema travels as a string under the "XmlSchema" key.
            Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
            If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
                Dim ds As New System.Data.DataSet()
                ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
                ' If the stored schema has no "Supplier" table, none is added and InitVars leaves
                ' dtSupplier as Nothing.
                If (Not (ds.Tables("Supplier")) Is Nothing) Then
                    Me.Tables.Add(New clsDbSMSupplier.clsDtSMSupplier(ds.Tables("Supplier")))
                End If
                Me.DataSetName = ds.DataSetName
                Me.Prefix = ds.Prefix
                Me.Namespace = ds.Namespace
                Me.Locale = ds.Locale
                Me.CaseSensitive = ds.CaseSensitive
                Me.EnforceConstraints = ds.EnforceConstraints
                ' Merge with MissingSchemaAction.Add brings over the remaining schema, such as
                ' other tables and relations, that the typed table did not cover.
                Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
                Me.InitVars()
            Else
                Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            End If
            ' Row data is loaded only after the schema is in place, so values land in the typed
            ' table's columns.
            Me.GetSerializationData(info, context)
            Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        End Sub

        <System.ComponentModel.Browsable(False), _
        System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Supplier() As clsDbSMSupplier.clsDtSMSupplier
            Get
                Return Me.dtSupplier
            End Get
        End Property

        <System.ComponentModel.BrowsableAttribute(True), _
        System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
            Get
                Return Me._schemaSerializationMode
            End Get
            Set(ByVal value As System.Data.SchemaSerializationMode)
                Me._schemaSerializationMode = value
            End Set
        End Property

        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
            Get
                Return MyBase.Tables
            End Get
        End Property

        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
            Get
                Return MyBase.Relations
            End Get
        End Property

        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub InitializeDerivedDataSet()
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Public Overrides Function Clone() As System.Data.DataSet
            ' The base Clone returns an instance of this class with the schema copied; InitVars
            ' then points the clone's field at the clone's own "Supplier" table.
            Dim cln As clsDsSMSupplier = CType(MyBase.Clone, clsDsSMSupplier)
            cln.InitVars()
            cln.SchemaSerializationMode = Me.SchemaSerializationMode
            Return cln
        End Function

        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Function ShouldSerializeTables() As Boolean
            ' Returning False here and for Relations keeps the designer from writing out the
            ' collections, since InitClass rebuilds them.
            Return False
        End Function

        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Function ShouldSerializeRelations() As Boolean
            Return False
        End Function

        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
            If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
                ' Reset drops the current schema and data, so the incoming schema replaces the
                ' existing tables instead of merging into them.
                Me.Reset()
                Dim ds As New System.Data.DataSet()
                ds.ReadXml(reader)
                If (Not (ds.Tables("Supplier")) Is Nothing) Then
                    Me.Tables.Add(New clsDbSMSupplier.clsDtSMSupplier(ds.Tables("Supplier")))
                End If
                Me.DataSetName = ds.DataSetName
                Me.Prefix = ds.Prefix
                Me.Namespace = ds.Namespace
                Me.Locale = ds.Locale
                Me.CaseSensitive = ds.CaseSensitive
                Me.EnforceConstraints = ds.EnforceConstraints
                Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
                Me.InitVars()
            Else
                ' Without an embedded schema, the XML is read into the existing typed schema and
                ' the field is then rebound.
                Me.ReadXml(reader)
                Me.InitVars()
            End If
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
            Dim stream As New System.IO.MemoryStream()
            Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
            ' The stream must be rewound after WriteXmlSchema, or XmlSchema.Read would start at
            ' the end and find nothing.
            stream.Position = 0
            Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
        End Function

        <System.Diagnostics.DebuggerStepThrough()> _
        Friend Overloads Sub InitVars()
            Me.InitVars(True)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Friend Overloads Sub InitVars(ByVal initTable As Boolean)
            ' The table is looked up by name; the result is Nothing if it is absent, and the CType
            ' fails if a "Supplier" table exists but is not the typed class.
            Me.dtSupplier = CType(MyBase.Tables("Supplier"), clsDbSMSupplier.clsDtSMSupplier)
            If (initTable = True) Then
                ' Guards the table-level InitVars call so a missing table leaves the field as
                ' Nothing without a null call.
                If (Not (Me.dtSupplier) Is Nothing) Then
                    Me.dtSupplier.InitVars()
                End If
            End If
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitClass()
            ' The namespace set here becomes the target namespace that GetTypedDataSetSchema looks
            ' for in the schema set.
            Me.DataSetName = "Supplier"
            Me.Prefix = ""
            Me.Namespace = "http://tempuri.org/Supplier.xsd"
            Me.EnforceConstraints = True
            Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
            Me.dtSupplier = New clsDbSMSupplier.clsDtSMSupplier()
            Me.Tables.Add(Me.dtSupplier)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Function ShouldSerializeSupplier() As Boolean
            ' Returns False so the designer does not serialize the Supplier property separately.
            Return False
        End Function

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
            ' Only removals trigger a rebind, so dtSupplier never keeps pointing at a table that
            ' has left the collection; additions are picked up by explicit InitVars calls.
            If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
                Me.InitVars()
            End If
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim ds As New clsDsSMSupplier()
            Dim type As New System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As New System.Xml.Schema.XmlSchemaSequence()
            Dim any As New System.Xml.Schema.XmlSchemaAny()
            any.Namespace = ds.Namespace
            sequence.Items.Add(any)
            type.Particle = sequence
            Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Schemas already present for the namespace are compared byte for byte with this
            ' DataSet's written schema to avoid adding a duplicate.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As New System.IO.MemoryStream()
                Dim s2 As New System.IO.MemoryStream()
                Try
                    Dim schema As System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                        ' s2 is emptied and reused for each candidate, so its length reflects only
                        ' the current schema.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' The cheap length check comes first; a 500-byte schema is compared byte
                        ' by byte only against candidates that are also 500 bytes.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0

                            ' Each ReadByte call advances both streams; the loop stops at the
                            ' first differing byte or when s1 runs out.
                            Do While ((s1.Position <> s1.Length) _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                ' Do nothing. 
                            Loop

                            ' s1 reaching its end means every byte matched, so the existing schema
                            ' is kept and nothing is added.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If

                    Loop
                Finally
                    ' The Finally block closes both streams on every exit, including the early
                    ' Return on a match.
                    If (Not (s1) Is Nothing) Then
                        s1.Close()
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close()
                    End If
                End Try
            End If
            ' Runs when the namespace is absent or no existing schema matched byte for byte.
            xs.Add(dsSchema)
            Return type
        End Function

        ''' <summary>
        ''' Event handler type that receives clsDtSMSupplierRowChangeEventArgs.
        ''' </summary>
        Public Delegate Sub SupplierRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSMSupplier.clsDtSMSupplierRowChangeEventArgs)

    End Class
#End Region
