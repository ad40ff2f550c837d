''' <summary>
''' Typed DataSet holding one SalesInvoice table, exposed through a strongly typed property backed
''' by a private field. Every construction path (new, deserialized, cloned, read from XML) must end
''' by calling InitVars so that the field points at the table actually in the Tables collection.
''' Handlers on the table and relation collections call InitVars again after a removal so the field
''' never points at a detached table. The schema serialization mode sits in its own field and
''' decides whether incoming XML or serialized data carries a schema that must be rebuilt into the
''' typed table.
''' </summary>
Friend Class clsDsSMSalesInvoice
  Inherits DataSet

  Private dtSalesInvoice As clsDbSMSalesInvoice.clsDtSMSalesInvoice

  ''' <summary>
  ''' Starts as IncludeSchema and is reset to it by InitClass; Clone copies it by hand because base
  ''' cloning does not see this private field.
  ''' </summary>
  Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

#Region "Constructors and ADO.Net Methods"

  <System.Diagnostics.DebuggerStepThrough()>
  Public Sub New()
    MyBase.New()
    Me.BeginInit()
    Me.InitClass()
    ' Added after InitClass so building the initial table does not fire SchemaChanged.
    AddHandler Me.Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
    AddHandler Me.Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
    Me.EndInit()
  End Sub

  <System.Diagnostics.DebuggerStepThrough()>
  Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
    ' The False argument stops the base from loading the schema itself; the branches below do it
    ' so the typed table class is used.
    MyBase.New(info, context, False)
    If (Me.IsBinarySerialized(info, context) = True) Then
      'setting the flag to false to do not use XmlReadMode.IgnoreSchema on ReadXml in the special case of Merge.
      Me.InitVars(False)
      AddHandler Me.Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
      AddHandler Me.Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
    Else
      ' The schema string is read in both non-binary branches, which differ only in how they apply
      ' it.
      Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
      If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
        Dim ds As DataSet = New DataSet()
        ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        ' If the schema has no SalesInvoice table, none is added here and InitVars leaves the
        ' field Nothing.
        If (Not (ds.Tables("SalesInvoice")) Is Nothing) Then
          MyBase.Tables.Add(New clsDbSMSalesInvoice.clsDtSMSalesInvoice(ds.Tables("SalesInvoice")))
        End If
        Me.DataSetName = ds.DataSetName
        Me.Prefix = ds.Prefix
        Me.Namespace = ds.Namespace
        Me.Locale = ds.Locale
        Me.CaseSensitive = ds.CaseSensitive
        Me.EnforceConstraints = ds.EnforceConstraints
        ' MissingSchemaAction.Add brings over any extra tables or columns from the schema that the
        ' typed table lacks.
        Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
        Me.InitVars()
      Else
        Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
      End If
      ' Loads the row data only after the schema is in place, so rows land in the typed table.
      Me.GetSerializationData(info, context)
      AddHandler MyBase.Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
      AddHandler Me.Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
    End If
  End Sub


#End Region

#Region "Generated Properties and Methods"

  <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
  Public ReadOnly Property SalesInvoice() As clsDbSMSalesInvoice.clsDtSMSalesInvoice
    Get
      Return Me.dtSalesInvoice
    End Get
  End Property

  <System.ComponentModel.Browsable(True), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
  Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
    Get
      Return Me._schemaSerializationMode
    End Get
    Set(ByVal value As System.Data.SchemaSerializationMode)
      Me._schemaSerializationMode = value
    End Set
  End Property

  ''' <summary>
  ''' Shadowed only to hide the collection from designer serialization; it returns the same base
  ''' collection.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Shadows ReadOnly Property Tables() As DataTableCollection
    Get
      Return MyBase.Tables
    End Get
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Shadows ReadOnly Property Relations() As DataRelationCollection
    Get
      Return MyBase.Relations
    End Get
  End Property

  <System.Diagnostics.DebuggerStepThrough()>
  Protected Overrides Sub InitializeDerivedDataSet()
    Me.BeginInit()
    Me.InitClass()
    Me.EndInit()
  End Sub

  <System.Diagnostics.DebuggerStepThrough()>
  Public Overrides Function Clone() As DataSet
    ' The base clone copies the table structure, so the field must be rebound to the clone's own
    ' table before returning.
    Dim cln As clsDsSMSalesInvoice = CType(MyBase.Clone(), clsDsSMSalesInvoice)
    cln.InitVars()
    cln.SchemaSerializationMode = Me.SchemaSerializationMode
    Return cln
  End Function

  <System.Diagnostics.DebuggerStepThrough()>
  Protected Overrides Function ShouldSerializeTables() As Boolean
    Return False
  End Function

  <System.Diagnostics.DebuggerStepThrough()>
  Protected Overrides Function ShouldSerializeRelations() As Boolean
    Return False
  End Function


  <System.Diagnostics.DebuggerStepThrough()>
  Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
    ' With an embedded schema the set is cleared and rebuilt the same way as the deserialization
    ' constructor; otherwise the XML is read straight into the existing typed table.
    If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
      Me.Reset()
      Dim ds As DataSet = New DataSet()
      ds.ReadXml(reader)
      If (Not (ds.Tables("SalesInvoice")) Is Nothing) Then
        MyBase.Tables.Add(New clsDbSMSalesInvoice.clsDtSMSalesInvoice(ds.Tables("SalesInvoice")))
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
      Me.ReadXml(reader)
      Me.InitVars()
    End If
  End Sub

  <System.Diagnostics.DebuggerStepThrough()>
  Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
    ' Schema text goes to memory first, then back through a reader to get an XmlSchema object.
    Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
    Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
    ' Rewinds the stream; without this the reader would start at the end and find no schema.
    stream.Position = 0
    Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
  End Function

  <System.Diagnostics.DebuggerStepThrough()>
  Friend Overloads Sub InitVars()
    Me.InitVars(True)
  End Sub

  <System.Diagnostics.DebuggerStepThrough()>
  Friend Overloads Sub InitVars(ByVal initTable As Boolean)
    ' Lookup by name yields Nothing when the table has been removed, which is how a removal clears
    ' the field.
    Me.dtSalesInvoice = CType(MyBase.Tables("SalesInvoice"), clsDbSMSalesInvoice.clsDtSMSalesInvoice)
    If (initTable = True) Then
      If (Not (Me.dtSalesInvoice) Is Nothing) Then
        Me.dtSalesInvoice.InitVars()
      End If
    End If
  End Sub

  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitClass()
    Me.DataSetName = "SalesInvoice"
    Me.Prefix = ""
    Me.Namespace = "http://tempuri.org/SalesInvoice.xsd"
    Me.EnforceConstraints = True
    Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
    ' The field and the collection share the same table instance from here on.
    Me.dtSalesInvoice = New clsDbSMSalesInvoice.clsDtSMSalesInvoice()
    MyBase.Tables.Add(Me.dtSalesInvoice)
  End Sub

  <System.Diagnostics.DebuggerStepThrough()>
  Private Function ShouldSerializeSalesInvoice() As Boolean
    Return False
  End Function

  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
    If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
      Me.InitVars()
    End If
  End Sub

  <System.Diagnostics.DebuggerStepThrough()>
  Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
    Dim ds As clsDsSMSalesInvoice = New clsDsSMSalesInvoice
    Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
    Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
    Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
    any.Namespace = ds.Namespace
    sequence.Items.Add(any)
    type.Particle = sequence
    Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
    ' A schema with the same target namespace may already be in the set from an earlier call; it
    ' is compared by its written bytes.
    If xs.Contains(dsSchema.TargetNamespace) Then
      Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
      Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
      Try
        Dim schema As System.Xml.Schema.XmlSchema = Nothing
        dsSchema.Write(s1)
        Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
        Do While schemas.MoveNext
          schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
          ' Clears the buffer so each candidate schema is compared on its own, not appended to the
          ' previous one.
          s2.SetLength(0)
          schema.Write(s2)
          ' Differing lengths mean differing schemas, so the byte loop is skipped; e.g. 900 bytes
          ' against 912 moves straight to the next candidate.
          If (s1.Length = s2.Length) Then
            s1.Position = 0
            s2.Position = 0

            ' Advances both streams one byte at a time and stops at the first mismatch or at the
            ' end of s1.
            Do While ((s1.Position <> s1.Length) _
                  AndAlso (s1.ReadByte = s2.ReadByte))


            Loop
            ' Reaching the end of s1 means every byte matched, so the schema is already present
            ' and is not added again.
            If (s1.Position = s1.Length) Then
              Return type
            End If
          End If

        Loop
      Finally
        If (Not (s1) Is Nothing) Then
          s1.Close()
        End If
        If (Not (s2) Is Nothing) Then
          s2.Close()
        End If
      End Try
    End If
    ' Reached when the namespace is absent or no existing schema matched byte for byte.
    xs.Add(dsSchema)
    Return type
  End Function
  ''' <summary>
  ''' Signature for handlers of row change events carrying the SalesInvoice row change arguments.
  ''' </summary>
  Public Delegate Sub SalesInvoiceRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSMSalesInvoice.clsDtSMSalesInvoiceRowChangeEventArgs)

#End Region

End Class
