' Stand-in for SQL Server (storage): one SQLite connection per client session; builds the database from the T-SQL schema and runs each statement, rewriting only @@IDENTITY.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace StandIn.SqlServer

  ''' <summary>What one statement gave: a result set, or a row count for INSERT/UPDATE/DELETE.</summary>
  Friend Class StatementOutcome
    Public Columns As List(Of TdsColumn)
    Public Rows As List(Of Object())
    Public RowCount As Long
    Public CurCmd As Integer
    Public HasCount As Boolean
  End Class

  ''' <summary>A statement failure, sent to the client as an ERROR token.</summary>
  Friend Class SqlStandInException
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(intNumber As Integer, strMessage As String)
      MyBase.New(strMessage)
      Number = intNumber
    End Sub
  End Class

  Friend Class SqliteBackend
    Implements IDisposable

    Private Const IdentityExpression As String = "NULLIF(last_insert_rowid(),0)"
    Private ReadOnly m_cnSqlite As SqliteConnection

    Public Sub New(strDatabaseFile As String)
      m_cnSqlite = New SqliteConnection("Data Source=" & strDatabaseFile & ";Version=3")
      m_cnSqlite.Open()
      Using cmdPragma = m_cnSqlite.CreateCommand()
        cmdPragma.CommandText = "PRAGMA busy_timeout=10000"
        cmdPragma.ExecuteNonQuery()
      End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      m_cnSqlite.Dispose()
    End Sub

#Region "Schema"

    ''' <summary>Creates the SQLite database from the T-SQL script when the file does not exist yet.</summary>
    Public Shared Sub EnsureDatabase(strDatabaseFile As String, strSchemaFile As String)
      If File.Exists(strDatabaseFile) Then Return
      Dim strScript = TranslateSchema(File.ReadAllText(strSchemaFile))
      Try
        Using cnNew As New SqliteConnection("Data Source=" & strDatabaseFile & ";Version=3")
          cnNew.Open()
          Using cmdScript = cnNew.CreateCommand()
            cmdScript.CommandText = "BEGIN;" & strScript & ";COMMIT;"
            cmdScript.ExecuteNonQuery()
          End Using
        End Using
      Catch
        SqliteConnection.ClearAllPools()
        If File.Exists(strDatabaseFile) Then File.Delete(strDatabaseFile)
        Throw
      End Try
    End Sub

    ''' <summary>Turns the few T-SQL words of the schema script into SQLite's.</summary>
    Public Shared Function TranslateSchema(strScript As String) As String
      Dim objOut As New StringBuilder()
      For Each strLine In strScript.Replace(vbCr, "").Split(ChrW(10))
        Dim strTrim = strLine.Trim()
        If Regex.IsMatch(strTrim, "^(GO|SET\s+\w+\s+(ON|OFF);?|USE\s+.*)$", RegexOptions.IgnoreCase) Then
          objOut.AppendLine(";")
        Else
          objOut.AppendLine(strLine)
        End If
      Next
      Dim strSql = objOut.ToString()
      strSql = Regex.Replace(strSql, "(\[dbo\]|\bdbo)\.", "", RegexOptions.IgnoreCase)
      strSql = Regex.Replace(strSql, "\b(int|bigint)\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?(\s+(NON)?CLUSTERED)?",
                             "INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL", RegexOptions.IgnoreCase)
      strSql = Regex.Replace(strSql, "\(\s*max\s*\)", "(-1)", RegexOptions.IgnoreCase)
      strSql = Regex.Replace(strSql, "\s+(NON)?CLUSTERED\b", "", RegexOptions.IgnoreCase)
      strSql = Regex.Replace(strSql, "\s+ON\s+\[PRIMARY\]", "", RegexOptions.IgnoreCase)
      Return strSql
    End Function

#End Region

#Region "Transactions"

    Public Sub RunControl(strSql As String)
      Using cmdControl = m_cnSqlite.CreateCommand()
        cmdControl.CommandText = strSql
        Try
          cmdControl.ExecuteNonQuery()
        Catch ex As SqliteException
          Throw ToSqlError(ex)
        End Try
      End Using
    End Sub

#End Region

#Region "Statements"

    ''' <summary>
    ''' Runs a batch statement by statement. Outcomes of the statements that ran are added to
    ''' lstOutcomes; the first failure stops the batch and is thrown as SqlStandInException.
    ''' </summary>
    Public Sub Execute(strBatch As String, dicParams As Dictionary(Of String, Object), lstOutcomes As List(Of StatementOutcome))
      For Each objStatement In SplitStatements(strBatch)
        lstOutcomes.Add(ExecuteOne(objStatement.Item1, objStatement.Item2, dicParams))
      Next
    End Sub

    Private Function ExecuteOne(strSql As String, lstParamNames As List(Of String), dicParams As Dictionary(Of String, Object)) As StatementOutcome
      ' Unlike SQL Server, where @@IDENTITY only changes on inserts into a table with an identity
      ' column, last_insert_rowid() changes on an insert into any rowid table of this connection;
      ' NULLIF turns its 0 (no insert yet on the connection) into NULL, as SQL Server gives.
      Dim strRun = Regex.Replace(strSql, "@@identity\b", IdentityExpression, RegexOptions.IgnoreCase)
      Using cmdRun = m_cnSqlite.CreateCommand()
        cmdRun.CommandText = strRun
        For Each strName In lstParamNames
          Dim objValue As Object = Nothing
          ' Every @name in a statement must come in as a parameter, so a variable made by DECLARE
          ' inside the batch fails here with 137, where SQL Server accepts it.
          If dicParams Is Nothing OrElse Not dicParams.TryGetValue(strName, objValue) Then
            Throw New SqlStandInException(137, "Must declare the scalar variable """ & strName & """.")
          End If
          cmdRun.Parameters.Add(New SqliteParameter(strName, ToSqliteValue(objValue)))
        Next
        Dim objOutcome As New StatementOutcome()
        Try
          Using rdrRun = cmdRun.ExecuteReader()
            If rdrRun.FieldCount > 0 Then
              objOutcome.Rows = New List(Of Object())
              Dim astrDeclared(rdrRun.FieldCount - 1) As String
              For intCol = 0 To rdrRun.FieldCount - 1
                astrDeclared(intCol) = rdrRun.GetDataTypeName(intCol)
              Next
              While rdrRun.Read()
                Dim aobjRow(rdrRun.FieldCount - 1) As Object
                For intCol = 0 To rdrRun.FieldCount - 1
                  aobjRow(intCol) = rdrRun.GetValue(intCol)
                Next
                objOutcome.Rows.Add(aobjRow)
              End While
              objOutcome.Columns = New List(Of TdsColumn)
              For intCol = 0 To rdrRun.FieldCount - 1
                Dim strName = rdrRun.GetName(intCol)
                Dim objColumn As TdsColumn
                If String.Equals(strName, IdentityExpression, StringComparison.OrdinalIgnoreCase) Then
                  objColumn = TdsColumn.IdentityColumn("")
                Else
                  objColumn = If(TdsColumn.FromDeclaredType(strName, astrDeclared(intCol)), TdsColumn.FromValues(strName, objOutcome.Rows, intCol))
                End If
                objOutcome.Columns.Add(objColumn)
              Next
              objOutcome.RowCount = objOutcome.Rows.Count
              objOutcome.CurCmd = &HC1
              objOutcome.HasCount = True
            Else
              Dim strVerb = Regex.Match(strSql, "^\s*(\w+)").Groups(1).Value.ToUpperInvariant()
              Select Case strVerb
                Case "INSERT" : objOutcome.CurCmd = &HC3
                Case "DELETE" : objOutcome.CurCmd = &HC4
                Case "UPDATE" : objOutcome.CurCmd = &HC5
              End Select
              If objOutcome.CurCmd <> 0 Then
                objOutcome.HasCount = True
                objOutcome.RowCount = Math.Max(rdrRun.RecordsAffected, 0)
              End If
            End If
          End Using
        Catch ex As SqliteException
          Throw ToSqlError(ex)
        Catch ex As FormatException
          Throw New SqlStandInException(241, "Conversion failed: " & ex.Message)
        Catch ex As InvalidCastException
          Throw New SqlStandInException(245, "Conversion failed: " & ex.Message)
        End Try
        Return objOutcome
      End Using
    End Function

    ''' <summary>SQLite takes no Boolean or Date: bit is 1/0, datetime is stored as text with milliseconds.</summary>
    Private Shared Function ToSqliteValue(objValue As Object) As Object
      If objValue Is Nothing OrElse objValue Is DBNull.Value Then Return DBNull.Value
      If TypeOf objValue Is Boolean Then Return If(CBool(objValue), 1L, 0L)
      If TypeOf objValue Is Date Then Return CDate(objValue).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
      If TypeOf objValue Is Decimal Then
        Dim decValue = CDec(objValue)
        ' Whole decimals within Long range go as integers and all others as Double, so a value
        ' such as 0.1 is stored approximately, whereas SQL Server's decimal keeps it exact.
        If decValue = Decimal.Truncate(decValue) AndAlso decValue <= Long.MaxValue AndAlso decValue >= Long.MinValue Then Return CLng(decValue)
        Return CDbl(decValue)
      End If
      Return objValue
    End Function

    Private Shared Function ToSqlError(ex As SqliteException) As SqlStandInException
      Dim strMessage = ex.Message
      Dim intBreak = strMessage.IndexOf(ChrW(10))
      ' Mono.Data.Sqlite puts the result code's description ("SQLite error", "Abort due to
      ' constraint violation") on the first line and SQLite's own message after it.
      If intBreak >= 0 Then strMessage = strMessage.Substring(intBreak + 1)
      strMessage = strMessage.Trim()
      ' The numbers are SQL Server's for these cases, but the text is SQLite's, and 2627 also
      ' covers violations that SQL Server reports as 2601 for a unique index; every other failure
      ' gets 50000, the number SQL Server uses for RAISERROR with a message text.
      Dim intNumber = 50000
      If strMessage.StartsWith("no such table") Then
        intNumber = 208
      ElseIf strMessage.StartsWith("no such column") Then
        intNumber = 207
      ElseIf strMessage.Contains("syntax error") OrElse strMessage.StartsWith("incomplete input") Then
        intNumber = 102
      ElseIf strMessage.Contains("UNIQUE constraint failed") Then
        intNumber = 2627
      ElseIf strMessage.Contains("NOT NULL constraint failed") Then
        intNumber = 515
      End If
      Return New SqlStandInException(intNumber, strMessage)
    End Function

    ''' <summary>
    ''' Splits a batch at semicolons outside quotes, brackets and comments, and lists the @names
    ''' each statement uses (not @@ names).
    ''' </summary>
    Public Shared Function SplitStatements(strBatch As String) As List(Of Tuple(Of String, List(Of String)))
      Dim lstResult As New List(Of Tuple(Of String, List(Of String)))
      Dim objCurrent As New StringBuilder()
      Dim lstNames As New List(Of String)
      Dim intPos = 0
      Dim intLen = strBatch.Length
      While intPos < intLen
        Dim chrThis = strBatch(intPos)
        Dim chrNext = If(intPos + 1 < intLen, strBatch(intPos + 1), ChrW(0))
        If chrThis = "'"c OrElse chrThis = """"c OrElse chrThis = "["c OrElse chrThis = "`"c Then
          Dim chrClose = If(chrThis = "["c, "]"c, chrThis)
          Dim intEnd = intPos + 1
          Do While intEnd < intLen
            If strBatch(intEnd) = chrClose Then
              If intEnd + 1 < intLen AndAlso strBatch(intEnd + 1) = chrClose Then
                intEnd += 2
                Continue Do
              End If
              Exit Do
            End If
            intEnd += 1
          Loop
          intEnd = Math.Min(intEnd, intLen - 1)
          objCurrent.Append(strBatch, intPos, intEnd - intPos + 1)
          intPos = intEnd + 1
        ElseIf chrThis = "-"c AndAlso chrNext = "-"c Then
          Dim intEnd = strBatch.IndexOf(ChrW(10), intPos)
          If intEnd < 0 Then intEnd = intLen - 1
          objCurrent.Append(strBatch, intPos, intEnd - intPos + 1)
          intPos = intEnd + 1
        ElseIf chrThis = "/"c AndAlso chrNext = "*"c Then
          Dim intEnd = strBatch.IndexOf("*/", intPos + 2, StringComparison.Ordinal)
          intEnd = If(intEnd < 0, intLen - 1, intEnd + 1)
          objCurrent.Append(strBatch, intPos, intEnd - intPos + 1)
          intPos = intEnd + 1
        ElseIf chrThis = "@"c Then
          Dim intEnd = intPos + 1
          If chrNext = "@"c Then intEnd += 1
          Do While intEnd < intLen AndAlso (Char.IsLetterOrDigit(strBatch(intEnd)) OrElse strBatch(intEnd) = "_"c OrElse strBatch(intEnd) = "#"c OrElse strBatch(intEnd) = "$"c)
            intEnd += 1
          Loop
          Dim strName = strBatch.Substring(intPos, intEnd - intPos)
          If chrNext <> "@"c AndAlso strName.Length > 1 AndAlso Not lstNames.Contains(strName) Then lstNames.Add(strName)
          objCurrent.Append(strName)
          intPos = intEnd
        ElseIf chrThis = ";"c Then
          AddStatement(lstResult, objCurrent, lstNames)
          objCurrent = New StringBuilder()
          lstNames = New List(Of String)
          intPos += 1
        Else
          objCurrent.Append(chrThis)
          intPos += 1
        End If
      End While
      AddStatement(lstResult, objCurrent, lstNames)
      Return lstResult
    End Function

    Private Shared Sub AddStatement(lstResult As List(Of Tuple(Of String, List(Of String))), objCurrent As StringBuilder, lstNames As List(Of String))
      Dim strSql = objCurrent.ToString()
      ' A piece holding only blanks and comments is not a statement.
      Dim strBare = Regex.Replace(strSql, "--[^\n]*|/\*.*?\*/", "", RegexOptions.Singleline).Trim()
      If strBare.Length = 0 Then Return
      lstResult.Add(Tuple.Create(strSql, lstNames))
    End Sub

#End Region

  End Class

End Namespace
