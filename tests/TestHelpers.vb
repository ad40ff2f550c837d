Imports System.Diagnostics
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Linq

''' <summary>
''' Runs the built program as a user would (mono, en-AU culture, backslash paths mapped), writes the
''' settings.xml it reads, builds input XML files, and answers message boxes of in-process windows.
''' </summary>
Public Module TestHelpers

    Public Class ProgramResult
        Public ExitCode As Integer
        Public StdOut As String
        Public StdErr As String
    End Class

    ''' <summary>Folder of the program under test (its exe and settings.xml sit beside the tests).</summary>
    Public ReadOnly Property ProgramDir As String
        Get
            Return Path.GetDirectoryName(GetType(TestHelpers).Assembly.Location)
        End Get
    End Property

    Public ReadOnly Property ProgramExe As String
        Get
            Return Path.Combine(ProgramDir, "BrivoRixMYOBLiveInterface.exe")
        End Get
    End Property

    Public Function NewTempDir() As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "brivorix-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    ''' <summary>Runs any command with the program's environment; extra variables override it.</summary>
    Public Function RunProcess(strFile As String, strArgs As String, Optional dicEnv As IDictionary(Of String, String) = Nothing, Optional intTimeoutMs As Integer = 120000) As ProgramResult
        Dim psi As New ProcessStartInfo(strFile, strArgs)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.WorkingDirectory = ProgramDir
        psi.EnvironmentVariables("LANG") = "en_AU.UTF-8"
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        If dicEnv IsNot Nothing Then
            For Each kv In dicEnv
                psi.EnvironmentVariables(kv.Key) = kv.Value
            Next
        End If
        Using p As Process = Process.Start(psi)
            Dim tOut = p.StandardOutput.ReadToEndAsync()
            Dim tErr = p.StandardError.ReadToEndAsync()
            If Not p.WaitForExit(intTimeoutMs) Then
                p.Kill()
                Throw New TimeoutException(strFile & " " & strArgs & " did not finish")
            End If
            Return New ProgramResult With {.ExitCode = p.ExitCode, .StdOut = tOut.Result, .StdErr = tErr.Result.Trim()}
        End Using
    End Function

    ''' <summary>Runs the program with the given command line, e.g. "-f job.xml -t 2".</summary>
    Public Function RunProgram(strArgs As String, Optional dicEnv As IDictionary(Of String, String) = Nothing) As ProgramResult
        Return RunProcess("mono", """" & ProgramExe & """ " & strArgs, dicEnv)
    End Function

    ''' <summary>
    ''' Writes settings.xml beside the program: the given fields, every other one at its default.
    ''' </summary>
    Public Sub WriteSettings(dicValues As IDictionary(Of String, String))
        Dim xRoot As New XElement("clsSettings")
        For Each kv In dicValues
            xRoot.Add(New XElement(kv.Key, kv.Value))
        Next
        xRoot.Save(Path.Combine(ProgramDir, "settings.xml"))
        ' The in-process copy of the settings follows the file too.
        BrivoRix.MYOBLiveInterface.g_AppSettings = BrivoRix.MYOBLiveInterface.clsSettings.LoadSettings()
    End Sub

    ''' <summary>
    ''' Writes a job's input file: one &lt;Line&gt; element per row, one child element per field.
    ''' </summary>
    Public Function WriteJobXml(strDir As String, ParamArray aRows() As IDictionary(Of String, String)) As String
        Dim xRoot As New XElement("Document")
        For Each dicRow In aRows
            Dim xLine As New XElement("Line")
            For Each kv In dicRow
                xLine.Add(New XElement(kv.Key, kv.Value))
            Next
            xRoot.Add(xLine)
        Next
        Dim strFile As String = Path.Combine(strDir, "job.xml")
        xRoot.Save(strFile)
        Return strFile
    End Function

    ''' <summary>Shorthand for a row or a settings list: Row("Name", "A", "Value", "1").</summary>
    Public Function Row(ParamArray aPairs() As String) As Dictionary(Of String, String)
        Dim dic As New Dictionary(Of String, String)
        For i As Integer = 0 To aPairs.Length - 1 Step 2
            dic(aPairs(i)) = aPairs(i + 1)
        Next
        Return dic
    End Function

    ''' <summary>
    ''' Runs an action on a window of the program (its handlers may show message boxes) and pumps
    ''' messages until bDone says so; every message box shown is closed and its text collected.
    ''' </summary>
    Public Function CollectMessageBoxes(action As Action, Optional bDone As Func(Of Boolean) = Nothing, Optional intTimeoutMs As Integer = 30000) As List(Of String)
        Dim lstMessages As New List(Of String)
        Dim objTimer As New Timer With {.Interval = 100}
        AddHandler objTimer.Tick, Sub()
                                      For Each objForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                          If objForm.GetType().Name = "MessageBoxForm" Then
                                              Dim fi = objForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                              lstMessages.Add(CStr(fi.GetValue(objForm)))
                                              objForm.Close()
                                          End If
                                      Next
                                  End Sub
        objTimer.Start()
        Try
            action()
            Dim dtEnd As Date = Date.Now.AddMilliseconds(intTimeoutMs)
            While bDone IsNot Nothing AndAlso Not bDone() AndAlso Date.Now < dtEnd
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            ' Lets a last message box open and close.
            Dim dtSettle As Date = Date.Now.AddMilliseconds(300)
            While Date.Now < dtSettle
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        Finally
            objTimer.Stop()
        End Try
        Return lstMessages
    End Function

End Module
