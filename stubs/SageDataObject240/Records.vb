' Stand-in for Sage 50 Accounts SDO records (customer/supplier addresses, stock record, tax code, fields): reads the lists in accounts.json.
Imports Newtonsoft.Json.Linq
Imports StandIn.SageDataObject240

Namespace SageDataObject240

    ''' <summary>A named field of a record or posting; Value is whatever the code set (or the stored value).</summary>
    Public Class Field

        Private ReadOnly m_strName As String

        Friend Sub New(strName As String)
            m_strName = strName
        End Sub

        Friend ReadOnly Property Name As String
            Get
                Return m_strName
            End Get
        End Property

        Public Property Value As Object

    End Class

    ''' <summary>Fields by name (names ignore case); a name not seen before is added on first use.</summary>
    Public Class Fields

        Private ReadOnly m_lstFields As New List(Of Field)

        Friend Sub New()
        End Sub

        Default Public ReadOnly Property Item(strName As String) As Field
            Get
                For Each oField As Field In m_lstFields
                    If String.Equals(oField.Name, strName, StringComparison.OrdinalIgnoreCase) Then Return oField
                Next
                Dim oNew As New Field(strName.ToUpperInvariant())
                m_lstFields.Add(oNew)
                Return oNew
            End Get
        End Property

        ''' <summary>Value of the field as text, "" when never set.</summary>
        Friend Function Text(strName As String) As String
            For Each oField As Field In m_lstFields
                If String.Equals(oField.Name, strName, StringComparison.OrdinalIgnoreCase) Then
                    If oField.Value Is Nothing OrElse TypeOf oField.Value Is DBNull Then Return ""
                    Return Convert.ToString(oField.Value).Trim()
                End If
            Next
            Return ""
        End Function

        Friend Sub LoadFrom(objRecord As JObject)
            m_lstFields.Clear()
            For Each objProp As JProperty In objRecord.Properties()
                Item(objProp.Name).Value = If(objProp.Value.Type = JTokenType.Null, Nothing, CType(objProp.Value, JValue).Value)
            Next
        End Sub

        Friend Function ToJson() As JObject
            Dim objRecord As New JObject
            For Each oField As Field In m_lstFields
                Dim objValue As Object = oField.Value
                If TypeOf objValue Is DBNull Then objValue = Nothing
                objRecord(oField.Name) = If(objValue Is Nothing, JValue.CreateNull(), JToken.FromObject(objValue))
            Next
            Return objRecord
        End Function

    End Class

    ''' <summary>The customer account behind a customer address.</summary>
    Public Class SalesRecord

        Private ReadOnly m_objRecord As JObject

        Friend Sub New(objRecord As JObject)
            m_objRecord = objRecord
        End Sub

        Public ReadOnly Property Reference As String
            Get
                Return CompanyStore.Text(m_objRecord, "Reference")
            End Get
        End Property

    End Class

    ''' <summary>The supplier account behind a supplier address.</summary>
    Public Class PurchaseRecord

        Private ReadOnly m_objRecord As JObject

        Friend Sub New(objRecord As JObject)
            m_objRecord = objRecord
        End Sub

        Public ReadOnly Property Reference As String
            Get
                Return CompanyStore.Text(m_objRecord, "Reference")
            End Get
        End Property

    End Class

    ''' <summary>A customer's address record (one entry of "Customers").</summary>
    Public Class CustomerAddress

        Private ReadOnly m_objRecord As JObject

        Friend Sub New(objRecord As JObject)
            m_objRecord = objRecord
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return CompanyStore.Text(m_objRecord, "Name")
            End Get
        End Property

        Public ReadOnly Property Contact As String
            Get
                Return CompanyStore.Text(m_objRecord, "Contact")
            End Get
        End Property

        Public ReadOnly Property Customer As SalesRecord
            Get
                Return New SalesRecord(m_objRecord)
            End Get
        End Property

    End Class

    ''' <summary>Every customer address of the company, in file order.</summary>
    Public Class CustomerAddresses
        Implements IEnumerable

        Private ReadOnly m_lstAddresses As New List(Of CustomerAddress)

        Friend Sub New(lstRecords As List(Of JObject))
            For Each objRecord As JObject In lstRecords
                m_lstAddresses.Add(New CustomerAddress(objRecord))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lstAddresses.GetEnumerator()
        End Function

    End Class

    ''' <summary>A supplier's address record (one entry of "Suppliers").</summary>
    Public Class SupplierAddress

        Private ReadOnly m_objRecord As JObject

        Friend Sub New(objRecord As JObject)
            m_objRecord = objRecord
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return CompanyStore.Text(m_objRecord, "Name")
            End Get
        End Property

        Public ReadOnly Property Supplier As PurchaseRecord
            Get
                Return New PurchaseRecord(m_objRecord)
            End Get
        End Property

    End Class

    ''' <summary>Every supplier address of the company, in file order.</summary>
    Public Class SupplierAddresses
        Implements IEnumerable

        Private ReadOnly m_lstAddresses As New List(Of SupplierAddress)

        Friend Sub New(lstRecords As List(Of JObject))
            For Each objRecord As JObject In lstRecords
                m_lstAddresses.Add(New SupplierAddress(objRecord))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lstAddresses.GetEnumerator()
        End Function

    End Class

    ''' <summary>
    ''' The stock list ("Stock" in accounts.json). Fields holds the current record; set
    ''' Fields("STOCK_CODE") and call Find to position on that code.
    ''' </summary>
    Public Class StockRecord

        Private ReadOnly m_oWS As WorkSpace
        Private ReadOnly m_oFields As New Fields

        Friend Sub New(oWS As WorkSpace)
            m_oWS = oWS
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return m_oFields
            End Get
        End Property

        ''' <summary>Positions on the first stock record; False when there is none.</summary>
        Public Function MoveFirst() As Boolean
            Dim lstStock As List(Of JObject) = CompanyStore.List(m_oWS.LoadCompany(), "Stock")
            If lstStock.Count = 0 Then Return False
            m_oFields.LoadFrom(lstStock(0))
            Return True
        End Function

        ''' <summary>
        ''' Finds the stock record whose STOCK_CODE equals the code in Fields (ignoring case), or with
        ''' blnPartial True the first one starting with it. True and positioned on it when found.
        ''' </summary>
        Public Function Find(blnPartial As Boolean) As Boolean
            Dim strCode As String = m_oFields.Text("STOCK_CODE")
            If strCode = "" Then Return False
            For Each objRecord As JObject In CompanyStore.List(m_oWS.LoadCompany(), "Stock")
                Dim strStored As String = CompanyStore.Text(objRecord, "STOCK_CODE")
                If String.Equals(strStored, strCode, StringComparison.OrdinalIgnoreCase) OrElse
                   (blnPartial AndAlso strStored.StartsWith(strCode, StringComparison.OrdinalIgnoreCase)) Then
                    m_oFields.LoadFrom(objRecord)
                    Return True
                End If
            Next
            Return False
        End Function

    End Class

    ''' <summary>Tax code record; the program only creates it.</summary>
    Public Class TaxCode

        Friend Sub New()
        End Sub

    End Class

End Namespace
