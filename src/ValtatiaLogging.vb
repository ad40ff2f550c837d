Imports System.IO

Namespace Global.Valtatia.Logging

    ''' <summary>
    ''' Write in FileLogListener compares these values as numbers, so their order sets the
    ''' filtering: a listener at Info drops Debug and keeps Info and Error.
    ''' </summary>
    Public Enum LogLevel
        Debug
        Info
        [Error]
    End Enum

    ''' <summary>
    ''' Process-wide log: every message goes to each listener added, as the listener's level allows.
    ''' </summary>
    Public NotInheritable Class Log
        ''' <summary>
        ''' The list is locked both when adding and when writing, so a listener added from another
        ''' thread never changes the list during the loop in Write.
        ''' </summary>
        Private Shared ReadOnly m_lstListeners As New List(Of FileLogListener)

        Public Shared Sub AddListener(objListener As FileLogListener)
            SyncLock m_lstListeners
                m_lstListeners.Add(objListener)
            End SyncLock
        End Sub

        Public Shared Sub LogInfo(strMessage As String)
            Write(LogLevel.Info, strMessage)
        End Sub

        Public Shared Sub LogError(strMessage As String)
            Write(LogLevel.Error, strMessage)
        End Sub

        Private Shared Sub Write(enmLevel As LogLevel, strMessage As String)
            SyncLock m_lstListeners
                ' Listeners run in the order they were added, all under one lock, so writes from
                ' different threads do not interleave. An exception from one listener skips the
                ' listeners after it.
                For Each objListener As FileLogListener In m_lstListeners
                    objListener.Write(enmLevel, strMessage)
                Next
            End SyncLock
        End Sub
    End Class

    ''' <summary>
    ''' Writes each message at or above its level as one line to a daily file
    ''' "&lt;prefix&gt;_yyyyMMdd.log" in its folder.
    ''' </summary>
    Public Class FileLogListener
        Private ReadOnly m_enmLevel As LogLevel
        Private ReadOnly m_strFolder As String
        Private ReadOnly m_strPrefix As String

        Public Sub New(enmLevel As LogLevel, strFolder As String, strPrefix As String)
            m_enmLevel = enmLevel
            m_strFolder = strFolder
            m_strPrefix = strPrefix
        End Sub

        Public Sub Write(enmLevel As LogLevel, strMessage As String)
            If enmLevel < m_enmLevel Then Return
            ' The current date is read on each write, so messages after midnight go to a new file.
            Dim strFile As String = Path.Combine(m_strFolder, m_strPrefix & "_" & Date.Now.ToString("yyyyMMdd") & ".log")
            ' AppendAllText creates the file when it is missing. The time uses a 12-hour clock
            ' with AM/PM, and the level is in capitals, such as ERROR.
            File.AppendAllText(strFile, Date.Now.ToString("dd/MM/yyyy hh:mm:ss tt") & " " & enmLevel.ToString().ToUpper() & " " & strMessage & Environment.NewLine)
        End Sub
    End Class

End Namespace
