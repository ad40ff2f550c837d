' Stand-in for Sage 50 Payroll SDO (Employee, EmployeePayment, IEmployeePayment, Payment): indexed record lists from payroll.json; Employee.Update writes the payment units back.
Imports Newtonsoft.Json.Linq
Imports StandIn.PAYSDOLib

Namespace PAYSDOLib

    ''' <summary>A list of payroll.json records, positioned by MoveTo (0-based; a bad index throws).</summary>
    Public MustInherit Class RecordList

        Private ReadOnly m_strName As String
        Private ReadOnly m_strPlural As String
        Protected m_lstRecords As List(Of JObject)
        Protected m_intIndex As Integer = -1

        ''' <summary>strName ("Employee payment") and strPlural ("payments") word the errors.</summary>
        Friend Sub New(strName As String, strPlural As String, lstRecords As List(Of JObject))
            m_strName = strName
            m_strPlural = strPlural
            m_lstRecords = lstRecords
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lstRecords.Count
            End Get
        End Property

        Public Sub MoveTo(intIndex As Integer)
            If intIndex < 0 OrElse intIndex >= m_lstRecords.Count Then
                Throw ErrorState.Raise(ErrorState.BadIndex, m_strName & " index " & intIndex & " is out of range (" & m_lstRecords.Count & " " & m_strPlural & ").")
            End If
            m_intIndex = intIndex
        End Sub

        Protected Function Current() As JObject
            If m_intIndex < 0 Then Throw ErrorState.Raise(ErrorState.NoRecord, "No " & m_strName.ToLowerInvariant() & " is selected (call MoveTo first).")
            Return m_lstRecords(m_intIndex)
        End Function

    End Class

    ''' <summary>The employee list.</summary>
    Public Class Employee
        Inherits RecordList

        Private ReadOnly m_oConnection As Connection

        Friend Sub New(oConnection As Connection, lstEmployees As List(Of JObject))
            MyBase.New("Employee", "employees", lstEmployees)
            m_oConnection = oConnection
        End Sub

        Public ReadOnly Property Forename As String
            Get
                Return PayrollStore.Text(Current(), "Forename")
            End Get
        End Property

        Public ReadOnly Property Surname As String
            Get
                Return PayrollStore.Text(Current(), "Surname")
            End Get
        End Property

        ''' <summary>The current employee's payment elements; values set through it are saved by Update.</summary>
        Public Sub GetPayment(ByRef oEmployeePayment As EmployeePayment)
            oEmployeePayment = New EmployeePayment(PayrollStore.List(Current(), "Payments"))
        End Sub

        ''' <summary>
        ''' Writes the current employee's payment elements (Reference, Units) back to payroll.json.
        ''' The employee is found again by Reference (by position when it has none).
        ''' </summary>
        Public Sub Update()
            Dim objEmployee As JObject = Current()
            Dim objCompany As JObject = m_oConnection.LoadCompany()
            Dim lstStored As List(Of JObject) = PayrollStore.List(objCompany, "Employees")
            Dim strReference As String = PayrollStore.Text(objEmployee, "Reference")
            Dim objStored As JObject = Nothing
            If strReference <> "" Then
                objStored = lstStored.Find(Function(objX) PayrollStore.Text(objX, "Reference") = strReference)
            ElseIf m_intIndex < lstStored.Count Then
                objStored = lstStored(m_intIndex)
            End If
            If objStored Is Nothing Then
                Throw ErrorState.Raise(ErrorState.NoRecord, "Employee '" & strReference & "' no longer exists.")
            End If
            Dim objPayments As JToken = objEmployee.GetValue("Payments", StringComparison.OrdinalIgnoreCase)
            Dim objOld As JProperty = objStored.Property("Payments", StringComparison.OrdinalIgnoreCase)
            If objOld IsNot Nothing Then objOld.Remove()
            objStored("Payments") = If(objPayments Is Nothing, New JArray, objPayments.DeepClone())
            PayrollStore.Save(m_oConnection.Folder, objCompany)
        End Sub

    End Class

    ''' <summary>The payment element values of an employee: item 0 is the hours/units value.</summary>
    Public Interface IEmployeePayment
        Default Property Item(intIndex As Integer) As Object
    End Interface

    ''' <summary>An employee's payment elements.</summary>
    Public Class EmployeePayment
        Inherits RecordList
        Implements IEmployeePayment

        Friend Sub New(lstPayments As List(Of JObject))
            MyBase.New("Employee payment", "payments", lstPayments)
        End Sub

        ''' <summary>Reference of the company payment type this element pays.</summary>
        Public ReadOnly Property Reference As String
            Get
                Return PayrollStore.Text(Current(), "Reference")
            End Get
        End Property

        ''' <summary>Index 0: the hours/units value (Units) of the current element.</summary>
        Default Public Property Item(intIndex As Integer) As Object Implements IEmployeePayment.Item
            Get
                CheckIndex(intIndex)
                Dim strUnits As String = PayrollStore.Text(Current(), "Units")
                Return If(strUnits = "", 0.0, Convert.ToDouble(strUnits, Globalization.CultureInfo.InvariantCulture))
            End Get
            Set(value As Object)
                CheckIndex(intIndex)
                Dim objPayment As JObject = Current()
                Dim objOld As JProperty = objPayment.Property("Units", StringComparison.OrdinalIgnoreCase)
                If objOld IsNot Nothing Then objOld.Remove()
                objPayment("Units") = Convert.ToDouble(value)
            End Set
        End Property

        Private Sub CheckIndex(intIndex As Integer)
            If intIndex <> 0 Then Throw ErrorState.Raise(ErrorState.BadIndex, "Employee payment value index " & intIndex & " is not supported (0 = units).")
        End Sub

    End Class

    ''' <summary>The company's payment types, positioned by MoveTo or MoveToReference.</summary>
    Public Class Payment
        Inherits RecordList

        Public Sub New()
            MyBase.New("Payment", "payments", New List(Of JObject))
        End Sub

        Friend Sub Fill(lstPayments As List(Of JObject))
            m_lstRecords = lstPayments
            m_intIndex = -1
        End Sub

        ''' <summary>Positions on the payment type with that Reference; False (and no position) when there is none.</summary>
        Public Function MoveToReference(strReference As String) As Boolean
            m_intIndex = m_lstRecords.FindIndex(Function(objX) String.Equals(PayrollStore.Text(objX, "Reference"), If(strReference, "").Trim(), StringComparison.OrdinalIgnoreCase))
            If m_intIndex < 0 Then
                ErrorState.Raise(ErrorState.NoRecord, "Payment reference '" & strReference & "' not found.")
                Return False
            End If
            Return True
        End Function

        ''' <summary>Description of the current payment type; "" when not positioned.</summary>
        Public ReadOnly Property Description As String
            Get
                If m_intIndex < 0 Then Return ""
                Return PayrollStore.Text(m_lstRecords(m_intIndex), "Description")
            End Get
        End Property

    End Class

End Namespace
