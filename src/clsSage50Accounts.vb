' Wraps a Sage Data Objects workspace for looking up accounts records. The constructor only stores
' the file path, credentials and workspace name. OpenConnection creates the engine and workspace
' on its first call and connects, and every lookup reads through m_oWS, so OpenConnection must be
' called first. CloseConnection disconnects but keeps the objects, so a later OpenConnection
' reuses the same workspace.
Imports SDOEngineLib
Imports SageDataObject240
Imports PAYSDOLib

Public Class clsSage50Accounts

    Private m_sage50AccountFilePath As String = ""
    Private m_sage50AccountUsername As String = ""
    Private m_sage50AccountPassword As String = ""
    Private m_sage50AccountWorkSpace As String = ""
    Private m_oSDO As SDOEngine
    Private m_oWS As WorkSpace

    Public ReadOnly Property WorkSpace As WorkSpace
        Get
            Return m_oWS
        End Get
    End Property

    ''' <summary>
    ''' The workspace name is both added to the Workspaces collection and passed to Connect.
    ''' </summary>
    Public Sub New(sage50AccountFilePath As String, strUsername As String, strPassword As String, Optional strWorkSpace As String = "Valtatia")
        m_sage50AccountFilePath = sage50AccountFilePath
        m_sage50AccountUsername = strUsername
        m_sage50AccountPassword = strPassword
        m_sage50AccountWorkSpace = strWorkSpace
    End Sub

    Public Function OpenConnection() As Boolean

        Try
            If m_oSDO Is Nothing Then m_oSDO = New SDOEngine
            ' Engine and workspace are created only when missing, so repeated calls reuse them.
            If m_oWS Is Nothing Then m_oWS = m_oSDO.Workspaces.Add(m_sage50AccountWorkSpace)

            ' Returns Connect's result; exceptions from creating or connecting reach the caller.
            If m_oWS.Connect(m_sage50AccountFilePath, m_sage50AccountUsername, m_sage50AccountPassword, m_sage50AccountWorkSpace) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Sub CloseConnection()

        Try
            If m_oWS IsNot Nothing Then
                ' m_oWS is kept after disconnecting, so OpenConnection can connect it again.
                m_oWS.Disconnect()
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Enumerates customer addresses in order and returns the first whose Name equals the argument
    ''' compared with =, without trimming; returns Nothing when none match.
    ''' </summary>
    Public Function GetCustomerByName(strCustomerName As String) As CustomerAddress

        Dim oCustomerAddress As CustomerAddress
        Dim oCustomerAddresses As CustomerAddresses
        Dim oEnum As IEnumerator

        oCustomerAddress = m_oWS.CreateCustomerAddress
        oCustomerAddresses = m_oWS.CreateCustomerAddresses
        oEnum = oCustomerAddresses.GetEnumerator

        Do While oEnum.MoveNext
            oCustomerAddress = oEnum.Current
            If oCustomerAddress.Name = strCustomerName Then
                Return oCustomerAddress
            End If
        Loop

        Return Nothing

    End Function


    ''' <summary>
    ''' Same scan as GetCustomerByName, over supplier addresses.
    ''' </summary>
    Public Function GetSupplierByName(strSupplierName As String) As SupplierAddress

        Dim oSupplierAddress As SupplierAddress
        Dim oSupplierAddresses As SupplierAddresses
        Dim oEnum As IEnumerator

        oSupplierAddress = m_oWS.CreateSupplierAddress
        oSupplierAddresses = m_oWS.CreateSupplierAddresses
        oEnum = oSupplierAddresses.GetEnumerator

        Do While oEnum.MoveNext
            oSupplierAddress = oEnum.Current
            If oSupplierAddress.Name = strSupplierName Then
                Return oSupplierAddress
            End If
        Loop

        Return Nothing

    End Function


    ''' <summary>
    ''' Puts the code into STOCK_CODE as the search key and calls Find; on a match the same record
    ''' object, positioned on that stock item, is returned.
    ''' </summary>
    Public Function GetItemByCode(strItemCode As String) As StockRecord

        Dim oStockRecord As SageDataObject240.StockRecord

        oStockRecord = m_oWS.CreateObject("StockRecord")
        oStockRecord.MoveFirst()
        oStockRecord.Fields.Item("STOCK_CODE").Value = strItemCode
        If oStockRecord.Find(False) Then
            Return oStockRecord
        Else
            Return Nothing
        End If

    End Function


    Public Function GetTaxRateByName(strTaxName As String) As TaxCode

        Dim oTaxCode As TaxCode
        Dim oTaxCodeList As TaxCode

        oTaxCodeList = m_oWS.CreateObject("TaxCode")

    End Function


    Public Function GetProjectByCode(strCode As String)

    End Function


End Class
