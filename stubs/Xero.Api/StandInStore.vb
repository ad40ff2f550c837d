' Stand-in for Xero.Api (older Xero OAuth 1.0 library): finds the organisation folder XERO_STANDIN_DIR/<consumer key> for the shared store (..\Xero.NetStandard.OAuth2\StandInStore.vb) and writes JSON values in the store's formats.
Imports System.Globalization
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports StandIn.XeroStore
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

        ''' <summary>The records of &lt;Entity&gt;.json (an empty array when the file is missing).</summary>
        Friend Function ReadList(strEntity As String) As JArray
            Return ReadArray(Folder, strEntity)
        End Function

        ''' <summary>The single object of &lt;Entity&gt;.json, or Nothing when the file is missing.</summary>
        Friend Function ReadObject(strEntity As String) As JObject
            Return clsStore.ReadObject(Folder, strEntity)
        End Function

        ''' <summary>Reads, changes and rewrites &lt;Entity&gt;.json whole under its lock.</summary>
        Friend Sub Modify(strEntity As String, aChange As Action(Of JArray))
            clsStore.Modify(Folder, strEntity, aChange)
        End Sub

    End Class

    ''' <summary>Writing JSON property values in the store's formats.</summary>
    Friend Module JsonValue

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
                objToken = New JValue(DirectCast(objValue, Date).ToString(DATE_FORMAT, CultureInfo.InvariantCulture))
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

Namespace StandIn.XeroStore

    Partial Friend Class clsWhere
        ''' <summary>A where string that cannot be read: the library's BadRequest.</summary>
        Private Shared Function WhereError(strWhere As String, strWhy As String) As Exception
            Return New XeroApiException("BadRequest", New ArgumentException("Invalid where clause (" & strWhy & "): " & strWhere))
        End Function
    End Class

End Namespace
