''' <summary>
''' Holds the program's persisted configuration as public fields with built-in defaults, and reads
''' and writes them as XML through XmlSerializer. The module field is loaded once from settings.xml
''' beside the executing assembly, and that loaded instance registers itself to be written back when
''' the Windows Forms application exits. The save overloads write either this instance or a given
''' one, to the default file or to a given path; each creates the target folder first and discards
''' any failure. Loading a missing or unreadable file yields defaults, and the path overload also
''' writes those defaults out.
''' </summary>
Friend Module MyAppSettingsModule
    Friend g_AppSettings As clsSettings = clsSettings.LoadSettings
End Module


''' <summary>
''' XmlSerializer reads and writes these public fields. Deserialization constructs the object before
''' filling it, so a field absent from the file keeps the initializer value given here.
''' </summary>
Public Class clsSettings


#Region "Multi user settings Properties"
    Public MYOBDeveloperKey As String = ""
    Public MYOBDeveloperSecret As String = ""
    Public MYOBUseCloud As Boolean = False
    Public MYOBLocalApiUrl As String = "http://localhost:8080/accountright"
    Public MYOBCompanyFile As String = ""
    Public MYOBCompanyFileName As String = "Unknown. Please select"
    Public MYOBNeedAuthorized As Boolean = True
    Public MYOBUserID As String = "Administrator"
    Public MYOBPassword As String = ""


    Public XeroUseOAuth10 As Boolean = True
    Public XeroDeveloperKey As String = ""
    Public XeroDeveloperSecret As String = ""
    Public XeroBaseURL As String = "https://api.xero.com/api.xro/2.0/"
    Public XeroCallBackURL As String = "localhost"

    Public XeroSigningCertificate As String = "Certs\public_privatekey.pfx"
    Public XeroSigningCertificatePass As String = ""

    Public XeroOAuth20ClientID As String = ""
    Public XeroOAuth20ClientSecret As String = ""
    Public XeroOAuth20RedirectURL As String = ""
    Public XeroOAuth20TenantID As String = String.Empty
    Public XeroOAuth20TenantName As String = String.Empty
    Public XeroOAuth20EnablePayrollAU As Boolean = False


    Public ReckonAccUseHosted As Boolean = False
    Public ReckonAccHostedAPIURL As String = "https://api.reckon.com/RAH/v2/"
    Public ReckonAccHostedRedirectURL As String = ""
    Public ReckonAccHostedClientID As String = ""
    Public ReckonAccHostedClientSecret As String = ""
    Public ReckonAccHostedAccessToken As String = ""
    Public ReckonAccHostedRefreshToken As String = ""
    Public ReckonAccHostedSubscriptionKey As String = ""
    Public ReckonAccHostedCompanyFile As String = ""
    Public ReckonAccHostedCompanyFileName As String = "Unknown. Please select it then click 'Test and Allow Access' button."
    Public ReckonAccHostedUsername As String = ""
    Public ReckonAccHostedPassword As String = ""
    Public ReckonAccCompanyFile As String = ""
    Public ReckonAccCompanyFileName As String = "Unknown. Please select it then click 'Test and Allow Access' button."


    Public Sage50AccUsername As String = ""
    Public Sage50AccPassword As String = ""
    Public Sage50AccCompanyFileFolder As String = ""
    Public Sage50AccCompanyFilePath As String = ""
    Public Sage50AccCompanyName As String = ""

    Public Sage50PayrollUsername As String = ""
    Public Sage50PayrollPassword As String = ""
    Public Sage50PayrollCompanyFileFolder As String = ""
    Public Sage50PayrollCompanyFilePath As String = ""
    Public Sage50PayrollCompanyName As String = ""


#End Region

#Region "BrivoRix Properties"
    Public BrivoRixSQLServerName As String = ""
    Public BrivoRixSQLDBName As String = ""
    Public BrivoRixSQLUseWindowAuth As Boolean = True
    Public BrivoRixSQLUserName As String = ""
    Public BrivoRixSQLUserPass As String = ""
    ''' <summary>
    ''' Stored as text, matching the string timeout parameter of clsMethods.BuildConnectionString.
    ''' </summary>
    Public BrivoRixSQLConnectionTimeOut As String = "30"
    Public BrivoRixLastSyncedData As String = "04/10/2013 08:10:20 AM"
    Public BrivoRixSyncScheduleTime As String = "11:00 PM"
#End Region

#Region "General Properties"
    ''' <summary>
    ''' Evaluated each time an instance is constructed, so the default follows the application
    ''' folder at run time; a value read from the file replaces it.
    ''' </summary>
    Public LoggingFolder As String = clsMethods.GetAppPath & "\Logs"
    Public ScheduleIntervalInSecond As Integer = 5
    Public MYOBDefaultTaxCodeLink As String = ""
    Public MYOBDefaultTaxCodeLinkUID As String = System.Guid.Empty.ToString
    Public MYOBDefaultJob As String = ""
    Public MYOBDefaultJobUID As String = System.Guid.Empty.ToString
    Public MYOBDefaultItemCode As String = "M"
#End Region

    ''' <summary>
    ''' Writes this instance to SettingsFile. FileMode.Create replaces any existing contents, and
    ''' every exception is discarded, so a call gives no sign of whether the file was written.
    ''' LoadSettings attaches this method to ApplicationExit, because VB accepts a parameterless
    ''' method as the event handler.
    ''' </summary>
    Public Sub SaveSettings()
        Try
            Dim xs As System.Xml.Serialization.XmlSerializer
            Dim _FileInfo As New System.IO.FileInfo(SettingsFile)
            If Not _FileInfo.Directory.Exists Then
                _FileInfo.Directory.Create()
            End If
            Using writer As New IO.FileStream(_FileInfo.FullName, IO.FileMode.Create)
                xs = New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                xs.Serialize(writer, Me)
                writer.Flush()
                writer.Close()
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the instance overload, but writes the given object, so a caller can persist a
    ''' settings object other than the loaded one.
    ''' </summary>
    Public Shared Sub SaveSettings(objSettings As clsSettings)
        Try
            Dim xs As System.Xml.Serialization.XmlSerializer
            Dim _FileInfo As New System.IO.FileInfo(SettingsFile)
            If Not _FileInfo.Directory.Exists Then
                _FileInfo.Directory.Create()
            End If
            Using writer As New IO.FileStream(_FileInfo.FullName, IO.FileMode.Create)
                xs = New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                xs.Serialize(writer, objSettings)
                writer.Flush()
                writer.Close()
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes this instance to an explicit path instead of SettingsFile; LoadSettings(strPath) uses
    ''' it to create a file of defaults.
    ''' </summary>
    Public Sub SaveSettings(strPath As String)
        Try
            Dim xs As System.Xml.Serialization.XmlSerializer
            Dim _FileInfo As New System.IO.FileInfo(strPath)
            If Not _FileInfo.Directory.Exists Then
                _FileInfo.Directory.Create()
            End If
            Using writer As New IO.FileStream(_FileInfo.FullName, IO.FileMode.Create)
                xs = New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                xs.Serialize(writer, Me)
                writer.Flush()
                writer.Close()
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Static form taking both the object and the path, combining the two overloads above.
    ''' </summary>
    Public Shared Sub SaveSettings(objSettings As clsSettings, strPath As String)
        Try
            Dim xs As System.Xml.Serialization.XmlSerializer
            Dim _FileInfo As New System.IO.FileInfo(strPath)
            If Not _FileInfo.Directory.Exists Then
                _FileInfo.Directory.Create()
            End If
            Using writer As New IO.FileStream(_FileInfo.FullName, IO.FileMode.Create)
                xs = New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                xs.Serialize(writer, objSettings)
                writer.Flush()
                writer.Close()
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads SettingsFile, or starts from defaults when the file does not exist. Creating the
    ''' folder first means the save at exit has somewhere to write. Each successful call attaches an
    ''' exit handler for the instance it returns.
    ''' </summary>
    Public Shared Function LoadSettings() As clsSettings
        Try
            Dim _FileInfo As New System.IO.FileInfo(SettingsFile)
            If Not _FileInfo.Directory.Exists Then
                _FileInfo.Directory.Create()
            End If

            Dim xs As System.Xml.Serialization.XmlSerializer
            If _FileInfo.Exists Then
                Using reader As New IO.FileStream(_FileInfo.FullName, IO.FileMode.Open, IO.FileAccess.Read)
                    xs = New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                    LoadSettings = CType(xs.Deserialize(reader), clsSettings)
                    reader.Close()
                End Using
            Else
                LoadSettings = New clsSettings
            End If
            ' Only the settings read here write themselves to SettingsFile at exit, so defaults
            ' after a failed read, or settings of another path, never replace the file.
            AddHandler Windows.Forms.Application.ApplicationExit, AddressOf LoadSettings.SaveSettings

        Catch ex As Exception

            ' A failure to read the file or to create the folder returns defaults without
            ' reporting the error.
            LoadSettings = New clsSettings

        End Try
    End Function

    ''' <summary>
    ''' Loads from an explicit path and, unlike the parameterless overload, attaches no save at
    ''' exit. Instead, a missing or unreadable file is replaced at once by a file of defaults.
    ''' </summary>
    Public Shared Function LoadSettings(ByVal strPath As String) As clsSettings
        Try
            Dim _FileInfo As New System.IO.FileInfo(strPath)
            If Not _FileInfo.Directory.Exists Then
                _FileInfo.Directory.Create()
            End If

            Dim xs As System.Xml.Serialization.XmlSerializer
            If _FileInfo.Exists Then
                Using reader As New IO.FileStream(_FileInfo.FullName, IO.FileMode.Open, IO.FileAccess.Read)
                    xs = New System.Xml.Serialization.XmlSerializer(GetType(clsSettings))
                    LoadSettings = CType(xs.Deserialize(reader), clsSettings)
                    reader.Close()
                End Using
            Else
                LoadSettings = New clsSettings
                LoadSettings.SaveSettings(strPath)
            End If

        Catch

            ' An unreadable file is overwritten here with defaults, so its previous contents are
            ' lost.
            LoadSettings = New clsSettings
            LoadSettings.SaveSettings(strPath)
        End Try
    End Function

    ''' <summary>
    ''' Resolved from the executing assembly's location on every read, so the file sits beside the
    ''' assembly rather than in the working directory.
    ''' </summary>
    Public Shared ReadOnly Property SettingsFile() As String
        Get
            Return IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location), "settings.xml")
        End Get
    End Property
End Class
