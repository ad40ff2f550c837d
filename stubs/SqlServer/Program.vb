' Stand-in for SQL Server (entry point): mono SqlServerStandIn.exe <port> <database file> <schema.sql> [--user u --password p]; listens on 127.0.0.1 until SIGTERM or "stop".
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace StandIn.SqlServer

  Friend Class ServerSettings
    Public Port As Integer
    Public DatabaseFile As String
    Public SchemaFile As String
    ''' <summary>Nothing: any login is accepted.</summary>
    Public User As String
    Public Password As String = ""
  End Class

  Friend Module Program

    Private m_objListener As TcpListener

    Public Function Main(astrArgs As String()) As Integer
      Dim objSettings As ServerSettings = ParseArgs(astrArgs)
      If objSettings Is Nothing Then
        Console.Error.WriteLine("usage: mono SqlServerStandIn.exe <port> <database file> <schema.sql> [--user <user> --password <password>]")
        Return 2
      End If

      Try
        SqliteBackend.EnsureDatabase(objSettings.DatabaseFile, objSettings.SchemaFile)
      Catch ex As Exception
        Console.Error.WriteLine("cannot create the database from " & objSettings.SchemaFile & ": " & ex.Message)
        Return 1
      End Try

      ' Binds to the loopback address only, so unlike a SQL Server instance listening on TCP on
      ' all addresses, clients on other machines cannot connect.
      m_objListener = New TcpListener(IPAddress.Loopback, objSettings.Port)
      Try
        m_objListener.Start()
      Catch ex As SocketException
        Console.Error.WriteLine("cannot listen on 127.0.0.1:" & objSettings.Port & ": " & ex.Message)
        Return 1
      End Try

      StartStopWatchers()
      Console.WriteLine("listening " & objSettings.Port)
      Console.Out.Flush()

      Do
        Dim objClient As TcpClient
        Try
          objClient = m_objListener.AcceptTcpClient()
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
          Exit Do
        End Try
        Dim objSession As New TdsSession(objClient, objSettings)
        Dim thrSession As New Thread(AddressOf objSession.Run)
        thrSession.IsBackground = True
        thrSession.Start()
      Loop
      Return 0
    End Function

    Private Function ParseArgs(astrArgs As String()) As ServerSettings
      Dim objSettings As New ServerSettings()
      Dim lstPositional As New List(Of String)
      Dim intIndex = 0
      While intIndex < astrArgs.Length
        Select Case astrArgs(intIndex)
          Case "--user"
            If intIndex + 1 >= astrArgs.Length Then Return Nothing
            objSettings.User = astrArgs(intIndex + 1)
            intIndex += 2
          Case "--password"
            If intIndex + 1 >= astrArgs.Length Then Return Nothing
            objSettings.Password = astrArgs(intIndex + 1)
            intIndex += 2
          Case Else
            lstPositional.Add(astrArgs(intIndex))
            intIndex += 1
        End Select
      End While
      If lstPositional.Count <> 3 OrElse Not Integer.TryParse(lstPositional(0), objSettings.Port) Then Return Nothing
      objSettings.DatabaseFile = IO.Path.GetFullPath(lstPositional(1))
      objSettings.SchemaFile = lstPositional(2)
      Return objSettings
    End Function

    ''' <summary>Stops on SIGTERM/SIGINT, or on a line "stop" on standard input (end of input does not stop).</summary>
    Private Sub StartStopWatchers()
      Dim thrSignals As New Thread(
        Sub()
          Dim aobjSignals As Mono.Unix.UnixSignal() = {
            New Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGTERM),
            New Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGINT)}
          Mono.Unix.UnixSignal.WaitAny(aobjSignals)
          StopServer()
        End Sub)
      thrSignals.IsBackground = True
      thrSignals.Start()

      Dim thrInput As New Thread(
        Sub()
          Try
            Do
              Dim strLine = Console.In.ReadLine()
              If strLine Is Nothing Then Exit Do
              If strLine.Trim().Equals("stop", StringComparison.OrdinalIgnoreCase) Then StopServer()
            Loop
          Catch ex As Exception
          End Try
        End Sub)
      thrInput.IsBackground = True
      thrInput.Start()
    End Sub

    Private Sub StopServer()
      Console.WriteLine("stopped")
      Console.Out.Flush()
      Try
        m_objListener.Stop()
      Catch ex As Exception
      End Try
      Environment.Exit(0)
    End Sub

  End Module

End Namespace
