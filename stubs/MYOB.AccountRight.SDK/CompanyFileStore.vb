' Stand-in for the MYOB AccountRight API server (company file storage): a company file is a folder with one JSON array file per record type (Customer.json, Item.json, ItemInvoice.json...), filtered with the $filter the program sends.
Imports System.IO
Imports System.Net
Imports System.Text
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace StandIn.MyobSdk

    ''' <summary>Reads, filters and writes the records of company file folders.</summary>
    Friend Module CompanyFileStore

        ''' <summary>Optional file in a company file folder: {"Name", "Username", "Password"}.</summary>
        Private Const mc_strSettingsFile As String = "CompanyFile.json"
        Private Const mc_intTokenLifeSeconds As Integer = 1200

        ''' <summary>Link properties checked on posting, and the record type each must point at.</summary>
        Private ReadOnly m_dicLinkTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"Customer", "Customer"}, {"Supplier", "Supplier"}, {"Employee", "Employee"}, {"Item", "Item"},
            {"Account", "Account"}, {"Job", "Job"}, {"TaxCode", "TaxCode"}, {"FreightTaxCode", "TaxCode"}}

        Private ReadOnly m_objLock As New Object

        Private ReadOnly m_objSerializer As JsonSerializer = JsonSerializer.Create(New JsonSerializerSettings With {
            .NullValueHandling = NullValueHandling.Ignore,
            .DateParseHandling = DateParseHandling.None})

#Region "Errors"

        ''' <summary>The error the real API gives for an HTTP failure: an ApiCommunicationException around a WebException.</summary>
        Public Function CommunicationError(intStatus As Integer, strStatus As String, objUri As Uri) As ApiCommunicationException
            Dim objWebEx As New WebException("The remote server returned an error: (" & intStatus & ") " & strStatus & ".", Nothing, WebExceptionStatus.ProtocolError, Nothing)
            Return New ApiCommunicationException("Encountered a communication error (" & If(objUri Is Nothing, "", objUri.ToString()) & ")", objWebEx)
        End Function

        Private Function ConnectError(objUri As Uri) As ApiCommunicationException
            Dim objWebEx As New WebException("Unable to connect to the remote server", Nothing, WebExceptionStatus.ConnectFailure, Nothing)
            Return New ApiCommunicationException("Encountered a communication error (" & If(objUri Is Nothing, "", objUri.ToString()) & ")", objWebEx)
        End Function

        Private Function ValidationError(lstMessages As List(Of String), objUri As Uri) As ApiValidationException
            Dim lstErrors As New List(Of ApiValidationException.ValidationError)
            For Each strMessage As String In lstMessages
                lstErrors.Add(New ApiValidationException.ValidationError With {.Name = "InvalidLink", .Message = strMessage})
            Next
            Dim objWebEx As New WebException("The remote server returned an error: (400) Bad Request.", Nothing, WebExceptionStatus.ProtocolError, Nothing)
            Return New ApiValidationException(lstErrors, objWebEx)
        End Function

#End Region

#Region "Sign-in"

        ''' <summary>
        ''' Tokens are made locally from random GUIDs in this stub, with no call to an OAuth server
        ''' as the real sign-in makes.
        ''' </summary>
        Public Function NewTokens() As OAuthTokens
            Return New OAuthTokens With {
                .AccessToken = NewToken(),
                .RefreshToken = NewToken(),
                .ExpiresIn = mc_intTokenLifeSeconds,
                .ReceivedTime = DateTime.UtcNow}
        End Function

        Private Function NewToken() As String
            Return Convert.ToBase64String(Guid.NewGuid().ToByteArray().Concat(Guid.NewGuid().ToByteArray()).ToArray())
        End Function

        ''' <summary>Cloud configurations (with a client id) need unexpired tokens in the key service.</summary>
        Private Sub CheckSignedIn(objConfig As IApiConfiguration, objKeyService As IOAuthKeyService, objUri As Uri)
            If objConfig Is Nothing OrElse String.IsNullOrEmpty(objConfig.ClientId) Then Exit Sub
            Dim objTokens As OAuthTokens = If(objKeyService Is Nothing, Nothing, objKeyService.OAuthResponse)
            If objTokens Is Nothing OrElse String.IsNullOrEmpty(objTokens.AccessToken) OrElse objTokens.HasExpired Then
                Throw CommunicationError(401, "Unauthorized", objUri)
            End If
        End Sub

#End Region

#Region "Company files"

        Public Function ListCompanyFiles(objConfig As IApiConfiguration, objKeyService As IOAuthKeyService) As CompanyFile()
            Dim objBase As Uri = Nothing
            If objConfig Is Nothing OrElse Not Uri.TryCreate(objConfig.ApiBaseUrl, UriKind.Absolute, objBase) Then
                Throw New ArgumentException("The API base URL is not an absolute URI.")
            End If
            CheckSignedIn(objConfig, objKeyService, objBase)
            ' A base URL that is not a file path fails here as a connection error, and a folder of
            ' that path stands in for the server, whereas the real SDK sends an HTTP request to
            ' the API base URL.
            If Not objBase.IsFile Then Throw ConnectError(objBase)
            If Not Directory.Exists(objBase.LocalPath) Then Throw CommunicationError(404, "Not Found", objBase)

            Dim lstFiles As New List(Of CompanyFile)
            For Each strFolder As String In Directory.GetDirectories(objBase.LocalPath).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase)
                Dim objSettings As JObject = ReadSettings(strFolder)
                Dim strName As String = Nothing
                If objSettings IsNot Nothing Then strName = CStr(objSettings("Name"))
                If String.IsNullOrEmpty(strName) Then strName = Path.GetFileName(strFolder)
                lstFiles.Add(New CompanyFile With {.Id = FolderId(strFolder), .Name = strName, .Uri = New Uri(strFolder)})
            Next
            Return lstFiles.ToArray()
        End Function

        ''' <summary>A stable Id for a folder: built from its full path.</summary>
        Private Function FolderId(strFolder As String) As Guid
            Using objMd5 = System.Security.Cryptography.MD5.Create()
                Return New Guid(objMd5.ComputeHash(Encoding.UTF8.GetBytes(Path.GetFullPath(strFolder).TrimEnd("/"c, "\"c))))
            End Using
        End Function

        Private Function ReadSettings(strFolder As String) As JObject
            Dim strFile As String = Path.Combine(strFolder, mc_strSettingsFile)
            If Not File.Exists(strFile) Then Return Nothing
            Return JObject.Parse(File.ReadAllText(strFile))
        End Function

        ''' <summary>
        ''' The folder of the company file, after the checks the API makes: signed in (cloud), the
        ''' folder exists (404), and the credentials match CompanyFile.json when it is present (401).
        ''' </summary>
        Public Function OpenFolder(objConfig As IApiConfiguration, objKeyService As IOAuthKeyService, cf As CompanyFile, objCredentials As ICompanyFileCredentials) As String
            If cf Is Nothing OrElse cf.Uri Is Nothing Then Throw New ArgumentNullException("cf", "The company file has no Uri.")
            CheckSignedIn(objConfig, objKeyService, cf.Uri)
            If Not cf.Uri.IsFile Then Throw ConnectError(cf.Uri)
            Dim strFolder As String = cf.Uri.LocalPath
            If Not Directory.Exists(strFolder) Then Throw CommunicationError(404, "Not Found", cf.Uri)

            Dim objSettings As JObject = ReadSettings(strFolder)
            If objSettings IsNot Nothing Then
                Dim strUser As String = If(CStr(objSettings("Username")), "")
                Dim strPassword As String = If(CStr(objSettings("Password")), "")
                Dim blnOk As Boolean = objCredentials IsNot Nothing AndAlso
                    String.Equals(If(objCredentials.Username, ""), strUser, StringComparison.OrdinalIgnoreCase) AndAlso
                    String.Equals(If(objCredentials.Password, ""), strPassword, StringComparison.Ordinal)
                If Not blnOk Then Throw CommunicationError(401, "Unauthorized", cf.Uri)
            End If
            Return strFolder
        End Function

#End Region

#Region "Records"

        Private Function RecordFile(strFolder As String, strType As String) As String
            Return Path.Combine(strFolder, strType & ".json")
        End Function

        ''' <summary>The stored records of one type; none when its file is absent.</summary>
        Private Function ReadRecords(strFolder As String, strType As String) As JArray
            Dim strFile As String = RecordFile(strFolder, strType)
            If Not File.Exists(strFile) Then Return New JArray()
            Using objReader As New JsonTextReader(New StringReader(File.ReadAllText(strFile)))
                objReader.DateParseHandling = DateParseHandling.None
                Return JArray.Load(objReader)
            End Using
        End Function

        Private Sub WriteRecords(strFolder As String, strType As String, arrRecords As JArray)
            Dim strFile As String = RecordFile(strFolder, strType)
            Dim strTemp As String = strFile & ".tmp"
            File.WriteAllText(strTemp, arrRecords.ToString(Formatting.Indented), New UTF8Encoding(False))
            If File.Exists(strFile) Then File.Delete(strFile)
            File.Move(strTemp, strFile)
        End Sub

        Public Function GetRange(Of T)(objConfig As IApiConfiguration, objKeyService As IOAuthKeyService, cf As CompanyFile, strQuery As String, objCredentials As ICompanyFileCredentials, strType As String) As PagedCollection(Of T)
            Dim strFolder As String = OpenFolder(objConfig, objKeyService, cf, objCredentials)
            Dim fnMatch As Func(Of JObject, Boolean)
            Try
                fnMatch = ODataFilter.Parse(strQuery)
            Catch ex As FormatException
                Throw CommunicationError(400, "Bad Request", cf.Uri)
            End Try

            Dim lstItems As New List(Of T)
            SyncLock m_objLock
                For Each objRecord As JToken In ReadRecords(strFolder, strType)
                    Dim objRow As JObject = TryCast(objRecord, JObject)
                    If objRow IsNot Nothing AndAlso fnMatch(objRow) Then lstItems.Add(objRow.ToObject(Of T)(m_objSerializer))
                Next
            End SyncLock
            ' Every matching record comes back in one page with only Items set, unlike the real
            ' API, which splits large results into pages and gives a link to the next page.
            Return New PagedCollection(Of T) With {.Items = lstItems.ToArray()}
        End Function

        ''' <summary>Stores a document with a new UID after checking its links; returns its location.</summary>
        Public Function Insert(objConfig As IApiConfiguration, objKeyService As IOAuthKeyService, cf As CompanyFile, objEntity As Object, objCredentials As ICompanyFileCredentials, strType As String) As String
            Dim strFolder As String = OpenFolder(objConfig, objKeyService, cf, objCredentials)
            If objEntity Is Nothing Then Throw New ArgumentNullException("entity")
            Dim objRow As JObject = JObject.FromObject(objEntity, m_objSerializer)
            Dim guidUID As Guid = Guid.NewGuid()
            objRow("UID") = guidUID.ToString()

            SyncLock m_objLock
                CheckLinks(strFolder, objRow, cf.Uri)
                Dim arrRecords As JArray = ReadRecords(strFolder, strType)
                arrRecords.Add(objRow)
                WriteRecords(strFolder, strType, arrRecords)
            End SyncLock
            Return cf.Uri.ToString().TrimEnd("/"c) & "/" & strType & "/" & guidUID.ToString()
        End Function

        ''' <summary>Stores a timesheet, replacing the one of the same employee and period, else adding it.</summary>
        Public Function UpdateTimesheet(objConfig As IApiConfiguration, objKeyService As IOAuthKeyService, cf As CompanyFile, objTimesheet As Contracts.Version2.Payroll.Timesheet, objCredentials As ICompanyFileCredentials) As String
            Const strType As String = "Timesheet"
            Dim strFolder As String = OpenFolder(objConfig, objKeyService, cf, objCredentials)
            If objTimesheet Is Nothing Then Throw New ArgumentNullException("entity")
            Dim objRow As JObject = JObject.FromObject(objTimesheet, m_objSerializer)
            Dim guidEmployee As Guid = If(objTimesheet.Employee Is Nothing, Guid.Empty, objTimesheet.Employee.UID)

            SyncLock m_objLock
                CheckLinks(strFolder, objRow, cf.Uri)
                Dim arrRecords As JArray = ReadRecords(strFolder, strType)
                Dim intIndex As Integer = -1
                For i As Integer = 0 To arrRecords.Count - 1
                    Dim objOld = CType(arrRecords(i), JObject).ToObject(Of Contracts.Version2.Payroll.Timesheet)(m_objSerializer)
                    If objOld.Employee IsNot Nothing AndAlso objOld.Employee.UID = guidEmployee AndAlso
                       objOld.StartDate.Date = objTimesheet.StartDate.Date AndAlso objOld.EndDate.Date = objTimesheet.EndDate.Date Then
                        intIndex = i
                        Exit For
                    End If
                Next
                If intIndex >= 0 Then
                    arrRecords(intIndex) = objRow
                Else
                    arrRecords.Add(objRow)
                End If
                WriteRecords(strFolder, strType, arrRecords)
            End SyncLock
            Return cf.Uri.ToString().TrimEnd("/"c) & "/" & strType & "/" & guidEmployee.ToString()
        End Function

        ''' <summary>
        ''' Every link (customer, supplier, employee, item, account, job, tax code), in the document
        ''' or its lines, must name a record held in the company file.
        ''' </summary>
        Private Sub CheckLinks(strFolder As String, objRow As JObject, objUri As Uri)
            Dim dicKnown As New Dictionary(Of String, HashSet(Of Guid))(StringComparer.OrdinalIgnoreCase)
            Dim lstMessages As New List(Of String)
            CheckLinksIn(strFolder, objRow, "", dicKnown, lstMessages)
            If lstMessages.Count > 0 Then Throw ValidationError(lstMessages, objUri)
        End Sub

        Private Sub CheckLinksIn(strFolder As String, objRow As JObject, strPath As String, dicKnown As Dictionary(Of String, HashSet(Of Guid)), lstMessages As List(Of String))
            For Each objProperty As JProperty In objRow.Properties()
                Dim strField As String = strPath & objProperty.Name
                Dim strType As String = Nothing
                Dim objLink As JObject = TryCast(objProperty.Value, JObject)
                If objLink IsNot Nothing AndAlso m_dicLinkTypes.TryGetValue(objProperty.Name, strType) Then
                    If Not dicKnown.ContainsKey(strType) Then
                        Dim setUIDs As New HashSet(Of Guid)
                        For Each objRecord As JToken In ReadRecords(strFolder, strType)
                            Dim guidUID As Guid
                            If TypeOf objRecord Is JObject AndAlso Guid.TryParse(CStr(objRecord("UID")), guidUID) Then setUIDs.Add(guidUID)
                        Next
                        dicKnown(strType) = setUIDs
                    End If
                    Dim strUID As String = CStr(objLink("UID"))
                    Dim guidLink As Guid
                    If Not Guid.TryParse(strUID, guidLink) OrElse Not dicKnown(strType).Contains(guidLink) Then
                        lstMessages.Add(strField & ": " & strType & " with UID '" & strUID & "' was not found in the company file.")
                    End If
                ElseIf objLink IsNot Nothing Then
                    CheckLinksIn(strFolder, objLink, strField & ".", dicKnown, lstMessages)
                ElseIf TypeOf objProperty.Value Is JArray Then
                    Dim arrItems As JArray = CType(objProperty.Value, JArray)
                    For i As Integer = 0 To arrItems.Count - 1
                        If TypeOf arrItems(i) Is JObject Then CheckLinksIn(strFolder, CType(arrItems(i), JObject), strField & "[" & i & "].", dicKnown, lstMessages)
                    Next
                End If
            Next
        End Sub

#End Region

    End Module

End Namespace
