' Stand-in helpers for the Xero OAuth 2.0 library (tenants, tokens, tasks): finds the organisation folder by OrganisationID under XERO_STANDIN_DIR, issues and checks access tokens, maps records to the models.

Imports System.IO
Imports System.Text
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports StandIn.XeroStore
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.Model.Accounting
Imports Xero.NetStandard.OAuth2.Token

Namespace StandIn.XeroOAuth2

    ''' <summary>Runs the work at once and hands back a finished task (errors inside the task).</summary>
    Friend Module clsTasks
        ''' <summary>
        ''' The work runs on the caller's thread before the task is returned, so the Async methods
        ''' built on it are already finished when they return. The library's client instead
        ''' completes its calls later, over HTTP.
        ''' </summary>
        Friend Function Run(Of T)(fnWork As Func(Of T)) As Task(Of T)
            Try
                Return Task.FromResult(fnWork())
            Catch ex As Exception
                Return Task.FromException(Of T)(ex)
            End Try
        End Function
    End Module

    ''' <summary>The organisation (tenant) folders, and records as models.</summary>
    Friend Module clsTenants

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
                Dim objRec = ReadObject(strDir, "Organisation")
                Dim objOrg = If(objRec Is Nothing, Nothing, ToModel(Of Organisation)(objRec))
                If objOrg IsNot Nothing AndAlso objOrg.OrganisationID.HasValue Then
                    lstResult.Add(New KeyValuePair(Of String, Organisation)(strDir, objOrg))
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

        ''' <summary>A record (or model) as a JSON object, null properties left out.</summary>
        Friend Function ToJObject(objModel As Object) As JObject
            Return JObject.FromObject(objModel, Serializer)
        End Function

        Friend Function ToModel(Of T)(objToken As JToken) As T
            Return objToken.ToObject(Of T)(Serializer)
        End Function

        ''' <summary>The records of an entity file that pass the where filter (all when blank), as models.</summary>
        Friend Function Query(Of T)(strOrgDir As String, strEntity As String, strWhere As String) As List(Of T)
            Return Filter(ReadArray(strOrgDir, strEntity).OfType(Of JObject)(), strWhere).Select(Function(r) ToModel(Of T)(r)).ToList()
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
            ' Only the access token is recorded; the refresh token is never stored or checked.
            ' RefreshAccessTokenAsync therefore gives fresh tokens for any non-empty refresh
            ' token, whereas Xero's identity service rejects an unknown refresh token with
            ' invalid_grant.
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

End Namespace

Namespace StandIn.XeroStore

    Partial Friend Class clsWhere
        ''' <summary>A where text that cannot be read: a 400 answer.</summary>
        Private Shared Function WhereError(strWhere As String, strWhy As String) As Exception
            Return New ApiException(400, "The where filter '" & strWhere & "' could not be read: " & strWhy & ".")
        End Function
    End Class

End Namespace
