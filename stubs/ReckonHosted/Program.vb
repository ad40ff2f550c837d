' Stand-in for the Reckon Accounts hosted API: an HTTP server on 127.0.0.1 that answers the JSON-wrapped qbXML posts through the QBXMLRP2Lib stand-in, on company files in one folder.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace StandIn.ReckonHosted

    ''' <summary>
    ''' mono ReckonHostedStandIn.exe &lt;port&gt; &lt;folder&gt;. POST {"FileName","Operation","UserName","Password"} with
    ''' "Authorization: Bearer &lt;token&gt;" to any path; FileName is a company file (QBXMLRP2Lib format) in the folder.
    ''' Replies {"Message":"OK","Data":"&lt;qbXML reply&gt;"} or {"Message":"Error: ...","Data":null}.
    ''' Prints "listening &lt;port&gt;" when ready; stops on a line "stop" on stdin (or SIGTERM).
    ''' </summary>
    Module Program
        Private m_strFolder As String

        Function Main(ByVal args As String()) As Integer
            Dim intPort As Integer
            If args.Length <> 2 OrElse Not Integer.TryParse(args(0), intPort) OrElse intPort <= 0 OrElse intPort > 65535 Then
                Console.Error.WriteLine("usage: mono ReckonHostedStandIn.exe <port> <folder>")
                Return 2
            End If
            If Not Directory.Exists(args(1)) Then
                Console.Error.WriteLine("folder not found: " & args(1))
                Return 2
            End If
            m_strFolder = Path.GetFullPath(args(1))

            Dim objListener As New HttpListener
            objListener.Prefixes.Add("http://127.0.0.1:" & intPort & "/")
            Try
                objListener.Start()
            Catch ex As Exception
                Console.Error.WriteLine("cannot listen on port " & intPort & ": " & ex.Message)
                Return 1
            End Try

            Dim objThread As New Thread(Sub() Serve(objListener)) With {.IsBackground = True}
            objThread.Start()
            Console.WriteLine("listening " & intPort)
            Console.Out.Flush()

            Do
                Dim strLine As String = Console.ReadLine()
                If strLine Is Nothing Then
                    ' stdin closed: keep serving until killed.
                    Thread.Sleep(Timeout.Infinite)
                ElseIf strLine.Trim().Equals("stop", StringComparison.OrdinalIgnoreCase) Then
                    Exit Do
                End If
            Loop
            objListener.Abort()
            Environment.Exit(0)
            Return 0
        End Function

        Private Sub Serve(objListener As HttpListener)
            Do
                Dim objContext As HttpListenerContext
                Try
                    objContext = objListener.GetContext()
                Catch ex As Exception
                    Return ' listener stopped
                End Try
                Try
                    Handle(objContext)
                Catch ex As Exception
                    Console.Error.WriteLine("request failed: " & ex.ToString())
                    Try
                        Reply(objContext, 500, "Error: " & ex.Message, Nothing)
                    Catch
                    End Try
                End Try
            Loop
        End Sub

        Private Sub Handle(objContext As HttpListenerContext)
            Dim objRequest As HttpListenerRequest = objContext.Request
            If objRequest.HttpMethod <> "POST" Then
                Reply(objContext, 405, "Error: The requested resource does not support http method '" & objRequest.HttpMethod & "'.", Nothing)
                Return
            End If

            Dim strAuth As String = If(objRequest.Headers("Authorization"), "").Trim()
            Dim strToken As String = ""
            If strAuth.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) Then strToken = strAuth.Substring(7).Trim()
            ' Any non-empty bearer token is accepted, and the UserName and Password fields are
            ' never read, unlike the hosted API, which authenticates the caller.
            If strToken.Length = 0 Then
                Reply(objContext, 401, "Error: Authorization has been denied for this request.", Nothing)
                Return
            End If

            Dim strBody As String
            Using objReader As New StreamReader(objRequest.InputStream, If(objRequest.ContentEncoding, Encoding.UTF8))
                strBody = objReader.ReadToEnd()
            End Using
            Dim objJson As JObject
            Try
                objJson = JObject.Parse(strBody)
            Catch ex As Exception
                Reply(objContext, 400, "Error: The request body is not valid JSON.", Nothing)
                Return
            End Try

            Dim strFileName As String = CStr(objJson("FileName"))
            Dim strOperation As String = CStr(objJson("Operation"))
            Dim strCompanyPath As String = ResolveCompanyFile(strFileName)
            If strCompanyPath Is Nothing Then
                Console.Error.WriteLine("POST file '" & strFileName & "': company file not found")
                Reply(objContext, 404, "Error: company file not found", Nothing)
                Return
            End If
            If String.IsNullOrWhiteSpace(strOperation) Then
                Reply(objContext, 400, "Error: no qbXML Operation was given.", Nothing)
                Return
            End If

            Dim strReply As String
            Dim objProcessor As New QBXMLRP2Lib.RequestProcessor2
            Try
                objProcessor.OpenConnection2("", "ReckonHostedStandIn", QBXMLRP2Lib.QBXMLRPConnectionType.localQBD)
                Dim strTicket As String = objProcessor.BeginSession(strCompanyPath, QBXMLRP2Lib.QBFileMode.qbFileOpenDoNotCare)
                Try
                    strReply = objProcessor.ProcessRequest(strTicket, strOperation)
                Finally
                    objProcessor.EndSession(strTicket)
                End Try
            Catch ex As Runtime.InteropServices.COMException
                Console.Error.WriteLine("POST file '" & strFileName & "': " & ex.Message)
                Reply(objContext, 200, "Error: " & ex.Message, Nothing)
                Return
            Finally
                objProcessor.CloseConnection()
            End Try
            Console.Error.WriteLine("POST file '" & strFileName & "': OK")
            Reply(objContext, 200, "OK", strReply)
        End Sub

        ''' <summary>The company file FileName names inside the folder (Windows separators allowed), or Nothing when there is none.</summary>
        Private Function ResolveCompanyFile(strFileName As String) As String
            If String.IsNullOrWhiteSpace(strFileName) Then Return Nothing
            Dim strRelative As String = strFileName.Trim().Replace("\"c, "/"c)
            If Path.IsPathRooted(strRelative) OrElse strRelative.Contains(":") OrElse strRelative.Contains("..") Then
                strRelative = Path.GetFileName(strRelative)
            End If
            Dim strPath As String = Path.GetFullPath(Path.Combine(m_strFolder, strRelative))
            If Not strPath.StartsWith(m_strFolder.TrimEnd("/"c) & "/") Then Return Nothing
            If File.Exists(strPath) Then Return strPath
            ' Names are matched without regard to case, as on the Windows host.
            Dim strDir As String = Path.GetDirectoryName(strPath)
            If Not Directory.Exists(strDir) Then Return Nothing
            For Each strCandidate As String In Directory.GetFiles(strDir)
                If String.Equals(Path.GetFileName(strCandidate), Path.GetFileName(strPath), StringComparison.OrdinalIgnoreCase) Then Return strCandidate
            Next
            Return Nothing
        End Function

        Private Sub Reply(objContext As HttpListenerContext, intStatus As Integer, strMessage As String, strData As String)
            Dim objJson As New JObject From {{"Message", strMessage}, {"Data", If(strData Is Nothing, JValue.CreateNull(), New JValue(strData))}}
            Dim bBody As Byte() = New UTF8Encoding(False).GetBytes(objJson.ToString(Formatting.None))
            With objContext.Response
                .StatusCode = intStatus
                .ContentType = "application/json; charset=utf-8"
                .ContentLength64 = bBody.Length
                .OutputStream.Write(bBody, 0, bBody.Length)
                .OutputStream.Close()
            End With
        End Sub
    End Module

End Namespace
