' Stand-in for Xero.Api (older Xero OAuth 1.0 library): the organisation store (folder XERO_STANDIN_DIR/<consumer key>, one JSON file per record type) and JSON value helpers.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Xero.Api.Infrastructure.Exceptions

Namespace StandIn.XeroApi

    ''' <summary>One organisation's folder: reads and rewrites its JSON files whole.</summary>
    Friend Class OrgStore

        Private ReadOnly m_strConsumerKey As String

        Friend Sub New(strConsumerKey As String)
            m_strConsumerKey = strConsumerKey
        End Sub

        ''' <summary>The folder under XERO_STANDIN_DIR whose name equals the consumer key; XeroApiException when there is none.</summary>
        Friend ReadOnly Property Folder As String
            Get
                Dim strRoot As String = Environment.GetEnvironmentVariable("XERO_STANDIN_DIR")
                If String.IsNullOrEmpty(strRoot) OrElse Not Directory.Exists(strRoot) Then
                    Throw New XeroApiException("Unauthorized", New Exception("XERO_STANDIN_DIR does not name an existing folder of Xero organisations."))
                End If
                If Not String.IsNullOrEmpty(m_strConsumerKey) Then
                    Dim colFolders As String() = Directory.GetDirectories(strRoot)
                    For Each strFolder As String In colFolders
                        If String.Equals(Path.GetFileName(strFolder), m_strConsumerKey, StringComparison.Ordinal) Then Return strFolder
                    Next
                    For Each strFolder As String In colFolders
                        If String.Equals(Path.GetFileName(strFolder), m_strConsumerKey, StringComparison.OrdinalIgnoreCase) Then Return strFolder
                    Next
                End If
                Throw New XeroApiException("Unauthorized", New Exception("oauth_problem=consumer_key_unknown&oauth_problem_advice=Consumer key was not recognised"))
            End Get
        End Property

        Private Function FilePath(strEntity As String) As String
            Return Path.Combine(Folder, strEntity & ".json")
        End Function

        Private Shared Function Parse(strText As String) As JToken
            Using objReader As New JsonTextReader(New StringReader(strText))
                objReader.DateParseHandling = DateParseHandling.None
                objReader.FloatParseHandling = FloatParseHandling.Decimal
                Return JToken.ReadFrom(objReader)
            End Using
        End Function

        ''' <summary>The records of &lt;Entity&gt;.json (an empty array when the file is missing).</summary>
        Friend Function ReadList(strEntity As String) As JArray
            Dim strPath As String = FilePath(strEntity)
            If Not File.Exists(strPath) Then Return New JArray()
            Dim strText As String = File.ReadAllText(strPath)
            If strText.Trim().Length = 0 Then Return New JArray()
            Return DirectCast(Parse(strText), JArray)
        End Function

        ''' <summary>The single object of &lt;Entity&gt;.json, or Nothing when the file is missing.</summary>
        Friend Function ReadObject(strEntity As String) As JObject
            Dim strPath As String = FilePath(strEntity)
            If Not File.Exists(strPath) Then Return Nothing
            Dim strText As String = File.ReadAllText(strPath)
            If strText.Trim().Length = 0 Then Return Nothing
            Return DirectCast(Parse(strText), JObject)
        End Function

        ''' <summary>Rewrites &lt;Entity&gt;.json whole (indented, UTF-8 without BOM).</summary>
        Friend Sub WriteList(strEntity As String, colRecords As JArray)
            File.WriteAllText(FilePath(strEntity), colRecords.ToString(Formatting.Indented), New UTF8Encoding(False))
        End Sub

    End Class

    ''' <summary>Reading and writing JSON property values in the store's formats.</summary>
    Friend Module JsonValue

        Friend Const DateFormat As String = "yyyy-MM-ddTHH:mm:ss"

        ''' <summary>The property, matched ignoring case, or Nothing when absent or null.</summary>
        Friend Function Prop(objRecord As JObject, strName As String) As JToken
            If objRecord Is Nothing Then Return Nothing
            Dim objToken As JToken = objRecord.GetValue(strName, StringComparison.OrdinalIgnoreCase)
            If objToken Is Nothing OrElse objToken.Type = JTokenType.Null Then Return Nothing
            Return objToken
        End Function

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

        Friend Function ToDate(objValue As Object) As Date?
            If objValue Is Nothing Then Return Nothing
            If TypeOf objValue Is Date Then Return DirectCast(objValue, Date)
            If TypeOf objValue Is DateTimeOffset Then Return DirectCast(objValue, DateTimeOffset).DateTime
            Dim strValue As String = Convert.ToString(objValue, CultureInfo.InvariantCulture)
            Dim dtValue As Date
            If Date.TryParseExact(strValue, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then Return dtValue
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

        ''' <summary>Sets a property in the store's format; Nothing (and an empty Guid) is omitted.</summary>
        Friend Sub Put(objRecord As JObject, strName As String, objValue As Object)
            If objValue Is Nothing Then
                objRecord.Remove(strName)
                Return
            End If
            Dim objToken As JToken
            If TypeOf objValue Is JToken Then
                objToken = DirectCast(objValue, JToken)
            ElseIf TypeOf objValue Is Date Then
                objToken = New JValue(DirectCast(objValue, Date).ToString(DateFormat, CultureInfo.InvariantCulture))
            ElseIf TypeOf objValue Is Guid Then
                If DirectCast(objValue, Guid) = Guid.Empty Then
                    objRecord.Remove(strName)
                    Return
                End If
                objToken = New JValue(DirectCast(objValue, Guid).ToString("D"))
            ElseIf TypeOf objValue Is [Enum] Then
                objToken = New JValue(ApiEnum.ToApi(DirectCast(objValue, [Enum])))
            Else
                objToken = New JValue(objValue)
            End If
            objRecord(strName) = objToken
        End Sub

    End Module

End Namespace
