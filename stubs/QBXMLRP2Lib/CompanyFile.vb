' Stand-in for QBXMLRP2Lib (Reckon Accounts desktop): the company file, a plain XML file of lists to which added transactions are appended.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml

Namespace StandIn.ReckonCompany

    ''' <summary>
    ''' A company file. Format (every list optional, entries are attributes only; FullName is the key,
    ''' matched case-insensitively; a job is a Customer whose FullName is "Customer:Job"):
    ''' <code>
    ''' &lt;ReckonCompany Name="Demo Pty Ltd"&gt;
    '''   &lt;Customers&gt;&lt;Customer FullName="Acme" /&gt;&lt;Customer FullName="Acme:Fitout" /&gt;&lt;/Customers&gt;
    '''   &lt;Vendors&gt;&lt;Vendor FullName="Bolt Supplies" /&gt;&lt;/Vendors&gt;
    '''   &lt;Items&gt;&lt;Item FullName="CONSULT" Type="Service" /&gt;&lt;/Items&gt;
    '''   &lt;SalesTaxCodes&gt;&lt;SalesTaxCode FullName="GST" /&gt;&lt;/SalesTaxCodes&gt;
    '''   &lt;Employees&gt;&lt;Employee FullName="Jane Citizen" FirstName="Jane" LastName="Citizen" /&gt;&lt;/Employees&gt;
    '''   &lt;PayrollItemWages&gt;&lt;PayrollItemWage FullName="Ordinary Hours" /&gt;&lt;/PayrollItemWages&gt;
    '''   &lt;Transactions /&gt;
    ''' &lt;/ReckonCompany&gt;
    ''' </code>
    ''' Optional entry attributes: ListID, IsActive, Type (items: Service, Inventory, NonInventory, ...);
    ''' any other attribute is echoed as a child element of the *Ret. Each accepted add is appended under
    ''' Transactions as the *Ret element it was answered with (InvoiceRet, PurchaseOrderRet, BillRet, TimeTrackingRet).
    ''' </summary>
    Friend Class CompanyFile
        Friend Const RootName As String = "ReckonCompany"
        Private Const mc_intEFail As Integer = &H80004005

        ''' <summary>One lock for all company files of this process: a whole message is answered under it.</summary>
        Friend Shared ReadOnly FileLock As New Object

        Private ReadOnly m_strPath As String
        Private ReadOnly m_objDoc As XmlDocument

        ''' <summary>Request prefix (e.g. "Customer" of CustomerQueryRq) → list element, entry element, label in messages.</summary>
        Friend Shared ReadOnly Lists As New Dictionary(Of String, String()) From {
            {"Customer", {"Customers", "Customer", "Customer"}},
            {"Vendor", {"Vendors", "Vendor", "Vendor"}},
            {"Item", {"Items", "Item", "Item"}},
            {"SalesTaxCode", {"SalesTaxCodes", "SalesTaxCode", "Sales Tax Code"}},
            {"Employee", {"Employees", "Employee", "Employee"}},
            {"PayrollItemWage", {"PayrollItemWages", "PayrollItemWage", "Payroll Item Wage"}}}

        Private Sub New(strPath As String, objDoc As XmlDocument)
            m_strPath = strPath
            m_objDoc = objDoc
        End Sub

        ''' <summary>Checks that the file exists and is a company file; returns its full path.</summary>
        Friend Shared Function CheckPath(strPath As String) As String
            Load(strPath)
            Return Path.GetFullPath(strPath)
        End Function

        Friend Shared Function Load(strPath As String) As CompanyFile
            If String.IsNullOrWhiteSpace(strPath) Then
                Throw New COMException("Could not open the Reckon Accounts company file: no company file name was given.", mc_intEFail)
            End If
            If Not File.Exists(strPath) Then
                Throw New COMException("Could not open the Reckon Accounts company file '" & strPath & "': the file does not exist.", mc_intEFail)
            End If
            Dim objDoc As New XmlDocument
            Try
                objDoc.Load(strPath)
            Catch ex As Exception
                Throw New COMException("Could not open the Reckon Accounts company file '" & strPath & "': it is not a valid company file (" & ex.Message & ").", mc_intEFail)
            End Try
            If objDoc.DocumentElement Is Nothing OrElse objDoc.DocumentElement.Name <> RootName Then
                Throw New COMException("Could not open the Reckon Accounts company file '" & strPath & "': the root element must be <" & RootName & ">.", mc_intEFail)
            End If
            Return New CompanyFile(Path.GetFullPath(strPath), objDoc)
        End Function

        Friend ReadOnly Property Document As XmlDocument
            Get
                Return m_objDoc
            End Get
        End Property

        ''' <summary>The root's Name attribute, else the file name without extension.</summary>
        Friend ReadOnly Property CompanyName As String
            Get
                Dim strName As String = m_objDoc.DocumentElement.GetAttribute("Name")
                If strName.Length = 0 Then strName = Path.GetFileNameWithoutExtension(m_strPath)
                Return strName
            End Get
        End Property

        ''' <summary>All entries of a list (strList = request prefix such as "Customer").</summary>
        Friend Function Entries(strList As String) As List(Of XmlElement)
            Dim objInfo As String() = Lists(strList)
            Dim objResult As New List(Of XmlElement)
            For Each objListNode As XmlNode In m_objDoc.DocumentElement.ChildNodes
                If objListNode.NodeType = XmlNodeType.Element AndAlso objListNode.Name = objInfo(0) Then
                    For Each objEntry As XmlNode In objListNode.ChildNodes
                        If objEntry.NodeType = XmlNodeType.Element AndAlso objEntry.Name = objInfo(1) Then
                            objResult.Add(CType(objEntry, XmlElement))
                        End If
                    Next
                End If
            Next
            Return objResult
        End Function

        ''' <summary>The entry whose FullName equals strFullName ignoring case, or Nothing.</summary>
        Friend Function Find(strList As String, strFullName As String) As XmlElement
            If strFullName Is Nothing Then Return Nothing
            For Each objEntry As XmlElement In Entries(strList)
                If String.Equals(objEntry.GetAttribute("FullName"), strFullName, StringComparison.OrdinalIgnoreCase) Then
                    Return objEntry
                End If
            Next
            Return Nothing
        End Function

        Private Function TransactionsElement() As XmlElement
            Dim objTxns As XmlElement = CType(m_objDoc.DocumentElement.SelectSingleNode("Transactions"), XmlElement)
            If objTxns Is Nothing Then
                objTxns = m_objDoc.CreateElement("Transactions")
                m_objDoc.DocumentElement.AppendChild(objTxns)
            End If
            Return objTxns
        End Function

        ''' <summary>One more than the highest TxnNumber stored.</summary>
        Friend Function NextTxnNumber() As Integer
            Dim intMax As Integer = 0
            For Each objNode As XmlNode In TransactionsElement().SelectNodes("*/TxnNumber")
                Dim intValue As Integer
                If Integer.TryParse(objNode.InnerText, intValue) AndAlso intValue > intMax Then intMax = intValue
            Next
            Return intMax + 1
        End Function

        Friend Sub AddTransaction(objRet As XmlElement)
            TransactionsElement().AppendChild(m_objDoc.ImportNode(objRet, True))
        End Sub

        ''' <summary>Writes the file through a temporary file beside it, so a reader never sees half a file.</summary>
        Friend Sub Save()
            Dim strTemp As String = m_strPath & ".tmp" & Guid.NewGuid().ToString("N")
            Dim objSettings As New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)}
            Using objWriter As XmlWriter = XmlWriter.Create(strTemp, objSettings)
                m_objDoc.Save(objWriter)
            End Using
            Try
                File.Replace(strTemp, m_strPath, Nothing)
            Catch
                File.Copy(strTemp, m_strPath, True)
                File.Delete(strTemp)
            End Try
        End Sub
    End Class

End Namespace
