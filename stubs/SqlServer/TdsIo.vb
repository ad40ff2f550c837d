' Stand-in for SQL Server (TDS wire format): reads request payloads and writes response tokens in TDS 7.4 byte order.
Imports System.IO
Imports System.Text

Namespace StandIn.SqlServer

  ''' <summary>Reads the little-endian fields of one request message (all packets joined).</summary>
  Friend Class TdsReader
    Private ReadOnly m_abytData As Byte()
    Private m_intPos As Integer

    Public Sub New(abytData As Byte())
      m_abytData = abytData
    End Sub

    Public Property Position As Integer
      Get
        Return m_intPos
      End Get
      Set(value As Integer)
        m_intPos = value
      End Set
    End Property

    Public ReadOnly Property AtEnd As Boolean
      Get
        Return m_intPos >= m_abytData.Length
      End Get
    End Property

    Public ReadOnly Property Data As Byte()
      Get
        Return m_abytData
      End Get
    End Property

    Private Sub Need(intCount As Integer)
      If intCount < 0 OrElse m_intPos + intCount > m_abytData.Length Then
        Throw New InvalidDataException("Request is shorter than its fields say.")
      End If
    End Sub

    Public Function ReadByte() As Integer
      Need(1)
      Dim intValue As Integer = m_abytData(m_intPos)
      m_intPos += 1
      Return intValue
    End Function

    Public Function ReadUInt16() As Integer
      Need(2)
      Dim intValue As Integer = BitConverter.ToUInt16(m_abytData, m_intPos)
      m_intPos += 2
      Return intValue
    End Function

    Public Function ReadInt16() As Short
      Need(2)
      Dim shtValue = BitConverter.ToInt16(m_abytData, m_intPos)
      m_intPos += 2
      Return shtValue
    End Function

    Public Function ReadInt32() As Integer
      Need(4)
      Dim intValue = BitConverter.ToInt32(m_abytData, m_intPos)
      m_intPos += 4
      Return intValue
    End Function

    Public Function ReadUInt32() As Long
      Need(4)
      Dim lngValue As Long = BitConverter.ToUInt32(m_abytData, m_intPos)
      m_intPos += 4
      Return lngValue
    End Function

    Public Function ReadInt64() As Long
      Need(8)
      Dim lngValue = BitConverter.ToInt64(m_abytData, m_intPos)
      m_intPos += 8
      Return lngValue
    End Function

    Public Function ReadBytes(intCount As Integer) As Byte()
      Need(intCount)
      Dim abytValue(intCount - 1) As Byte
      Array.Copy(m_abytData, m_intPos, abytValue, 0, intCount)
      m_intPos += intCount
      Return abytValue
    End Function

    Public Function ReadUcs2(intChars As Integer) As String
      Need(intChars * 2)
      Dim strValue = Encoding.Unicode.GetString(m_abytData, m_intPos, intChars * 2)
      m_intPos += intChars * 2
      Return strValue
    End Function

    Public Function ReadBVarChar() As String
      Return ReadUcs2(ReadByte())
    End Function

    ''' <summary>Skips ALL_HEADERS (total length includes its own 4 bytes).</summary>
    Public Sub SkipAllHeaders()
      Dim intTotal = ReadInt32()
      If intTotal < 4 Then Throw New InvalidDataException("Bad ALL_HEADERS length.")
      Need(intTotal - 4)
      m_intPos += intTotal - 4
    End Sub

    ''' <summary>Reads a PLP value (partially length-prefixed); Nothing for PLP NULL.</summary>
    Public Function ReadPlp() As Byte()
      Dim lngTotal = ReadInt64()
      If lngTotal = -1 Then Return Nothing
      Dim objBuffer As New MemoryStream()
      Do
        Dim intChunk = ReadInt32()
        If intChunk = 0 Then Exit Do
        Dim abytChunk = ReadBytes(intChunk)
        objBuffer.Write(abytChunk, 0, abytChunk.Length)
      Loop
      Return objBuffer.ToArray()
    End Function

    ''' <summary>
    ''' Reads one RPC parameter's TYPE_INFO and value. Returns DBNull.Value for NULL, otherwise
    ''' Long, Boolean, Double, Decimal, Date or String.
    ''' </summary>
    Public Function ReadTypedValue() As Object
      Dim intType = ReadByte()
      Select Case intType
        Case &H30 ' INT1 (tinyint)
          Return CLng(ReadByte())
        Case &H32 ' BIT
          Return ReadByte() <> 0
        Case &H34 ' INT2
          Return CLng(ReadInt16())
        Case &H38 ' INT4
          Return CLng(ReadInt32())
        Case &H7F ' INT8
          Return ReadInt64()
        Case &H3B ' FLT4
          Return CDbl(BitConverter.ToSingle(ReadBytes(4), 0))
        Case &H3E ' FLT8
          Return BitConverter.ToDouble(ReadBytes(8), 0)
        Case &H3D ' DATETIME
          Return ReadDateTime(8)
        Case &H3A ' DATETIM4
          Return ReadDateTime(4)
        Case &H3C ' MONEY
          Return ReadMoney(8)
        Case &H7A ' MONEY4
          Return ReadMoney(4)
        Case &H26 ' INTN
          ReadByte()
          Dim intLen = ReadByte()
          Select Case intLen
            Case 0 : Return DBNull.Value
            Case 1 : Return CLng(ReadByte())
            Case 2 : Return CLng(ReadInt16())
            Case 4 : Return CLng(ReadInt32())
            Case 8 : Return ReadInt64()
          End Select
          Throw New InvalidDataException("Bad INTN length " & intLen)
        Case &H68 ' BITN
          ReadByte()
          Dim intLen = ReadByte()
          If intLen = 0 Then Return DBNull.Value
          Return ReadBytes(intLen)(0) <> 0
        Case &H6D ' FLTN
          ReadByte()
          Dim intLen = ReadByte()
          If intLen = 0 Then Return DBNull.Value
          If intLen = 4 Then Return CDbl(BitConverter.ToSingle(ReadBytes(4), 0))
          Return BitConverter.ToDouble(ReadBytes(8), 0)
        Case &H6E ' MONEYN
          ReadByte()
          Dim intLen = ReadByte()
          If intLen = 0 Then Return DBNull.Value
          Return ReadMoney(intLen)
        Case &H6F ' DATETIMN
          ReadByte()
          Dim intLen = ReadByte()
          If intLen = 0 Then Return DBNull.Value
          Return ReadDateTime(intLen)
        Case &H6A, &H6C ' DECIMALN, NUMERICN
          ReadByte()
          ReadByte() ' precision
          Dim intScale = ReadByte()
          Dim intLen = ReadByte()
          If intLen = 0 Then Return DBNull.Value
          Dim blnPositive = ReadByte() = 1
          Dim abytMag = ReadBytes(intLen - 1)
          Return DecimalFromMagnitude(abytMag, intScale, blnPositive)
        ' The 5 collation bytes are skipped unread here. Text of the single-byte types is always
        ' decoded as code page 1252, whereas SQL Server decodes it by the collation sent with it.
        Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR, NCHAR, BIGVARCHAR, BIGCHAR
          Dim intMax = ReadUInt16()
          ReadBytes(5) ' collation
          Dim abytText As Byte()
          If intMax = &HFFFF Then
            abytText = ReadPlp()
          Else
            Dim intLen = ReadUInt16()
            abytText = If(intLen = &HFFFF, Nothing, ReadBytes(intLen))
          End If
          If abytText Is Nothing Then Return DBNull.Value
          Return DecodeText(abytText, intType = &HE7 OrElse intType = &HEF)
        Case &H63, &H23 ' NTEXT, TEXT
          ReadInt32()
          ReadBytes(5)
          Dim intLen = ReadInt32()
          If intLen = -1 Then Return DBNull.Value
          Return DecodeText(ReadBytes(intLen), intType = &H63)
      End Select
      ' Parameter types not listed above, such as uniqueidentifier, varbinary, date or datetime2,
      ' are refused by this stub, though SQL Server accepts them.
      Throw New NotSupportedException("The SQL Server stand-in does not take parameters of TDS type 0x" & intType.ToString("X2") & ".")
    End Function

    Private Shared Function DecodeText(abytText As Byte(), blnUnicode As Boolean) As String
      If blnUnicode Then Return Encoding.Unicode.GetString(abytText)
      Return Encoding.GetEncoding(1252).GetString(abytText)
    End Function

    Private Function ReadDateTime(intLen As Integer) As Date
      If intLen = 4 Then
        Dim intDays4 = ReadUInt16()
        Dim intMinutes = ReadUInt16()
        Return TdsDates.BaseDate.AddDays(intDays4).AddMinutes(intMinutes)
      End If
      Dim intDays = ReadInt32()
      Dim lngTicks = ReadUInt32()
      Return TdsDates.FromSqlDateTime(intDays, lngTicks)
    End Function

    Private Function ReadMoney(intLen As Integer) As Decimal
      If intLen = 4 Then Return CDec(ReadInt32()) / 10000D
      Dim lngHigh As Long = ReadInt32()
      Dim lngLow = ReadUInt32()
      Return CDec((lngHigh << 32) Or lngLow) / 10000D
    End Function

    Private Shared Function DecimalFromMagnitude(abytMag As Byte(), intScale As Integer, blnPositive As Boolean) As Object
      Dim abytFull(16) As Byte ' one spare zero byte keeps BigInteger positive
      Array.Copy(abytMag, abytFull, Math.Min(abytMag.Length, 16))
      Dim objBig As New System.Numerics.BigInteger(abytFull)
      If Not blnPositive Then objBig = -objBig
      If objBig >= New System.Numerics.BigInteger(Decimal.MinValue) AndAlso objBig <= New System.Numerics.BigInteger(Decimal.MaxValue) Then
        Dim decValue = CDec(objBig)
        Return decValue / CDec(Math.Pow(10, intScale))
      End If
      ' A value outside Decimal's range comes back here as a Double and loses exact digits. SQL
      ' Server keeps all 38 digits of a numeric value.
      Return CDbl(objBig) / Math.Pow(10, intScale)
    End Function
  End Class

  ''' <summary>SQL Server datetime: days since 1900-01-01 and 1/300 second ticks.</summary>
  Friend NotInheritable Class TdsDates
    Public Shared ReadOnly BaseDate As New Date(1900, 1, 1)

    Public Shared Function FromSqlDateTime(intDays As Integer, lngTicks As Long) As Date
      Return BaseDate.AddDays(intDays).AddMilliseconds(Math.Round(lngTicks * 10.0R / 3.0R))
    End Function

    Public Shared Sub ToSqlDateTime(dtValue As Date, ByRef intDays As Integer, ByRef lngTicks As Long)
      intDays = CInt((dtValue.Date - BaseDate).TotalDays)
      lngTicks = CLng(Math.Round(dtValue.TimeOfDay.Ticks / 10000.0R * 0.3R, MidpointRounding.AwayFromZero))
      If lngTicks >= 25920000L Then
        intDays += 1
        lngTicks = 0
      End If
    End Sub
  End Class

  ''' <summary>Builds a response message; Session splits it into packets.</summary>
  Friend Class TdsWriter
    Private ReadOnly m_objBuffer As New MemoryStream()

    Public Sub WriteByte(intValue As Integer)
      m_objBuffer.WriteByte(CByte(intValue And &HFF))
    End Sub

    Public Sub WriteUInt16(intValue As Integer)
      WriteByte(intValue)
      WriteByte(intValue >> 8)
    End Sub

    Public Sub WriteInt32(intValue As Integer)
      WriteBytes(BitConverter.GetBytes(intValue))
    End Sub

    Public Sub WriteUInt32(lngValue As Long)
      WriteBytes(BitConverter.GetBytes(CUInt(lngValue And &HFFFFFFFFL)))
    End Sub

    Public Sub WriteInt64(lngValue As Long)
      WriteBytes(BitConverter.GetBytes(lngValue))
    End Sub

    Public Sub WriteBytes(abytValue As Byte())
      m_objBuffer.Write(abytValue, 0, abytValue.Length)
    End Sub

    Public Sub WriteBVarChar(strValue As String)
      WriteByte(strValue.Length)
      WriteBytes(Encoding.Unicode.GetBytes(strValue))
    End Sub

    Public Sub WriteUsVarChar(strValue As String)
      WriteUInt16(strValue.Length)
      WriteBytes(Encoding.Unicode.GetBytes(strValue))
    End Sub

    Public ReadOnly Property Length As Long
      Get
        Return m_objBuffer.Length
      End Get
    End Property

    Public Function ToArray() As Byte()
      Return m_objBuffer.ToArray()
    End Function

    ' ---- tokens ----

    Public Const DoneFinal As Integer = &H0
    Public Const DoneMore As Integer = &H1
    Public Const DoneError As Integer = &H2
    Public Const DoneCount As Integer = &H10
    Public Const DoneAttn As Integer = &H20

    Public Sub WriteDone(intToken As Integer, intStatus As Integer, intCurCmd As Integer, lngCount As Long)
      WriteByte(intToken)
      WriteUInt16(intStatus)
      WriteUInt16(intCurCmd)
      WriteInt64(lngCount)
    End Sub

    ''' <summary>ERROR (0xAA) or INFO (0xAB) token.</summary>
    Public Sub WriteMessage(blnError As Boolean, intNumber As Integer, intState As Integer, intClass As Integer, strMessage As String, strServer As String)
      Dim objBody As New TdsWriter()
      objBody.WriteInt32(intNumber)
      objBody.WriteByte(intState)
      objBody.WriteByte(intClass)
      objBody.WriteUsVarChar(strMessage)
      objBody.WriteBVarChar(strServer)
      ' The procedure name is always empty and the line number always 1 in this stub. SQL Server
      ' reports the procedure and line where the message arose.
      objBody.WriteBVarChar("")
      objBody.WriteInt32(1)
      WriteByte(If(blnError, &HAA, &HAB))
      WriteUInt16(CInt(objBody.Length))
      WriteBytes(objBody.ToArray())
    End Sub

    Public Sub WriteEnvChangeText(intType As Integer, strNew As String, strOld As String)
      Dim objBody As New TdsWriter()
      objBody.WriteByte(intType)
      objBody.WriteBVarChar(strNew)
      objBody.WriteBVarChar(strOld)
      WriteByte(&HE3)
      WriteUInt16(CInt(objBody.Length))
      WriteBytes(objBody.ToArray())
    End Sub

    Public Sub WriteEnvChangeBytes(intType As Integer, abytNew As Byte(), abytOld As Byte())
      Dim objBody As New TdsWriter()
      objBody.WriteByte(intType)
      objBody.WriteByte(abytNew.Length)
      objBody.WriteBytes(abytNew)
      objBody.WriteByte(abytOld.Length)
      objBody.WriteBytes(abytOld)
      WriteByte(&HE3)
      WriteUInt16(CInt(objBody.Length))
      WriteBytes(objBody.ToArray())
    End Sub

    Public Sub WriteReturnStatus(intValue As Integer)
      WriteByte(&H79)
      WriteInt32(intValue)
    End Sub
  End Class

End Namespace
