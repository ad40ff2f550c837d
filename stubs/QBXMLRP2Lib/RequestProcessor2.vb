' Stand-in for QBXMLRP2Lib (Reckon Accounts desktop qbXML request processor, COM): answers qbXML from a plain XML company file (format in CompanyFile.vb).
Imports System.Runtime.InteropServices

Namespace QBXMLRP2Lib

    ''' <summary>How the processor reaches Reckon Accounts. Only a local desktop connection exists here.</summary>
    Public Enum QBXMLRPConnectionType
        localQBD = 1
    End Enum

    ''' <summary>How the company file is opened. The stand-in does not lock users out, so any mode is "do not care".</summary>
    Public Enum QBFileMode
        qbFileOpenDoNotCare = 2
    End Enum

    ''' <summary>
    ''' Request processor: OpenConnection2, then BeginSession on a company file (see CompanyFile.vb),
    ''' ProcessRequest for each qbXML message, EndSession and CloseConnection. Errors are COMExceptions
    ''' as from the real COM object.
    ''' </summary>
    Public Class RequestProcessor2
        Private Const mc_intEFail As Integer = &H80004005

        Private m_blnConnected As Boolean = False
        Private m_strAppName As String = ""
        Private ReadOnly m_objSessions As New System.Collections.Generic.Dictionary(Of String, String)

        Public Sub New()
        End Sub

        Public Sub OpenConnection2(ByVal appID As String, ByVal appName As String, ByVal connType As QBXMLRPConnectionType)
            m_strAppName = If(appName, "")
            m_blnConnected = True
        End Sub

        ''' <summary>Opens the company file at qbFile and returns a session ticket.</summary>
        Public Function BeginSession(ByVal qbFile As String, ByVal openMode As QBFileMode) As String
            If Not m_blnConnected Then
                Throw New COMException("BeginSession was called before OpenConnection2.", mc_intEFail)
            End If
            Dim strPath As String = StandIn.ReckonCompany.CompanyFile.CheckPath(qbFile)
            Dim strTicket As String = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
            SyncLock m_objSessions
                m_objSessions(strTicket) = strPath
            End SyncLock
            Return strTicket
        End Function

        ''' <summary>Answers every request in the message from the session's company file; adds are saved to it.</summary>
        Public Function ProcessRequest(ByVal ticket As String, ByVal inputRequest As String) As String
            Dim strPath As String = Nothing
            SyncLock m_objSessions
                If ticket Is Nothing OrElse Not m_objSessions.TryGetValue(ticket, strPath) Then
                    Throw New COMException("The ticket parameter is invalid: there is no open session with ticket '" & ticket & "'.", mc_intEFail)
                End If
            End SyncLock
            Return StandIn.ReckonCompany.QbXmlHandler.Process(strPath, inputRequest)
        End Function

        Public Sub EndSession(ByVal ticket As String)
            SyncLock m_objSessions
                If ticket Is Nothing OrElse Not m_objSessions.Remove(ticket) Then
                    Throw New COMException("The ticket parameter is invalid: there is no open session with ticket '" & ticket & "'.", mc_intEFail)
                End If
            End SyncLock
        End Sub

        Public Sub CloseConnection()
            SyncLock m_objSessions
                m_objSessions.Clear()
            End SyncLock
            m_blnConnected = False
        End Sub
    End Class

End Namespace
