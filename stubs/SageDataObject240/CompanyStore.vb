' Stand-in for Sage 50 Accounts (SDO) company storage: reads <folder>\accounts.json and writes posted documents to <folder>\posted\.
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace StandIn.SageDataObject240

    ''' <summary>
    ''' A Sage 50 Accounts company is a folder holding accounts.json:
    ''' { "Name": "...", "Users": [{"Name","Password"}], "Customers": [{"Reference","Name","Contact"}],
    '''   "Suppliers": [{"Reference","Name","Contact"}], "Stock": [{"STOCK_CODE","DESCRIPTION"}] }.
    ''' Posted documents go to posted\&lt;Kind&gt;-&lt;number&gt;.json, one file per document.
    ''' </summary>
    Friend NotInheritable Class CompanyStore
        Inherits StandIn.SageJson.JsonStore

        Friend Const CompanyFileName As String = "accounts.json"
        Friend Const PostedFolderName As String = "posted"

        Private Sub New()
        End Sub

        Friend Shared Function IsCompany(strFolder As String) As Boolean
            If String.IsNullOrWhiteSpace(strFolder) Then Return False
            Return File.Exists(Path.Combine(strFolder, CompanyFileName))
        End Function

        ''' <summary>The folder itself when it is a company, else every company folder directly under it.</summary>
        Friend Shared Function FindCompanies(strFolder As String) As List(Of String)
            Dim lstFolders As New List(Of String)
            If String.IsNullOrWhiteSpace(strFolder) OrElse Not Directory.Exists(strFolder) Then Return lstFolders
            If IsCompany(strFolder) Then
                lstFolders.Add(strFolder)
                Return lstFolders
            End If
            Dim arrSub As String() = Directory.GetDirectories(strFolder)
            Array.Sort(arrSub, StringComparer.OrdinalIgnoreCase)
            For Each strSub As String In arrSub
                If IsCompany(strSub) Then lstFolders.Add(Path.Combine(strFolder, Path.GetFileName(strSub)))
            Next
            Return lstFolders
        End Function

        Friend Shared Function Load(strFolder As String) As JObject
            Dim strText As String = File.ReadAllText(Path.Combine(strFolder, CompanyFileName), Encoding.UTF8)
            Return JObject.Parse(strText)
        End Function

        ''' <summary>First record of the list whose field equals the value (ignoring case), or Nothing.</summary>
        Friend Shared Function FindRecord(objCompany As JObject, strList As String, strField As String, strValue As String) As JObject
            For Each objRecord As JObject In List(objCompany, strList)
                If String.Equals(Text(objRecord, strField), strValue, StringComparison.OrdinalIgnoreCase) Then Return objRecord
            Next
            Return Nothing
        End Function

        Friend Shared Function PostedFile(strFolder As String, strKind As String, strNumber As String) As String
            Dim sbName As New StringBuilder
            For Each chrX As Char In strNumber
                If Char.IsLetterOrDigit(chrX) OrElse chrX = "-"c OrElse chrX = "_"c Then sbName.Append(chrX) Else sbName.Append("_"c)
            Next
            Return Path.Combine(strFolder, PostedFolderName, strKind & "-" & sbName.ToString() & ".json")
        End Function

        ''' <summary>Writes a posted document as JSON: Kind, Posted time, Header and Items, the fields as the code set them.</summary>
        Friend Shared Sub WritePosted(strFile As String, strKind As String, objHeader As Global.SageDataObject240.Fields, lstItems As List(Of Global.SageDataObject240.Fields))
            Dim objDoc As New JObject
            objDoc("Kind") = strKind
            objDoc("Posted") = DateTime.Now.ToString("s")
            objDoc("Header") = objHeader.ToJson()
            Dim objItems As New JArray
            For Each objFields In lstItems
                objItems.Add(objFields.ToJson())
            Next
            objDoc("Items") = objItems
            Directory.CreateDirectory(Path.GetDirectoryName(strFile))
            File.WriteAllText(strFile, objDoc.ToString(Formatting.Indented), New UTF8Encoding(False))
        End Sub


        ''' <summary>
        ''' Validates and stores one posted document: ACCOUNT_REF must be in strAccountList (one list,
        ''' or several joined by commas), every item's STOCK_CODE in "Stock", and the number
        ''' (strNumberField) not used before by this kind.
        ''' False with the workspace's last error set when a check fails.
        ''' </summary>
        Friend Shared Function Post(oWS As Global.SageDataObject240.WorkSpace, strKind As String, strAccountList As String, strNumberField As String,
                                    oHeader As Global.SageDataObject240.Fields, lstItems As List(Of Global.SageDataObject240.Fields)) As Boolean
            Dim objCompany As JObject = oWS.LoadCompany()
            Dim strAccount As String = oHeader.Text("ACCOUNT_REF")
            If strAccount = "" OrElse Array.TrueForAll(strAccountList.Split(","c), Function(strList) FindRecord(objCompany, strList, "Reference", strAccount) Is Nothing) Then
                oWS.LastErrorText = strKind & ": account '" & strAccount & "' is not in " & strAccountList & "."
                Return False
            End If
            For Each oItem In lstItems
                Dim strCode As String = oItem.Text("STOCK_CODE")
                If strCode = "" OrElse FindRecord(objCompany, "Stock", "STOCK_CODE", strCode) Is Nothing Then
                    oWS.LastErrorText = strKind & ": stock code '" & strCode & "' does not exist."
                    Return False
                End If
            Next
            Dim strNumber As String = oHeader.Text(strNumberField)
            If strNumber = "" Then
                oWS.LastErrorText = strKind & ": " & strNumberField & " is required."
                Return False
            End If
            Dim strFile As String = PostedFile(oWS.Folder, strKind, strNumber)
            If File.Exists(strFile) Then
                oWS.LastErrorText = strKind & ": " & strNumberField & " '" & strNumber & "' is already used."
                Return False
            End If
            WritePosted(strFile, strKind, oHeader, lstItems)
            oWS.LastErrorText = ""
            Return True
        End Function

    End Class

End Namespace
