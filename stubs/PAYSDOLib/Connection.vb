' Stand-in for Sage 50 Payroll SDO (Connection, LastError, Company): connects to a company folder after checking the user in payroll.json.
Imports Newtonsoft.Json.Linq
Imports StandIn.PAYSDOLib

Namespace PAYSDOLib

    ''' <summary>
    ''' A connection to one payroll company folder. Failures throw and set the shared LastError
    ''' (Value and Text).
    ''' </summary>
    Public Class Connection

        Private m_strFolder As String = ""
        Private m_blnConnected As Boolean

        Public Sub New()
        End Sub

        ''' <summary>No dialog can be shown here: the folder itself when it is a company, else its only company subfolder, else "".</summary>
        Public Function SelectCompany(strFolder As String) As String
            Return PayrollStore.SelectCompany(strFolder)
        End Function

        Public Sub ConnectToDatabase(strPath As String, strUser As String, strPassword As String)
            m_blnConnected = False
            If Not PayrollStore.IsCompany(strPath) Then
                Throw ErrorState.Raise(ErrorState.CompanyNotFound, "No Sage 50 Payroll company found at '" & strPath & "'.")
            End If
            If Not PayrollStore.CheckUser(PayrollStore.Load(strPath), strUser, strPassword) Then
                Throw ErrorState.Raise(ErrorState.LogonFailed, "Invalid user name or password for user '" & strUser & "'.")
            End If
            m_strFolder = strPath
            m_blnConnected = True
        End Sub

        Public Sub Disconnect()
            m_blnConnected = False
        End Sub

        Friend ReadOnly Property Folder As String
            Get
                Return m_strFolder
            End Get
        End Property

        ''' <summary>The company data, read afresh; throws when not connected.</summary>
        Friend Function LoadCompany() As JObject
            If Not m_blnConnected Then Throw ErrorState.Raise(ErrorState.NotConnected, "Not connected to a Sage 50 Payroll company.")
            Return PayrollStore.Load(m_strFolder)
        End Function

        Public Sub GetCompany(ByRef oCompany As Company)
            oCompany = New Company(Me, PayrollStore.Text(LoadCompany(), "Name"))
        End Sub

        ''' <summary>Fills oEmployee with every employee of the company (position by MoveTo).</summary>
        Public Sub GetEmployee(ByRef oEmployee As Employee)
            oEmployee = New Employee(Me, PayrollStore.List(LoadCompany(), "Employees"))
        End Sub

        ''' <summary>Fills oPayment (a new one when Nothing) with the company's payment types.</summary>
        Public Sub GetPayment(ByRef oPayment As Payment)
            Dim lstPayments As List(Of JObject) = PayrollStore.List(LoadCompany(), "Payments")
            If oPayment Is Nothing Then oPayment = New Payment
            oPayment.Fill(lstPayments)
        End Sub

    End Class

    ''' <summary>The payroll library's last error (the same for every LastError object).</summary>
    Public Class LastError

        Public Sub New()
        End Sub

        Public ReadOnly Property Value As Integer
            Get
                Return ErrorState.Value
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return ErrorState.Text
            End Get
        End Property

    End Class

    ''' <summary>The connected payroll company.</summary>
    Public Class Company

        Private ReadOnly m_oConnection As Connection
        Private ReadOnly m_strName As String

        Friend Sub New(oConnection As Connection, strName As String)
            m_oConnection = oConnection
            m_strName = strName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_strName
            End Get
        End Property

        ''' <summary>Fills oPayment (a new one when Nothing) with the company's payment types.</summary>
        Public Sub GetPayment(ByRef oPayment As Payment)
            m_oConnection.GetPayment(oPayment)
        End Sub

    End Class

End Namespace
