' Stand-in helper shared by both Xero stand-ins (Xero.NetStandard.OAuth2 and, linked in, Xero.Api): an organisation folder's JSON record files (read, locked whole rewrite, where filter) and JSON value helpers.

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace StandIn.XeroStore

    ''' <summary>The record files &lt;org folder&gt;/&lt;Entity&gt;.json (each library finds the folder its own way).</summary>
    Friend Module clsStore

        Friend Const DATE_FORMAT As String = "yyyy-MM-ddTHH:mm:ss"
        Private ReadOnly m_eUtf8 As New UTF8Encoding(False)

        Private Function ReadToken(strFile As String) As JToken
            Dim strJson As String
            Using objReader As New StreamReader(strFile, Encoding.UTF8, True)
                strJson = objReader.ReadToEnd()
            End Using
            If String.IsNullOrWhiteSpace(strJson) Then Return Nothing
            Using objJr As New JsonTextReader(New StringReader(strJson))
                objJr.DateParseHandling = DateParseHandling.None
                objJr.FloatParseHandling = FloatParseHandling.Decimal
                Return JToken.ReadFrom(objJr)
            End Using
        End Function

        Private Function WriteToken(objToken As JToken) As String
            Dim objSb As New StringBuilder
            Using objSw As New StringWriter(objSb, CultureInfo.InvariantCulture)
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

        ''' <summary>A file holding one object (Organisation.json, PayItems.json); Nothing when missing.</summary>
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

        ''' <summary>The records that pass the where filter (all when blank).</summary>
        Friend Function Filter(colRecords As IEnumerable(Of JObject), strWhere As String) As List(Of JObject)
            If String.IsNullOrWhiteSpace(strWhere) Then Return colRecords.ToList()
            Dim objWhere As New clsWhere(strWhere)
            Return colRecords.Where(Function(r) objWhere.Matches(r)).ToList()
        End Function

    End Module

    ''' <summary>Reading JSON property values in the store's formats (names matched ignoring case).</summary>
    Friend Module clsJson

        ''' <summary>The property, or Nothing when absent or null.</summary>
        Friend Function Prop(objRecord As JObject, strName As String) As JToken
            If objRecord Is Nothing Then Return Nothing
            Dim objToken As JToken = objRecord.GetValue(strName, StringComparison.OrdinalIgnoreCase)
            If objToken Is Nothing OrElse objToken.Type = JTokenType.Null Then Return Nothing
            Return objToken
        End Function

        ''' <summary>A plain value as read (String, Long, Decimal, Boolean); an object or array as its JSON text.</summary>
        Friend Function Raw(objToken As JToken) As Object
            If objToken Is Nothing Then Return Nothing
            If TypeOf objToken Is JValue Then Return DirectCast(objToken, JValue).Value
            Return objToken.ToString(Formatting.None)
        End Function

        Friend Function Str(objRecord As JObject, strName As String) As String
            Dim objValue As Object = Raw(Prop(objRecord, strName))
            If objValue Is Nothing Then Return Nothing
            Return Convert.ToString(objValue, CultureInfo.InvariantCulture)
        End Function

        Friend Function ToGuid(objValue As Object) As Guid?
            If objValue Is Nothing Then Return Nothing
            If TypeOf objValue Is Guid Then Return DirectCast(objValue, Guid)
            Dim guiValue As Guid
            If Guid.TryParse(Convert.ToString(objValue, CultureInfo.InvariantCulture), guiValue) Then Return guiValue
            Return Nothing
        End Function

        Friend Function GuidOf(objRecord As JObject, strName As String) As Guid?
            Return ToGuid(Raw(Prop(objRecord, strName)))
        End Function

        ''' <summary>True when the record's property is this Guid.</summary>
        Friend Function HasGuid(objRecord As JObject, strName As String, guidVal As Guid) As Boolean
            Dim guidRec = GuidOf(objRecord, strName)
            Return guidRec.HasValue AndAlso guidRec.Value = guidVal
        End Function

        Friend Function ToDate(objValue As Object) As Date?
            If objValue Is Nothing Then Return Nothing
            If TypeOf objValue Is Date Then Return DirectCast(objValue, Date)
            If TypeOf objValue Is DateTimeOffset Then Return DirectCast(objValue, DateTimeOffset).DateTime
            Dim strValue As String = Convert.ToString(objValue, CultureInfo.InvariantCulture)
            Dim dtValue As Date
            If Date.TryParseExact(strValue, DATE_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then Return dtValue
            If Date.TryParse(strValue, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, dtValue) Then Return dtValue
            Return Nothing
        End Function

        Friend Function DateOf(objRecord As JObject, strName As String) As Date?
            Return ToDate(Raw(Prop(objRecord, strName)))
        End Function

        Friend Function ToDec(objValue As Object) As Decimal?
            If objValue Is Nothing Then Return Nothing
            Dim decValue As Decimal
            If Decimal.TryParse(Convert.ToString(objValue, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, decValue) Then Return decValue
            Return Nothing
        End Function

        Friend Function DecOf(objRecord As JObject, strName As String) As Decimal?
            Return ToDec(Raw(Prop(objRecord, strName)))
        End Function

        Friend Function ObjOf(objRecord As JObject, strName As String) As JObject
            Return TryCast(Prop(objRecord, strName), JObject)
        End Function

        Friend Function ArrOf(objRecord As JObject, strName As String) As IEnumerable(Of JToken)
            Dim objArray As JArray = TryCast(Prop(objRecord, strName), JArray)
            If objArray Is Nothing Then Return New List(Of JToken)()
            Return objArray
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
