' Stand-in for SQL Server (one client connection): answers PRELOGIN, LOGIN7, SQL batches, sp_executesql RPCs, transaction requests and attentions over TDS 7.4.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Namespace StandIn.SqlServer

  Friend Class TdsSession
    Private Const ServerName As String = "BRIVORIX-STANDIN"
    Private Const PacketBatch As Integer = &H1
    Private Const PacketRpc As Integer = &H3
    Private Const PacketReply As Integer = &H4
    Private Const PacketAttention As Integer = &H6
    Private Const PacketTransaction As Integer = &HE
    Private Const PacketLogin7 As Integer = &H10
    Private Const PacketPreLogin As Integer = &H12

    Private Shared s_intNextSpid As Integer = 51

    Private ReadOnly m_objClient As TcpClient
    Private ReadOnly m_objStream As NetworkStream
    Private ReadOnly m_objSettings As ServerSettings
    Private ReadOnly m_intSpid As Integer
    Private m_intPacketSize As Integer = 4096
    Private m_blnLoggedIn As Boolean
    Private m_strDatabase As String = "master"
    Private m_objBackend As SqliteBackend
    Private m_lngTransactionId As Long
    Private m_lngNextTransactionId As Long = 1

    Public Sub New(objClient As TcpClient, objSettings As ServerSettings)
      m_objClient = objClient
      m_objClient.NoDelay = True
      m_objStream = objClient.GetStream()
      m_objSettings = objSettings
      m_intSpid = Threading.Interlocked.Increment(s_intNextSpid)
    End Sub

    ''' <summary>Serves requests until the client disconnects.</summary>
    Public Sub Run()
      Try
        Do
          Dim intType As Integer
          Dim intStatus As Integer
          Dim abytMessage = ReadMessage(intType, intStatus)
          If abytMessage Is Nothing Then Exit Do
          If (intStatus And &H18) <> 0 AndAlso m_blnLoggedIn AndAlso intType <> PacketAttention Then ResetConnection()
          Select Case intType
            Case PacketPreLogin
              SendPreLoginReply()
            Case PacketLogin7
              If Not HandleLogin(abytMessage) Then Exit Do
            Case PacketAttention
              Dim objAttn As New TdsWriter()
              objAttn.WriteDone(&HFD, TdsWriter.DoneAttn, 0, 0)
              SendMessage(objAttn)
            Case PacketBatch, PacketRpc, PacketTransaction
              If Not m_blnLoggedIn Then Exit Do
              Dim objReply As New TdsWriter()
              If (intStatus And &H18) <> 0 Then objReply.WriteEnvChangeBytes(18, New Byte() {}, New Byte() {})
              Select Case intType
                Case PacketBatch : HandleBatch(abytMessage, objReply)
                Case PacketRpc : HandleRpc(abytMessage, objReply)
                Case Else : HandleTransaction(abytMessage, objReply)
              End Select
              SendMessage(objReply)
            Case Else
              Exit Do
          End Select
        Loop
      Catch ex As IOException
        ' client went away
      Catch ex As ObjectDisposedException
      Catch ex As Exception
        Console.Error.WriteLine("session " & m_intSpid & ": " & ex.ToString())
      Finally
        If m_objBackend IsNot Nothing Then m_objBackend.Dispose()
        m_objClient.Close()
      End Try
    End Sub

#Region "Packets"

    ''' <summary>Reads packets up to end-of-message; Nothing when the connection closes.</summary>
    Private Function ReadMessage(ByRef intType As Integer, ByRef intStatus As Integer) As Byte()
      Dim objMessage As New MemoryStream()
      Dim blnFirst = True
      Do
        Dim abytHeader = ReadExact(8)
        If abytHeader Is Nothing Then Return Nothing
        Dim intLength = (CInt(abytHeader(2)) << 8) Or abytHeader(3)
        If intLength < 8 Then Throw New IOException("Bad TDS packet length.")
        Dim abytBody = ReadExact(intLength - 8)
        If abytBody Is Nothing Then Return Nothing
        If blnFirst Then
          intType = abytHeader(0)
          intStatus = abytHeader(1)
          blnFirst = False
        End If
        objMessage.Write(abytBody, 0, abytBody.Length)
        If (abytHeader(1) And &H1) <> 0 Then Exit Do
      Loop
      Return objMessage.ToArray()
    End Function

    Private Function ReadExact(intCount As Integer) As Byte()
      Dim abytData(intCount - 1) As Byte
      Dim intRead = 0
      While intRead < intCount
        Dim intGot = m_objStream.Read(abytData, intRead, intCount - intRead)
        If intGot <= 0 Then Return Nothing
        intRead += intGot
      End While
      Return abytData
    End Function

    ''' <summary>Sends a reply message in packets of the negotiated size.</summary>
    Private Sub SendMessage(objWriter As TdsWriter)
      Dim abytData = objWriter.ToArray()
      Dim intChunk = m_intPacketSize - 8
      Dim intPos = 0
      Dim intPacketId = 1
      Do
        Dim intLen = Math.Min(intChunk, abytData.Length - intPos)
        Dim blnLast = intPos + intLen >= abytData.Length
        Dim abytPacket(intLen + 7) As Byte
        abytPacket(0) = PacketReply
        abytPacket(1) = CByte(If(blnLast, 1, 0))
        abytPacket(2) = CByte(((intLen + 8) >> 8) And &HFF)
        abytPacket(3) = CByte((intLen + 8) And &HFF)
        abytPacket(4) = CByte((m_intSpid >> 8) And &HFF)
        abytPacket(5) = CByte(m_intSpid And &HFF)
        abytPacket(6) = CByte(intPacketId And &HFF)
        Array.Copy(abytData, intPos, abytPacket, 8, intLen)
        m_objStream.Write(abytPacket, 0, abytPacket.Length)
        intPos += intLen
        intPacketId += 1
        If blnLast Then Exit Do
      Loop
      m_objStream.Flush()
    End Sub

#End Region

#Region "Pre-login and login"

    ''' <summary>VERSION 15.0.2000, ENCRYPTION NOT_SUP (so no TLS), INSTOPT ok, MARS off.</summary>
    Private Sub SendPreLoginReply()
      Dim abytVersion As Byte() = {15, 0, &H7, &HD0, 0, 0}
      Dim lstOptions As New List(Of Tuple(Of Integer, Byte()))
      lstOptions.Add(Tuple.Create(0, abytVersion))
      lstOptions.Add(Tuple.Create(1, New Byte() {2}))
      lstOptions.Add(Tuple.Create(2, New Byte() {0}))
      lstOptions.Add(Tuple.Create(4, New Byte() {0}))
      Dim objReply As New TdsWriter()
      Dim intOffset = lstOptions.Count * 5 + 1
      For Each objOption In lstOptions
        objReply.WriteByte(objOption.Item1)
        objReply.WriteByte(intOffset >> 8) : objReply.WriteByte(intOffset)
        objReply.WriteByte(objOption.Item2.Length >> 8) : objReply.WriteByte(objOption.Item2.Length)
        intOffset += objOption.Item2.Length
      Next
      objReply.WriteByte(&HFF)
      For Each objOption In lstOptions
        objReply.WriteBytes(objOption.Item2)
      Next
      SendMessage(objReply)
    End Sub

    ''' <summary>Checks user and password; replies with the login acknowledgement or error 18456.</summary>
    Private Function HandleLogin(abytLogin As Byte()) As Boolean
      Dim objReader As New TdsReader(abytLogin)
      objReader.Position = 8
      Dim intPacketSize = objReader.ReadInt32()
      Dim strUser = LoginText(abytLogin, 40, False)
      Dim strPassword = LoginText(abytLogin, 44, True)
      Dim strDatabase = LoginText(abytLogin, 68, False)
      Dim objReply As New TdsWriter()

      ' When the settings name no user, any user name and password are accepted. SQL Server always
      ' authenticates the login.
      If m_objSettings.User IsNot Nothing AndAlso
         (Not String.Equals(strUser, m_objSettings.User, StringComparison.OrdinalIgnoreCase) OrElse strPassword <> m_objSettings.Password) Then
        objReply.WriteMessage(True, 18456, 1, 14, "Login failed for user '" & strUser & "'.", ServerName)
        objReply.WriteDone(&HFD, TdsWriter.DoneError, 0, 0)
        SendMessage(objReply)
        Return False
      End If

      Try
        ' The database named in the login does not choose the data: every session opens the same
        ' configured SQLite file. SQL Server opens the named database and fails with 4060 if it
        ' does not exist.
        m_objBackend = New SqliteBackend(m_objSettings.DatabaseFile)
      Catch ex As Exception
        objReply.WriteMessage(True, 4060, 1, 11, "Cannot open database """ & strDatabase & """ requested by the login. The login failed. " & ex.Message, ServerName)
        objReply.WriteDone(&HFD, TdsWriter.DoneError, 0, 0)
        SendMessage(objReply)
        Return False
      End Try

      If strDatabase <> "" Then m_strDatabase = strDatabase
      objReply.WriteEnvChangeText(1, m_strDatabase, "master")
      objReply.WriteMessage(False, 5701, 2, 0, "Changed database context to '" & m_strDatabase & "'.", ServerName)
      objReply.WriteEnvChangeBytes(7, New Byte() {&H9, &H4, &HD0, &H0, &H34}, New Byte() {})
      ' The language field of LOGIN7 is never read, and us_english is reported for every login.
      ' SQL Server applies the language that the login requests.
      objReply.WriteEnvChangeText(2, "us_english", "")
      objReply.WriteMessage(False, 5703, 1, 0, "Changed language setting to us_english.", ServerName)
      ' LOGINACK: interface SQL, TDS 7.4, "Microsoft SQL Server" 15.0.2000
      Dim objAck As New TdsWriter()
      objAck.WriteByte(1)
      objAck.WriteBytes(New Byte() {&H74, 0, 0, &H4})
      objAck.WriteBVarChar("Microsoft SQL Server")
      objAck.WriteBytes(New Byte() {15, 0, &H7, &HD0})
      objReply.WriteByte(&HAD)
      objReply.WriteUInt16(CInt(objAck.Length))
      objReply.WriteBytes(objAck.ToArray())
      If intPacketSize < 512 OrElse intPacketSize > 32767 Then intPacketSize = 4096
      objReply.WriteEnvChangeText(4, intPacketSize.ToString(), "4096")
      objReply.WriteDone(&HFD, TdsWriter.DoneFinal, 0, 0)
      SendMessage(objReply)
      m_intPacketSize = intPacketSize
      m_blnLoggedIn = True
      Return True
    End Function

    ''' <summary>A LOGIN7 text field from its offset/length pair; the password is un-scrambled.</summary>
    Private Shared Function LoginText(abytLogin As Byte(), intPairOffset As Integer, blnPassword As Boolean) As String
      Dim intOffset = BitConverter.ToUInt16(abytLogin, intPairOffset)
      Dim intChars = BitConverter.ToUInt16(abytLogin, intPairOffset + 2)
      If intChars = 0 OrElse intOffset + intChars * 2 > abytLogin.Length Then Return ""
      Dim abytText(intChars * 2 - 1) As Byte
      Array.Copy(abytLogin, intOffset, abytText, 0, abytText.Length)
      If blnPassword Then
        For intByte = 0 To abytText.Length - 1
          Dim intValue = abytText(intByte) Xor &HA5
          abytText(intByte) = CByte(((intValue And &HF) << 4) Or (intValue >> 4))
        Next
      End If
      Return Encoding.Unicode.GetString(abytText)
    End Function

    ''' <summary>A pooled connection reused: roll back what the last user left open.</summary>
    Private Sub ResetConnection()
      ' A reset-connection flag only rolls back an open transaction here. SQL Server also clears
      ' session state such as temporary tables, SET options and the database context, and this
      ' stub keeps all of those.
      If m_lngTransactionId <> 0 Then
        Try
          m_objBackend.RunControl("ROLLBACK")
        Catch ex As SqlStandInException
        End Try
        m_lngTransactionId = 0
      End If
    End Sub

#End Region

#Region "Requests"

    Private Sub HandleBatch(abytMessage As Byte(), objReply As TdsWriter)
      Dim objReader As New TdsReader(abytMessage)
      objReader.SkipAllHeaders()
      Dim strSql = Encoding.Unicode.GetString(abytMessage, objReader.Position, abytMessage.Length - objReader.Position)
      RunStatements(strSql, Nothing, objReply, &HFD)
    End Sub

    Private Sub HandleRpc(abytMessage As Byte(), objReply As TdsWriter)
      Dim objReader As New TdsReader(abytMessage)
      objReader.SkipAllHeaders()
      Dim intNameLen = objReader.ReadUInt16()
      Dim strProc As String
      If intNameLen = &HFFFF Then
        Dim intProcId = objReader.ReadUInt16()
        strProc = If(intProcId = 10, "sp_executesql", "procedure id " & intProcId)
      Else
        strProc = objReader.ReadUcs2(intNameLen)
      End If
      objReader.ReadUInt16() ' option flags

      ' Only sp_executesql is run. Any other procedure, including system procedures that SQL
      ' Server would execute, gets error 2812 here.
      If Not String.Equals(strProc, "sp_executesql", StringComparison.OrdinalIgnoreCase) Then
        objReply.WriteMessage(True, 2812, 62, 16, "Could not find stored procedure '" & strProc & "'.", ServerName)
        objReply.WriteDone(&HFE, TdsWriter.DoneError, 0, 0)
        Return
      End If

      Dim strSql As String = Nothing
      Dim dicParams As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
      Dim intIndex = 0
      Try
        While Not objReader.AtEnd
          Dim intNext = objReader.Data(objReader.Position)
          If intNext = &HFF OrElse intNext = &H80 Then Exit While ' a second batched RPC: not sent by the program
          Dim strName = objReader.ReadBVarChar()
          objReader.ReadByte() ' status flags
          Dim objValue = objReader.ReadTypedValue()
          ' The second parameter, the @params declaration, is skipped. Declared types and OUTPUT
          ' markers are therefore never checked, and no output values are sent back, unlike
          ' sp_executesql in SQL Server.
          If intIndex = 0 Then
            strSql = If(objValue Is DBNull.Value, "", CStr(objValue))
          ElseIf intIndex > 1 Then
            dicParams(strName) = objValue
          End If
          intIndex += 1
        End While
      Catch ex As NotSupportedException
        objReply.WriteMessage(True, 8016, 1, 16, ex.Message, ServerName)
        objReply.WriteDone(&HFE, TdsWriter.DoneError, 0, 0)
        Return
      End Try
      RunStatements(If(strSql, ""), dicParams, objReply, &HFF)
    End Sub

    ''' <summary>
    ''' Runs the statements and writes their result sets and DONE tokens. For a batch each
    ''' statement ends with DONE; inside sp_executesql with DONEINPROC, then RETURNSTATUS and DONEPROC.
    ''' </summary>
    Private Sub RunStatements(strSql As String, dicParams As Dictionary(Of String, Object), objReply As TdsWriter, intDoneToken As Integer)
      Dim lstOutcomes As New List(Of StatementOutcome)
      Dim objError As SqlStandInException = Nothing
      Try
        m_objBackend.Execute(strSql, dicParams, lstOutcomes)
      Catch ex As SqlStandInException
        objError = ex
      End Try
      Dim blnProc = intDoneToken = &HFF
      For intIndex = 0 To lstOutcomes.Count - 1
        Dim objOutcome = lstOutcomes(intIndex)
        Dim blnLast = intIndex = lstOutcomes.Count - 1 AndAlso objError Is Nothing AndAlso Not blnProc
        If Not WriteOutcome(objOutcome, objReply, intDoneToken, blnLast) Then
          objError = New SqlStandInException(8115, m_strLastValueError)
          Exit For
        End If
      Next
      If objError IsNot Nothing Then
        Console.Error.WriteLine("error " & objError.Number & ": " & objError.Message & " in: " & strSql)
        objReply.WriteMessage(True, objError.Number, 1, 16, objError.Message, ServerName)
        If blnProc Then
          objReply.WriteReturnStatus(-6)
          objReply.WriteDone(&HFE, TdsWriter.DoneError, 0, 0)
        Else
          objReply.WriteDone(&HFD, TdsWriter.DoneError, 0, 0)
        End If
        Return
      End If
      If blnProc Then
        objReply.WriteReturnStatus(0)
        objReply.WriteDone(&HFE, TdsWriter.DoneFinal, 0, 0)
      ElseIf lstOutcomes.Count = 0 Then
        objReply.WriteDone(&HFD, TdsWriter.DoneFinal, 0, 0)
      End If
    End Sub

    Private m_strLastValueError As String

    ''' <summary>Writes COLMETADATA, ROWs and DONE for one statement; False if a value cannot be sent as its column type.</summary>
    Private Function WriteOutcome(objOutcome As StatementOutcome, objReply As TdsWriter, intDoneToken As Integer, blnLast As Boolean) As Boolean
      If objOutcome.Columns IsNot Nothing Then
        ' Rows are encoded apart first, so a conversion failure leaves no half-written row.
        Dim objRows As New TdsWriter()
        Try
          For Each aobjRow In objOutcome.Rows
            objRows.WriteByte(&HD1)
            For intCol = 0 To objOutcome.Columns.Count - 1
              objOutcome.Columns(intCol).WriteValue(objRows, aobjRow(intCol))
            Next
          Next
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is InvalidOperationException
          m_strLastValueError = ex.Message
          Return False
        End Try
        objReply.WriteByte(&H81)
        objReply.WriteUInt16(objOutcome.Columns.Count)
        For Each objColumn In objOutcome.Columns
          objColumn.WriteMetadata(objReply)
        Next
        objReply.WriteBytes(objRows.ToArray())
      End If
      Dim intStatus = If(blnLast, 0, TdsWriter.DoneMore)
      If objOutcome.HasCount Then intStatus = intStatus Or TdsWriter.DoneCount
      objReply.WriteDone(intDoneToken, intStatus, objOutcome.CurCmd, objOutcome.RowCount)
      Return True
    End Function

    ''' <summary>Transaction manager requests: 5 begin, 7 commit, 8 rollback, 9 save.</summary>
    Private Sub HandleTransaction(abytMessage As Byte(), objReply As TdsWriter)
      Dim objReader As New TdsReader(abytMessage)
      objReader.SkipAllHeaders()
      Dim intRequest = objReader.ReadUInt16()
      Try
        Select Case intRequest
          Case 5
            objReader.ReadByte() ' isolation level
            BeginTransaction(objReply)
          Case 7, 8
            Dim strName = If(objReader.AtEnd, "", objReader.ReadBVarChar())
            Dim intFlags = If(objReader.AtEnd, 0, objReader.ReadByte())
            If intRequest = 8 AndAlso strName <> "" Then
              m_objBackend.RunControl("ROLLBACK TO """ & strName.Replace("""", """""") & """")
            Else
              If m_lngTransactionId = 0 Then
                Throw New SqlStandInException(If(intRequest = 7, 3902, 3903), "The " & If(intRequest = 7, "COMMIT", "ROLLBACK") & " TRANSACTION request has no corresponding BEGIN TRANSACTION.")
              End If
              m_objBackend.RunControl(If(intRequest = 7, "COMMIT", "ROLLBACK"))
              Dim abytOld = BitConverter.GetBytes(m_lngTransactionId)
              m_lngTransactionId = 0
              objReply.WriteEnvChangeBytes(If(intRequest = 7, 9, 10), New Byte() {}, abytOld)
              If (intFlags And 1) <> 0 Then
                objReader.ReadByte()
                BeginTransaction(objReply)
              End If
            End If
          Case 9
            Dim strName = objReader.ReadBVarChar()
            m_objBackend.RunControl("SAVEPOINT """ & strName.Replace("""", """""") & """")
          ' Only begin, commit, rollback and save requests are handled. Other transaction manager
          ' requests that SQL Server answers, such as getting the DTC address or promoting a
          ' transaction, get error 50000 here.
          Case Else
            Throw New SqlStandInException(50000, "Transaction request " & intRequest & " is not supported by the SQL Server stand-in.")
        End Select
        objReply.WriteDone(&HFD, TdsWriter.DoneFinal, 0, 0)
      Catch ex As SqlStandInException
        objReply.WriteMessage(True, ex.Number, 1, 16, ex.Message, ServerName)
        objReply.WriteDone(&HFD, TdsWriter.DoneError, 0, 0)
      End Try
    End Sub

    Private Sub BeginTransaction(objReply As TdsWriter)
      m_objBackend.RunControl("BEGIN")
      m_lngTransactionId = m_lngNextTransactionId
      m_lngNextTransactionId += 1
      objReply.WriteEnvChangeBytes(8, BitConverter.GetBytes(m_lngTransactionId), New Byte() {})
    End Sub

#End Region

  End Class

End Namespace
