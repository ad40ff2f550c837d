' Stand-in for QBXMLRP2Lib (Reckon Accounts desktop): answers each request of a qbXML message from the company file (list queries, company query, invoice/purchase order/bill/time tracking adds).
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace StandIn.ReckonCompany

    Friend Class QbXmlHandler
        Private Const mc_intEParse As Integer = &H80040400

        ''' <summary>What an add request names: the add element, label, header refs, line elements and their refs.</summary>
        Private Class AddSpec
            Friend AddName As String
            Friend RetName As String
            Friend Label As String
            ''' <summary>ref element → list; the first one is required.</summary>
            Friend HeaderRefs As String(,)
            Friend LineName As String
            Friend LineRetName As String
            ''' <summary>ref element → list; ItemRef is required.</summary>
            Friend LineRefs As String(,)
        End Class

        Private Shared ReadOnly m_objAdds As New Dictionary(Of String, AddSpec) From {
            {"InvoiceAddRq", New AddSpec With {.AddName = "InvoiceAdd", .RetName = "InvoiceRet", .Label = "Invoice",
                .HeaderRefs = {{"CustomerRef", "Customer"}},
                .LineName = "InvoiceLineAdd", .LineRetName = "InvoiceLineRet",
                .LineRefs = {{"ItemRef", "Item"}, {"SalesTaxCodeRef", "SalesTaxCode"}}}},
            {"PurchaseOrderAddRq", New AddSpec With {.AddName = "PurchaseOrderAdd", .RetName = "PurchaseOrderRet", .Label = "Purchase Order",
                .HeaderRefs = {{"VendorRef", "Vendor"}},
                .LineName = "PurchaseOrderLineAdd", .LineRetName = "PurchaseOrderLineRet",
                .LineRefs = {{"ItemRef", "Item"}, {"CustomerRef", "Customer"}, {"SalesTaxCodeRef", "SalesTaxCode"}}}},
            {"BillAddRq", New AddSpec With {.AddName = "BillAdd", .RetName = "BillRet", .Label = "Bill",
                .HeaderRefs = {{"VendorRef", "Vendor"}},
                .LineName = "ItemLineAdd", .LineRetName = "ItemLineRet",
                .LineRefs = {{"ItemRef", "Item"}, {"CustomerRef", "Customer"}, {"SalesTaxCodeRef", "SalesTaxCode"}}}},
            {"TimeTrackingAddRq", New AddSpec With {.AddName = "TimeTrackingAdd", .RetName = "TimeTrackingRet", .Label = "Time Tracking",
                .HeaderRefs = {{"EntityRef", "Employee"}, {"CustomerRef", "Customer"}, {"PayrollItemWageRef", "PayrollItemWage"}},
                .LineName = Nothing, .LineRetName = Nothing, .LineRefs = New String(-1, 1) {}}}}

        ''' <summary>Thrown inside one request to answer it with a non-zero status.</summary>
        Private Class StatusException
            Inherits Exception
            Friend ReadOnly Code As String
            Friend Sub New(strCode As String, strMessage As String)
                MyBase.New(strMessage)
                Code = strCode
            End Sub
        End Class

        ''' <summary>Answers a qbXML request message against the company file at strPath.</summary>
        Friend Shared Function Process(strPath As String, strRequest As String) As String
            Dim objRq As New XmlDocument
            Try
                objRq.LoadXml(strRequest)
            Catch ex As Exception
                Throw New COMException("QuickBooks found an error when parsing the provided XML text stream. (" & ex.Message & ")", mc_intEParse)
            End Try
            Dim objMsgsRq As XmlElement = Nothing
            If objRq.DocumentElement IsNot Nothing AndAlso objRq.DocumentElement.Name = "QBXML" Then
                objMsgsRq = CType(objRq.DocumentElement.SelectSingleNode("QBXMLMsgsRq"), XmlElement)
            End If
            If objMsgsRq Is Nothing Then
                Throw New COMException("QuickBooks found an error when parsing the provided XML text stream. (expected <QBXML><QBXMLMsgsRq>)", mc_intEParse)
            End If

            Dim objRs As New XmlDocument
            Dim objMsgsRs As XmlElement = objRs.CreateElement("QBXMLMsgsRs")
            objRs.AppendChild(objRs.CreateElement("QBXML")).AppendChild(objMsgsRs)

            SyncLock CompanyFile.FileLock
                Dim objCompany As CompanyFile = CompanyFile.Load(strPath)
                Dim blnChanged As Boolean = False
                ' The onError attribute of QBXMLMsgsRq is never read, so every request in the
                ' message is answered even after one fails, unlike the real request processor,
                ' which stops at the first failed request when onError is stopOnError.
                For Each objNode As XmlNode In objMsgsRq.ChildNodes
                    If objNode.NodeType = XmlNodeType.Element Then
                        objMsgsRs.AppendChild(Answer(objCompany, CType(objNode, XmlElement), objRs, blnChanged))
                    End If
                Next
                If blnChanged Then objCompany.Save()
            End SyncLock

            Return "<?xml version=""1.0"" ?>" & objRs.DocumentElement.OuterXml
        End Function

        Private Shared Function Answer(objCompany As CompanyFile, objRq As XmlElement, objRs As XmlDocument, ByRef blnChanged As Boolean) As XmlElement
            Dim strName As String = objRq.Name
            Dim strRsName As String = If(strName.EndsWith("Rq"), strName.Substring(0, strName.Length - 2), strName) & "Rs"
            Dim objAnswer As XmlElement = objRs.CreateElement(strRsName)
            If objRq.HasAttribute("requestID") Then objAnswer.SetAttribute("requestID", objRq.GetAttribute("requestID"))
            Dim strPrefix As String = If(strName.EndsWith("QueryRq"), strName.Substring(0, strName.Length - 7), Nothing)
            Try
                If strName = "CompanyQueryRq" Then
                    Dim objRet As XmlElement = objRs.CreateElement("CompanyRet")
                    AddText(objRet, "CompanyName", objCompany.CompanyName)
                    SetStatus(objAnswer, "0", "Info", "Status OK")
                    objAnswer.AppendChild(objRet)
                ElseIf strPrefix IsNot Nothing AndAlso CompanyFile.Lists.ContainsKey(strPrefix) Then
                    Query(objCompany, strPrefix, objRq, objAnswer)
                ElseIf m_objAdds.ContainsKey(strName) Then
                    Dim objRet As XmlElement = Add(objCompany, m_objAdds(strName), objRq, objRs)
                    objCompany.AddTransaction(objRet)
                    blnChanged = True
                    SetStatus(objAnswer, "0", "Info", "Status OK")
                    objAnswer.AppendChild(objRet)
                Else
                    Throw New StatusException("3250", "The request """ & strName & """ is not supported by the Reckon Accounts stand-in.")
                End If
            Catch ex As StatusException
                While objAnswer.HasChildNodes
                    objAnswer.RemoveChild(objAnswer.FirstChild)
                End While
                SetStatus(objAnswer, ex.Code, If(ex.Code = "500" OrElse ex.Code = "1", "Warn", "Error"), ex.Message)
            End Try
            Return objAnswer
        End Function

        Private Shared Sub SetStatus(objAnswer As XmlElement, strCode As String, strSeverity As String, strMessage As String)
            objAnswer.SetAttribute("statusCode", strCode)
            objAnswer.SetAttribute("statusSeverity", strSeverity)
            objAnswer.SetAttribute("statusMessage", strMessage)
        End Sub

        Private Shared Function AddText(objParent As XmlElement, strName As String, strText As String) As XmlElement
            Dim objChild As XmlElement = objParent.OwnerDocument.CreateElement(strName)
            objChild.InnerText = strText
            objParent.AppendChild(objChild)
            Return objChild
        End Function

        ''' <summary>List query: every FullName filter must match an entry (status 500 naming the first that does not); no filter returns the whole list.</summary>
        Private Shared Sub Query(objCompany As CompanyFile, strList As String, objRq As XmlElement, objAnswer As XmlElement)
            Dim objFound As New List(Of XmlElement)
            ' Only FullName filters are read here; ListID, MaxReturned and ActiveStatus elements
            ' are ignored, so inactive entries come back too, whereas the real processor returns
            ' only active entries when ActiveStatus is not given.
            Dim objFilters As XmlNodeList = objRq.SelectNodes("FullName")
            If objFilters.Count = 0 Then
                objFound.AddRange(objCompany.Entries(strList))
                If objFound.Count = 0 Then
                    Throw New StatusException("1", "A query request did not find a matching object in QuickBooks")
                End If
            Else
                For Each objFilter As XmlNode In objFilters
                    Dim objEntry As XmlElement = objCompany.Find(strList, objFilter.InnerText)
                    If objEntry Is Nothing Then
                        Throw New StatusException("500", "The query request has not been fully completed. There was a required element (""" & objFilter.InnerText & """) that could not be found in QuickBooks.")
                    End If
                    If Not objFound.Contains(objEntry) Then objFound.Add(objEntry)
                Next
            End If
            SetStatus(objAnswer, "0", "Info", "Status OK")
            For Each objEntry As XmlElement In objFound
                objAnswer.AppendChild(EntryRet(strList, objEntry, objAnswer.OwnerDocument))
            Next
        End Sub

        ''' <summary>The *Ret of a list entry: ListID, Name, FullName, IsActive, ParentRef/Sublevel for "A:B" names, then the other attributes.</summary>
        Private Shared Function EntryRet(strList As String, objEntry As XmlElement, objDoc As XmlDocument) As XmlElement
            Dim strRetName As String = strList & "Ret"
            If strList = "Item" Then
                Dim strType As String = objEntry.GetAttribute("Type")
                strRetName = "Item" & If(strType.Length = 0, "Service", strType) & "Ret"
            End If
            Dim objRet As XmlElement = objDoc.CreateElement(strRetName)
            Dim strFullName As String = objEntry.GetAttribute("FullName")
            If objEntry.HasAttribute("ListID") Then AddText(objRet, "ListID", objEntry.GetAttribute("ListID"))
            Dim intColon As Integer = strFullName.LastIndexOf(":"c)
            Dim blnNested As Boolean = (strList = "Customer" OrElse strList = "Item") AndAlso intColon >= 0
            AddText(objRet, "Name", If(blnNested, strFullName.Substring(intColon + 1), strFullName))
            AddText(objRet, "FullName", strFullName)
            AddText(objRet, "IsActive", If(objEntry.HasAttribute("IsActive"), objEntry.GetAttribute("IsActive"), "true"))
            If blnNested Then
                Dim objParent As XmlElement = objDoc.CreateElement("ParentRef")
                AddText(objParent, "FullName", strFullName.Substring(0, intColon))
                objRet.AppendChild(objParent)
                AddText(objRet, "Sublevel", (strFullName.Split(":"c).Length - 1).ToString())
            End If
            For Each objAttr As XmlAttribute In objEntry.Attributes
                Select Case objAttr.Name
                    Case "ListID", "Name", "FullName", "IsActive", "Type"
                    Case Else
                        AddText(objRet, objAttr.Name, objAttr.Value)
                End Select
            Next
            Return objRet
        End Function

        ''' <summary>Checks every reference of an add against the lists and builds the *Ret to store and answer.</summary>
        Private Shared Function Add(objCompany As CompanyFile, objSpec As AddSpec, objRq As XmlElement, objRs As XmlDocument) As XmlElement
            Dim objAdd As XmlElement = CType(objRq.SelectSingleNode(objSpec.AddName), XmlElement)
            If objAdd Is Nothing Then
                Throw New StatusException("3000", "The request " & objRq.Name & " has no <" & objSpec.AddName & "> element.")
            End If

            Dim intTxnNumber As Integer = objCompany.NextTxnNumber()
            Dim strStamp As String = CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds).ToString(CultureInfo.InvariantCulture)
            Dim strTxnID As String = intTxnNumber.ToString("X") & "-" & strStamp
            Dim strNow As String = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:sszzz", CultureInfo.InvariantCulture)

            Dim objRet As XmlElement = objRs.CreateElement(objSpec.RetName)
            AddText(objRet, "TxnID", strTxnID)
            AddText(objRet, "TimeCreated", strNow)
            AddText(objRet, "TimeModified", strNow)
            AddText(objRet, "EditSequence", strStamp)
            AddText(objRet, "TxnNumber", intTxnNumber.ToString(CultureInfo.InvariantCulture))
            For Each objChild As XmlNode In objAdd.ChildNodes
                If objChild.NodeType = XmlNodeType.Element Then objRet.AppendChild(objRs.ImportNode(objChild, True))
            Next

            CheckRefs(objCompany, objSpec, objRet, objSpec.HeaderRefs)
            Dim intLine As Integer = 0
            If objSpec.LineName IsNot Nothing Then
                For Each objLine As XmlElement In objRet.SelectNodes(objSpec.LineName).Cast(Of XmlElement).ToList()
                    intLine += 1
                    CheckRefs(objCompany, objSpec, objLine, objSpec.LineRefs)
                    Dim objLineRet As XmlElement = objRs.CreateElement(objSpec.LineRetName)
                    AddText(objLineRet, "TxnLineID", intTxnNumber.ToString("X") & intLine.ToString("X4") & "-" & strStamp)
                    While objLine.HasChildNodes
                        objLineRet.AppendChild(objLine.FirstChild)
                    End While
                    objRet.ReplaceChild(objLineRet, objLine)
                Next
            End If

            Dim objDuration As XmlNode = objRet.SelectSingleNode("Duration")
            If objDuration IsNot Nothing AndAlso Not Regex.IsMatch(objDuration.InnerText, "^PT(?=\d)(\d+H)?(\d+M)?(\d+S)?$") Then
                Throw New StatusException("3020", "There was an error when converting the duration """ & objDuration.InnerText & """ in the field ""Duration"".")
            End If
            Return objRet
        End Function

        ''' <summary>
        ''' Each ref (strRefs(i, 0)) must name an entry of list strRefs(i, 1) (status 3140). The first header ref
        ''' and a line's ItemRef are required; other refs with an empty FullName are dropped as not given.
        ''' </summary>
        Private Shared Sub CheckRefs(objCompany As CompanyFile, objSpec As AddSpec, objParent As XmlElement, strRefs As String(,))
            For i As Integer = 0 To strRefs.GetLength(0) - 1
                Dim strRef As String = strRefs(i, 0)
                Dim strList As String = strRefs(i, 1)
                Dim blnRequired As Boolean = (objParent.Name = objSpec.RetName AndAlso i = 0) OrElse strRef = "ItemRef"
                Dim objRef As XmlElement = CType(objParent.SelectSingleNode(strRef), XmlElement)
                Dim objFullName As XmlNode = If(objRef Is Nothing, Nothing, objRef.SelectSingleNode("FullName"))
                Dim strFullName As String = If(objFullName Is Nothing, "", objFullName.InnerText)
                If strFullName.Length = 0 AndAlso Not blnRequired Then
                    If objRef IsNot Nothing Then objParent.RemoveChild(objRef)
                    Continue For
                End If
                Dim objEntry As XmlElement = objCompany.Find(strList, strFullName)
                If objEntry Is Nothing Then
                    Throw New StatusException("3140", "There is an invalid reference to QuickBooks " & CompanyFile.Lists(strList)(2) & " """ & strFullName & """ in the " & objSpec.Label & ". QuickBooks error message: Invalid argument. The specified record does not exist in the list.")
                End If
                ' Answer with the name as stored, and its ListID when the file gives one.
                objFullName.InnerText = objEntry.GetAttribute("FullName")
                If objEntry.HasAttribute("ListID") Then
                    Dim objListID As XmlElement = objParent.OwnerDocument.CreateElement("ListID")
                    objListID.InnerText = objEntry.GetAttribute("ListID")
                    objRef.InsertBefore(objListID, objFullName)
                End If
            Next
        End Sub
    End Class

End Namespace
