' Stand-in for SQL Server (result column types): maps a column's declared SQL type to its TDS type and writes COLMETADATA and row values.
Imports System.Globalization
Imports System.Text

Namespace StandIn.SqlServer

  Friend Enum TdsKind
    Int
    Bit
    Float
    DateTime
    Numeric
    Money
    NVarChar
  End Enum

  ''' <summary>One result column: its name and the TDS type it is sent as.</summary>
  Friend Class TdsColumn
    Public Name As String
    Public Kind As TdsKind
    ''' <summary>Byte size for Int (1/2/4/8) and Float (4/8); byte length for NVarChar (-1 = max, sent as PLP).</summary>
    Public Size As Integer
    Public Precision As Integer
    Public Scale As Integer

    Private Shared ReadOnly s_abytCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    ''' <summary>
    ''' The TDS type for a declared column type from the schema (e.g. "int", "nvarchar(-1)",
    ''' "decimal(18,2)"); Nothing when the type is empty or unknown (then values decide).
    ''' </summary>
    Public Shared Function FromDeclaredType(strName As String, strDeclared As String) As TdsColumn
      If String.IsNullOrWhiteSpace(strDeclared) Then Return Nothing
      Dim strType = strDeclared.Trim().ToLowerInvariant()
      Dim aintArgs As New List(Of Integer)
      Dim intParen = strType.IndexOf("("c)
      If intParen >= 0 Then
        Dim strArgs = strType.Substring(intParen + 1).TrimEnd(")"c, " "c)
        For Each strArg In strArgs.Split(","c)
          Dim intArg As Integer
          If Integer.TryParse(strArg.Trim(), intArg) Then aintArgs.Add(intArg) Else aintArgs.Add(-1)
        Next
        strType = strType.Substring(0, intParen).Trim()
      End If
      Dim objColumn As New TdsColumn With {.Name = strName}
      Select Case strType
        Case "int", "integer"
          objColumn.Kind = TdsKind.Int : objColumn.Size = 4
        Case "bigint"
          objColumn.Kind = TdsKind.Int : objColumn.Size = 8
        Case "smallint"
          objColumn.Kind = TdsKind.Int : objColumn.Size = 2
        Case "tinyint"
          objColumn.Kind = TdsKind.Int : objColumn.Size = 1
        Case "bit"
          objColumn.Kind = TdsKind.Bit : objColumn.Size = 1
        Case "float", "double"
          objColumn.Kind = TdsKind.Float : objColumn.Size = 8
        Case "real"
          objColumn.Kind = TdsKind.Float : objColumn.Size = 4
        ' smalldatetime is sent here as the 8-byte datetime, and smallmoney below as 8-byte money;
        ' SQL Server sends both with a 4-byte length.
        Case "datetime", "smalldatetime"
          objColumn.Kind = TdsKind.DateTime : objColumn.Size = 8
        Case "money", "smallmoney"
          objColumn.Kind = TdsKind.Money : objColumn.Size = 8
        Case "decimal", "numeric"
          objColumn.Kind = TdsKind.Numeric
          objColumn.Precision = If(aintArgs.Count > 0 AndAlso aintArgs(0) > 0, Math.Min(aintArgs(0), 38), 18)
          objColumn.Scale = If(aintArgs.Count > 1 AndAlso aintArgs(1) >= 0, Math.Min(aintArgs(1), objColumn.Precision), 0)
        ' All of these types become NVarChar in this stub, so their values go out as UCS-2
        ' NVARCHAR text. SQL Server sends varchar and char as single-byte types, nchar as NCHAR,
        ' and text and ntext as their own types.
        Case "nvarchar", "nchar", "varchar", "char", "ntext", "text"
          objColumn.Kind = TdsKind.NVarChar
          ' Any length above 4000, such as varchar(8000), becomes max here and is sent as PLP. SQL
          ' Server keeps non-max lengths up to 8000 bytes as ordinary lengths.
          If aintArgs.Count > 0 AndAlso aintArgs(0) > 0 AndAlso aintArgs(0) <= 4000 Then
            objColumn.Size = aintArgs(0) * 2
          Else
            objColumn.Size = -1
          End If
        Case Else
          Return Nothing
      End Select
      Return objColumn
    End Function

    ''' <summary>The type for a column with no declared type (an expression), from the values it holds.</summary>
    Public Shared Function FromValues(strName As String, lstRows As List(Of Object()), intOrdinal As Integer) As TdsColumn
      Dim objColumn As New TdsColumn With {.Name = strName, .Kind = TdsKind.Int, .Size = 4}
      Dim blnAny = False
      For Each aobjRow In lstRows
        Dim objValue = aobjRow(intOrdinal)
        If objValue Is DBNull.Value OrElse objValue Is Nothing Then Continue For
        blnAny = True
        If TypeOf objValue Is String OrElse TypeOf objValue Is Byte() Then
          Return New TdsColumn With {.Name = strName, .Kind = TdsKind.NVarChar, .Size = -1}
        ElseIf TypeOf objValue Is Double OrElse TypeOf objValue Is Single OrElse TypeOf objValue Is Decimal Then
          objColumn.Kind = TdsKind.Float : objColumn.Size = 8
        ElseIf TypeOf objValue Is Date Then
          objColumn.Kind = TdsKind.DateTime : objColumn.Size = 8
        ElseIf objColumn.Kind = TdsKind.Int Then
          Dim lngValue = Convert.ToInt64(objValue)
          If lngValue > Integer.MaxValue OrElse lngValue < Integer.MinValue Then objColumn.Size = 8
        End If
      Next
      If Not blnAny Then objColumn = New TdsColumn With {.Name = strName, .Kind = TdsKind.NVarChar, .Size = -1}
      Return objColumn
    End Function

    ''' <summary>numeric(38,0), the type SQL Server gives @@IDENTITY.</summary>
    Public Shared Function IdentityColumn(strName As String) As TdsColumn
      Return New TdsColumn With {.Name = strName, .Kind = TdsKind.Numeric, .Precision = 38, .Scale = 0}
    End Function

    Public Sub WriteMetadata(objWriter As TdsWriter)
      objWriter.WriteInt32(0) ' user type
      objWriter.WriteUInt16(&H9) ' nullable, updateable
      Select Case Kind
        Case TdsKind.Int
          objWriter.WriteByte(&H26) : objWriter.WriteByte(Size)
        Case TdsKind.Bit
          objWriter.WriteByte(&H68) : objWriter.WriteByte(1)
        Case TdsKind.Float
          objWriter.WriteByte(&H6D) : objWriter.WriteByte(Size)
        Case TdsKind.DateTime
          objWriter.WriteByte(&H6F) : objWriter.WriteByte(8)
        Case TdsKind.Money
          objWriter.WriteByte(&H6E) : objWriter.WriteByte(8)
        Case TdsKind.Numeric
          ' This stub always declares a 17-byte length for numeric, whatever the precision, and
          ' WriteValue writes every value at that length. SQL Server sizes numeric by precision,
          ' at 5, 9, 13 or 17 bytes.
          objWriter.WriteByte(&H6C) : objWriter.WriteByte(17) : objWriter.WriteByte(Precision) : objWriter.WriteByte(Scale)
        Case TdsKind.NVarChar
          objWriter.WriteByte(&HE7)
          objWriter.WriteUInt16(If(Size < 0, &HFFFF, Size))
          objWriter.WriteBytes(s_abytCollation)
      End Select
      objWriter.WriteBVarChar(Name)
    End Sub

    ''' <summary>Writes one value of this column in a ROW token, converting it to the column's type.</summary>
    Public Sub WriteValue(objWriter As TdsWriter, objValue As Object)
      Dim blnNull = objValue Is Nothing OrElse objValue Is DBNull.Value
      Select Case Kind
        Case TdsKind.Int
          If blnNull Then objWriter.WriteByte(0) : Return
          Dim lngValue = Convert.ToInt64(objValue, CultureInfo.InvariantCulture)
          Dim abytAll = BitConverter.GetBytes(lngValue)
          Dim lngMax = If(Size = 8, Long.MaxValue, (1L << (Size * 8 - If(Size = 1, 0, 1))) - 1)
          Dim lngMin = If(Size = 8, Long.MinValue, If(Size = 1, 0L, -(1L << (Size * 8 - 1))))
          If lngValue > lngMax OrElse lngValue < lngMin Then
            Throw New OverflowException("Arithmetic overflow error converting value " & lngValue & " to a " & Size & "-byte integer column [" & Name & "].")
          End If
          objWriter.WriteByte(Size)
          For intByte = 0 To Size - 1
            objWriter.WriteByte(abytAll(intByte))
          Next
        Case TdsKind.Bit
          If blnNull Then objWriter.WriteByte(0) : Return
          objWriter.WriteByte(1)
          objWriter.WriteByte(If(Convert.ToBoolean(objValue, CultureInfo.InvariantCulture), 1, 0))
        Case TdsKind.Float
          If blnNull Then objWriter.WriteByte(0) : Return
          Dim dblValue = Convert.ToDouble(objValue, CultureInfo.InvariantCulture)
          objWriter.WriteByte(Size)
          If Size = 4 Then
            objWriter.WriteBytes(BitConverter.GetBytes(CSng(dblValue)))
          Else
            objWriter.WriteBytes(BitConverter.GetBytes(dblValue))
          End If
        Case TdsKind.DateTime
          If blnNull Then objWriter.WriteByte(0) : Return
          Dim dtValue As Date
          If TypeOf objValue Is Date Then
            dtValue = CDate(objValue)
          Else
            dtValue = Date.Parse(Convert.ToString(objValue, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
          End If
          Dim intDays As Integer
          Dim lngTicks As Long
          TdsDates.ToSqlDateTime(dtValue, intDays, lngTicks)
          objWriter.WriteByte(8)
          objWriter.WriteInt32(intDays)
          objWriter.WriteUInt32(lngTicks)
        Case TdsKind.Money
          If blnNull Then objWriter.WriteByte(0) : Return
          Dim lngUnits = CLng(Decimal.Round(Convert.ToDecimal(objValue, CultureInfo.InvariantCulture) * 10000D))
          objWriter.WriteByte(8)
          objWriter.WriteInt32(CInt(lngUnits >> 32))
          objWriter.WriteUInt32(lngUnits And &HFFFFFFFFL)
        Case TdsKind.Numeric
          If blnNull Then objWriter.WriteByte(0) : Return
          Dim decValue = Decimal.Round(Convert.ToDecimal(objValue, CultureInfo.InvariantCulture), Scale)
          Dim objBig = New System.Numerics.BigInteger(decValue * CDec(Math.Pow(10, Scale)))
          Dim blnPositive = objBig.Sign >= 0
          Dim abytMag = System.Numerics.BigInteger.Abs(objBig).ToByteArray()
          objWriter.WriteByte(17)
          objWriter.WriteByte(If(blnPositive, 1, 0))
          For intByte = 0 To 15
            objWriter.WriteByte(If(intByte < abytMag.Length, abytMag(intByte), 0))
          Next
        Case TdsKind.NVarChar
          Dim abytText As Byte() = Nothing
          If Not blnNull Then
            Dim strText As String
            If TypeOf objValue Is Date Then
              strText = CDate(objValue).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
            ElseIf TypeOf objValue Is Byte() Then
              strText = Encoding.UTF8.GetString(CType(objValue, Byte()))
            Else
              strText = Convert.ToString(objValue, CultureInfo.InvariantCulture)
            End If
            abytText = Encoding.Unicode.GetBytes(strText)
          End If
          If Size < 0 Then
            If abytText Is Nothing Then
              objWriter.WriteInt64(-1)
            Else
              objWriter.WriteInt64(abytText.Length)
              If abytText.Length > 0 Then
                objWriter.WriteInt32(abytText.Length)
                objWriter.WriteBytes(abytText)
              End If
              objWriter.WriteInt32(0)
            End If
          Else
            If abytText Is Nothing Then
              objWriter.WriteUInt16(&HFFFF)
            Else
              If abytText.Length > Size Then
                Throw New InvalidOperationException("String or binary data would be truncated in column [" & Name & "].")
              End If
              objWriter.WriteUInt16(abytText.Length)
              objWriter.WriteBytes(abytText)
            End If
          End If
      End Select
    End Sub
  End Class

End Namespace
