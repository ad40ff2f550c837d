' Stand-in for Sage 50 Accounts SDO (WorkSpace): connects to a company folder after checking the user in accounts.json and creates the data objects.
Imports Newtonsoft.Json.Linq
Imports StandIn.SageDataObject240

Namespace SageDataObject240

    ''' <summary>
    ''' A workspace connected to one company folder. Connect returns False on a bad folder, user or
    ''' password; every object created afterwards throws while the workspace is not connected.
    ''' </summary>
    Public Class WorkSpace

        Private ReadOnly m_strName As String
        Private m_strFolder As String = ""
        Private m_blnConnected As Boolean
        Private m_strLastError As String = "Not connected."

        Friend Sub New(strName As String)
            m_strName = strName
        End Sub

        ''' <summary>Text of the last failure (Connect or Update).</summary>
        Friend Property LastErrorText As String
            Get
                Return m_strLastError
            End Get
            Set(value As String)
                m_strLastError = value
            End Set
        End Property

        Friend ReadOnly Property Folder As String
            Get
                Return m_strFolder
            End Get
        End Property

        Public Function Connect(strPath As String, strUser As String, strPassword As String, strWorkspaceName As String) As Boolean
            m_blnConnected = False
            If Not CompanyStore.IsCompany(strPath) Then
                m_strLastError = "No Sage 50 Accounts company found at '" & strPath & "'."
                Return False
            End If
            If Not CompanyStore.CheckUser(CompanyStore.Load(strPath), strUser, strPassword) Then
                m_strLastError = "Invalid logon name or password for user '" & strUser & "'."
                Return False
            End If
            m_strFolder = strPath
            m_blnConnected = True
            m_strLastError = ""
            Return True
        End Function

        Public Sub Disconnect()
            m_blnConnected = False
            m_strLastError = "Not connected."
        End Sub

        ''' <summary>The company data, read afresh; throws when not connected.</summary>
        Friend Function LoadCompany() As JObject
            If Not m_blnConnected Then
                Throw New InvalidOperationException("Sage 50 Accounts workspace '" & m_strName & "' is not connected: " & m_strLastError)
            End If
            Return CompanyStore.Load(m_strFolder)
        End Function

        ''' <summary>Creates "InvoicePost", "POPPost", "StockRecord" or "TaxCode" (names ignore case).</summary>
        Public Function CreateObject(strName As String) As Object
            LoadCompany()
            Select Case If(strName, "").ToUpperInvariant()
                Case "INVOICEPOST"
                    Return New InvoicePost(Me)
                Case "POPPOST"
                    Return New PopPost(Me)
                Case "STOCKRECORD"
                    Return New StockRecord(Me)
                Case "TAXCODE"
                    Return New TaxCode()
                Case Else
                    Throw New ArgumentException("Unknown Sage 50 data object '" & strName & "'.")
            End Select
        End Function

        Public Function CreateCustomerAddress() As CustomerAddress
            LoadCompany()
            Return New CustomerAddress(Nothing)
        End Function

        Public Function CreateCustomerAddresses() As CustomerAddresses
            Return New CustomerAddresses(CompanyStore.List(LoadCompany(), "Customers"))
        End Function

        Public Function CreateSupplierAddress() As SupplierAddress
            LoadCompany()
            Return New SupplierAddress(Nothing)
        End Function

        Public Function CreateSupplierAddresses() As SupplierAddresses
            Return New SupplierAddresses(CompanyStore.List(LoadCompany(), "Suppliers"))
        End Function

    End Class

End Namespace
