' These tests start the built program in three ways and check what each one reports. The job runs
' go through mono as a separate process, and the tests assert on its trimmed stderr and exit code.
' The settings window runs inside the test process, with its message boxes caught and closed by
' CollectMessageBoxes. The service runs under mono-service and is judged by its log file. All of
' these share the settings.xml beside the program: WriteSettings writes it and reloads the
' in-process copy, and the window's OK button rewrites it.
Imports BrivoRix.MYOBLiveInterface

''' <summary>
''' The three ways the program starts: a job from the command line, the settings window and the
''' Windows service.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Job_WithMissingInputFile_PrintsTheReadError()
        ' The file sits in a fresh empty folder, so it cannot exist. The read error still leaves
        ' exit code 0, so a failed job is seen only on stderr.
        Dim objResult = RunProgram("-f """ & Path.Combine(NewTempDir(), "missing.xml") & """ -t 2")
        Assert.Contains("missing.xml", objResult.StdErr)
        Assert.Equal(0, objResult.ExitCode)
    End Sub

    <Fact>
    Public Sub Job_WithoutType_PrintsTheParameterError()
        Dim objResult = RunProgram("-f job.xml")
        ' With no -t the program stops before reading the file, so job.xml need not exist.
        Assert.Equal("There are no parameter for XML file or transaction type.", objResult.StdErr)
    End Sub

    <Fact>
    Public Sub SettingsWindow_ShowsFiveTabs_OkSavesAndCancelCloses()
        WriteSettings(Row("BrivoRixSQLConnectionTimeOut", "30"))
        ' Deleting the file after the in-process settings are loaded makes the assertion below
        ' read only what OK saved.
        File.Delete(Path.Combine(ProgramDir, "settings.xml"))
        Using frm As New frmSettings()
            frm.Show()
            ' Compared exactly, including the double space in the first caption.
            Assert.Equal({"MYOB  Connection", "Xero Connection", "Reckon Accounts Connection", "Sage 50", "BrivoRix Connection"},
                         frm.tabControlMain.TabPages.Cast(Of System.Windows.Forms.TabPage).Select(Function(t) t.Text).ToArray())
            frm.txtMyobLocalApiUrl.Text = "file:///tmp/myob"
            ' No bDone is given, so the click runs and messages are pumped for only the 300 ms
            ' settle time.
            Dim lstMessages = CollectMessageBoxes(Sub() frm.btnOK.PerformClick())
            Assert.Equal({"Saved Successfully!"}, lstMessages.ToArray())
            Assert.Contains("<MYOBLocalApiUrl>file:///tmp/myob</MYOBLocalApiUrl>", File.ReadAllText(Path.Combine(ProgramDir, "settings.xml")))
        End Using
        Using frm As New frmSettings()
            frm.Show()
            frm.btnCancel.PerformClick()
            Assert.False(frm.Visible)
        End Using
    End Sub

    ''' <summary>Settings held open for reading elsewhere are still read, not replaced by defaults.</summary>
    <Fact>
    Public Sub Settings_AreReadFromAFileOpenForReading()
        WriteSettings(Row("MYOBUserID", "Keep"))
        ' This handle allows only other readers, so LoadSettings gets the stored value only if it
        ' opens the file read-only.
        Using fs As New FileStream(Path.Combine(ProgramDir, "settings.xml"), FileMode.Open, FileAccess.Read, FileShare.Read)
            Assert.Equal("Keep", clsSettings.LoadSettings().MYOBUserID)
        End Using
    End Sub

    <Fact>
    Public Sub Service_LogsStartAndStop()
        Dim strLogs As String = NewTempDir()
        WriteSettings(Row("LoggingFolder", strLogs))
        Dim strLock As String = Path.Combine(strLogs, "svc.lock")
        ' The log folder is new, so the single log file is this run's. The -l lock file appearing
        ' there shows mono-service has started, and -srv picks service mode.
        Dim psi As New Diagnostics.ProcessStartInfo("mono-service", String.Format("--no-daemon -l:""{0}"" -d:""{1}"" ""{2}"" -srv", strLock, ProgramDir, ProgramExe))
        psi.UseShellExecute = False
        psi.EnvironmentVariables("LANG") = "en_AU.UTF-8"
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Diagnostics.Process.Start(psi)
            Dim dtEnd = Date.Now.AddSeconds(30)
            While Not (Directory.GetFiles(strLogs, "BrivoRixSyncServiceLog*").Any() AndAlso File.Exists(strLock)) AndAlso Date.Now < dtEnd
                Threading.Thread.Sleep(200)
            End While
            ' SIGTERM makes mono-service stop the service, which should write the stop line before
            ' exiting.
            RunProcess("kill", "-TERM " & p.Id)
            Assert.True(p.WaitForExit(30000))
        End Using
        Dim strLog As String = File.ReadAllText(Directory.GetFiles(strLogs, "BrivoRixSyncServiceLog*").Single())
        Assert.Contains("BrivoRix Sync Service has been started.", strLog)
        Assert.Contains("BrivoRix Sync Service has been stopped.", strLog)
    End Sub

End Class
