' Stand-in helpers for the Xero OAuth 2.0 library (store, tokens, tasks): organisation folders of JSON files under XERO_STANDIN_DIR, shared with the OAuth 1.0 stand-in.

Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Model.Accounting
Imports Xero.NetStandard.OAuth2.Token

Namespace StandIn.XeroOAuth2

    ''' <summary>Runs the work at once and hands back a finished task (errors inside the task).</summary>
    Friend Module clsTasks
        Friend Function Run(Of T)(fnWork As Func(Of T)) As Task(Of T)
            Try
                Return Task.FromResult(fnWork())
            Catch ex As Exception
                Return Task.FromException(Of T)(ex)
            End Try
        End Function
    End Module

    ''' <summary>The organisation folders and their record files.</summary>
    Friend Module clsStore

        Friend Const DATE_FORMAT As String = "yyyy-MM-ddTHH:mm:ss"
        Private ReadOnly m_eUtf8 As New UTF8Encoding(False)

        Friend ReadOnly Property Serializer As JsonSerializer
            Get
                Return JsonSerializer.Create(New JsonSerializerSettings With {
                    .NullValueHandling = NullValueHandling.Ignore,
                    .DateFormatString = DATE_FORMAT,
                    .DateTimeZoneHandling = DateTimeZoneHandling.Unspecified})
            End Get
        End Property

        ''' <summary>The store root, from the environment variable XERO_STANDIN_DIR.</summary>
        Friend Function RootDir() As String
            Dim strDir As String = Environment.GetEnvironmentVariable("XERO_STANDIN_DIR")
            If String.IsNullOrEmpty(strDir) Then
                Throw New InvalidOperationException("XERO_STANDIN_DIR is not set: it must name the folder of Xero organisation folders.")
            End If
            Directory.CreateDirectory(strDir)
            Return strDir
        End Function

        ''' <summary>Each sub-folder with an Organisation.json, with its folder path.</summary>
        Friend Function ListOrganisationFolders() As List(Of KeyValuePair(Of String, Organisation))
            Dim lstResult As New List(Of KeyValuePair(Of String, Organisation))
            Dim astrDirs = Directory.GetDirectories(RootDir())
            Array.Sort(astrDirs, StringComparer.Ordinal)
            For Each strDir In astrDirs
                Dim strFile As String = Path.Combine(strDir, "Organisation.json")
                If File.Exists(strFile) Then
                    Dim objOrg = ReadToken(strFile).ToObject(Of Organisation)(Serializer)
                    If objOrg IsNot Nothing AndAlso objOrg.OrganisationID.HasValue Then
                        lstResult.Add(New KeyValuePair(Of String, Organisation)(strDir, objOrg))
                    End If
                End If
            Next
            Return lstResult
        End Function

        Friend Function ListOrganisations() As List(Of Organisation)
            Return ListOrganisationFolders().Select(Function(p) p.Value).ToList()
        End Function

        ''' <summary>The folder whose Organisation.json has this OrganisationID; 404 when none.</summary>
        Friend Function FindOrgDir(strTenantId As String) As String
            Dim guidTenant As Guid
            If String.IsNullOrWhiteSpace(strTenantId) OrElse Not Guid.TryParse(strTenantId.Trim, guidTenant) Then
                Throw New ApiException(404, "The tenant id '" & strTenantId & "' is not a valid organisation id (xero-tenant-id).")
            End If
            For Each objPair In ListOrganisationFolders()
                If objPair.Value.OrganisationID.Value = guidTenant Then Return objPair.Key
            Next
            Throw New ApiException(404, "The organisation (tenant) '" & strTenantId & "' was not found or is not connected.")
        End Function

        Private Function ReadToken(strFile As String) As JToken
            Using objReader As New StreamReader(strFile, Encoding.UTF8, True)
                Return ParseToken(objReader.ReadToEnd())
            End Using
        End Function

        Private Function ParseToken(strJson As String) As JToken
            If String.IsNullOrWhiteSpace(strJson) Then Return Nothing
            Using objJr As New JsonTextReader(New StringReader(strJson))
                objJr.DateParseHandling = DateParseHandling.None
                objJr.FloatParseHandling = FloatParseHandling.Decimal
                Return JToken.ReadFrom(objJr)
            End Using
        End Function

        Private Function WriteToken(objToken As JToken) As String
            Dim objSb As New StringBuilder
            Using objSw As New StringWriter(objSb, Globalization.CultureInfo.InvariantCulture)
                Using objJw As New JsonTextWriter(objSw)
                    objJw.Formatting = Formatting.Indented
                    objJw.DateFormatString = DATE_FORMAT
                    objToken.WriteTo(objJw)
                End Using
            End Using
            Return objSb.ToString()
        End Function

        ''' <summary>The records of one entity file (missing file = empty list).</summary>
        Friend Function ReadArray(strOrgDir As String, strEntity As String) As JArray
            Dim strFile As String = Path.Combine(strOrgDir, strEntity & ".json")
            If Not File.Exists(strFile) Then Return New JArray()
            Dim objToken = ReadToken(strFile)
            If objToken Is Nothing Then Return New JArray()
            Return CType(objToken, JArray)
        End Function

        ''' <summary>A file holding one object (PayItems.json); Nothing when missing.</summary>
        Friend Function ReadObject(strOrgDir As String, strEntity As String) As JObject
            Dim strFile As String = Path.Combine(strOrgDir, strEntity & ".json")
            If Not File.Exists(strFile) Then Return Nothing
            Return TryCast(ReadToken(strFile), JObject)
        End Function

        ''' <summary>Reads, changes and rewrites one entity file whole while holding its lock.</summary>
        Friend Sub Modify(strOrgDir As String, strEntity As String, aChange As Action(Of JArray))
            Dim strFile As String = Path.Combine(strOrgDir, strEntity & ".json")
            Using objLock = New clsFileLock(strFile)
                Dim objArray As JArray = Nothing
                If File.Exists(strFile) Then objArray = TryCast(ReadToken(strFile), JArray)
                If objArray Is Nothing Then objArray = New JArray()
                aChange(objArray)
                WriteWhole(strFile, WriteToken(objArray))
            End Using
        End Sub

        ''' <summary>Writes a temporary file and renames it over the target, so readers never see half a file.</summary>
        Friend Sub WriteWhole(strFile As String, strText As String)
            Dim strTemp As String = strFile & "." & Guid.NewGuid().ToString("N") & ".tmp"
            File.WriteAllText(strTemp, strText, m_eUtf8)
            If File.Exists(strFile) Then
                File.Replace(strTemp, strFile, Nothing)
            Else
                File.Move(strTemp, strFile)
            End If
        End Sub

        ''' <summary>A record (or model) as a JSON object, null properties left out.</summary>
        Friend Function ToJObject(objModel As Object) As JObject
            Return JObject.FromObject(objModel, Serializer)
        End Function

        Friend Function ToModel(Of T)(objToken As JToken) As T
            Return objToken.ToObject(Of T)(Serializer)
        End Function

        ''' <summary>The records of an entity file that pass the where filter (all when blank).</summary>
        Friend Function Query(Of T)(strOrgDir As String, strEntity As String, strWhere As String) As List(Of T)
            Dim objFilter As clsWhere = If(String.IsNullOrWhiteSpace(strWhere), Nothing, New clsWhere(strWhere))
            Dim lstResult As New List(Of T)
            For Each objRec As JObject In ReadArray(strOrgDir, strEntity).OfType(Of JObject)()
                If objFilter Is Nothing OrElse objFilter.Matches(objRec) Then lstResult.Add(ToModel(Of T)(objRec))
            Next
            Return lstResult
        End Function

        ''' <summary>The property of a record as a Guid, Nothing when absent or not a Guid.</summary>
        Friend Function GuidOf(objRec As JObject, strName As String) As Guid?
            Dim objVal = objRec.GetValue(strName, StringComparison.OrdinalIgnoreCase)
            Dim guidVal As Guid
            If objVal IsNot Nothing AndAlso objVal.Type <> JTokenType.Null AndAlso Guid.TryParse(objVal.ToString(), guidVal) Then Return guidVal
            Return Nothing
        End Function

        ''' <summary>True when the record's property is this Guid.</summary>
        Friend Function HasGuid(objRec As JObject, strName As String, guidVal As Guid) As Boolean
            Dim guidRec = GuidOf(objRec, strName)
            Return guidRec.HasValue AndAlso guidRec.Value = guidVal
        End Function

        Friend Function StringOf(objRec As JObject, strName As String) As String
            Dim objVal = objRec.GetValue(strName, StringComparison.OrdinalIgnoreCase)
            If objVal Is Nothing OrElse objVal.Type = JTokenType.Null Then Return Nothing
            Return objVal.ToString()
        End Function

    End Module

    ''' <summary>Access tokens issued by XeroClient, kept in &lt;XERO_STANDIN_DIR&gt;/.tokens.json (token → expiry, UTC).</summary>
    Friend Module clsTokenStore

        Private Const TOKEN_MINUTES As Integer = 30
        Private Const RANDOM_CHARS As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789-_"

        Private Function TokensFile() As String
            Return Path.Combine(RootDir(), ".tokens.json")
        End Function

        Friend Function NewRandom(intLength As Integer) As String
            Dim abData(intLength - 1) As Byte
            Using objRng As New Security.Cryptography.RNGCryptoServiceProvider()
                objRng.GetBytes(abData)
            End Using
            Dim objSb As New StringBuilder
            For Each bVal In abData
                objSb.Append(RANDOM_CHARS(bVal And &H3F))
            Next
            Return objSb.ToString()
        End Function

        ''' <summary>Fresh tokens; the access token is recorded with its expiry.</summary>
        Friend Function Issue() As XeroOAuth2Token
            Dim objToken As New XeroOAuth2Token With {
                .AccessToken = NewRandom(48),
                .RefreshToken = NewRandom(48),
                .ExpiresAtUtc = DateTime.UtcNow.AddMinutes(TOKEN_MINUTES)}
            Using objLock = New clsFileLock(TokensFile())
                Dim dicTokens = ReadTokens()
                For Each strOld In dicTokens.Where(Function(p) p.Value < DateTime.UtcNow).Select(Function(p) p.Key).ToList()
                    dicTokens.Remove(strOld)
                Next
                dicTokens(objToken.AccessToken) = objToken.ExpiresAtUtc
                WriteWhole(TokensFile(), JsonConvert.SerializeObject(dicTokens, Formatting.Indented))
            End Using
            Return objToken
        End Function

        Private Function ReadTokens() As Dictionary(Of String, DateTime)
            Dim strFile As String = TokensFile()
            Dim strJson As String = If(File.Exists(strFile), File.ReadAllText(strFile, Encoding.UTF8), "")
            Dim dicTokens As Dictionary(Of String, DateTime) = Nothing
            If Not String.IsNullOrWhiteSpace(strJson) Then
                dicTokens = JsonConvert.DeserializeObject(Of Dictionary(Of String, DateTime))(strJson,
                    New JsonSerializerSettings With {.DateTimeZoneHandling = DateTimeZoneHandling.Utc})
            End If
            Return If(dicTokens, New Dictionary(Of String, DateTime))
        End Function

        ''' <summary>401 unless the token was issued here and has not expired.</summary>
        Friend Sub CheckAccessToken(strAccessToken As String)
            If String.IsNullOrWhiteSpace(strAccessToken) Then
                Throw New ApiException(401, "Unauthorized: no access token was given (AuthenticationUnsuccessful).")
            End If
            Dim dicTokens As Dictionary(Of String, DateTime)
            dicTokens = ReadTokens()
            Dim dtExpiry As DateTime
            If Not dicTokens.TryGetValue(strAccessToken, dtExpiry) Then
                Throw New ApiException(401, "Unauthorized: the access token is not valid (AuthenticationUnsuccessful).")
            End If
            If dtExpiry <= DateTime.UtcNow Then
                Throw New ApiException(401, "Unauthorized: the access token expired at " & dtExpiry.ToString("yyyy-MM-dd HH:mm:ss") & " UTC (TokenExpired).")
            End If
        End Sub

        ''' <summary>Checks the token, then finds the tenant's organisation folder.</summary>
        Friend Function Open(strAccessToken As String, strTenantId As String) As String
            CheckAccessToken(strAccessToken)
            Return FindOrgDir(strTenantId)
        End Function

    End Module

    ''' <summary>A writer's lock on a store file: &lt;file&gt;.lock made exclusively (works across processes); a lock older than 30 s is taken as left over.</summary>
    Friend Class clsFileLock
        Implements IDisposable

        Private ReadOnly m_strLock As String

        Public Sub New(strFile As String)
            m_strLock = strFile & ".lock"
            Dim dtGiveUp As DateTime = DateTime.UtcNow.AddSeconds(30)
            Do
                Try
                    Using objFs As New FileStream(m_strLock, FileMode.CreateNew, FileAccess.Write, FileShare.None)
                    End Using
                    Return
                Catch ex As IOException When DateTime.UtcNow < dtGiveUp
                    Try
                        If File.Exists(m_strLock) AndAlso File.GetLastWriteTimeUtc(m_strLock) < DateTime.UtcNow.AddSeconds(-30) Then File.Delete(m_strLock)
                    Catch exOld As IOException
                    End Try
                    Thread.Sleep(20)
                End Try
            Loop
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                File.Delete(m_strLock)
            Catch ex As IOException
            End Try
        End Sub
    End Class

End Namespace
