' Stand-in for Sage 50 Payroll (PAYSDO) company storage: reads and rewrites <folder>\payroll.json and keeps the process-wide last error.
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace StandIn.PAYSDOLib

    ''' <summary>
    ''' A payroll company is a folder holding payroll.json:
    ''' { "Name": "...", "Users": [{"Name","Password"}], "Payments": [{"Reference","Description"}],
    '''   "Employees": [{"Reference","Forename","Surname","Payments": [{"Reference","Units"}]}] }.
    ''' </summary>
    Friend NotInheritable Class PayrollStore
        Inherits StandIn.SageJson.JsonStore

        Friend Const CompanyFileName As String = "payroll.json"

        Private Sub New()
        End Sub

        Friend Shared Function IsCompany(strFolder As String) As Boolean
            If String.IsNullOrWhiteSpace(strFolder) Then Return False
            Return File.Exists(Path.Combine(strFolder, CompanyFileName))
        End Function

        ''' <summary>The folder itself when it is a company, else the only company folder directly under it, else "".</summary>
        Friend Shared Function SelectCompany(strFolder As String) As String
            If String.IsNullOrWhiteSpace(strFolder) OrElse Not Directory.Exists(strFolder) Then Return ""
            If IsCompany(strFolder) Then Return strFolder
            Dim strFound As String = ""
            For Each strSub As String In Directory.GetDirectories(strFolder)
                If IsCompany(strSub) Then
                    If strFound <> "" Then Return ""
                    strFound = Path.Combine(strFolder, Path.GetFileName(strSub))
                End If
            Next
            Return strFound
        End Function

        Friend Shared Function Load(strFolder As String) As JObject
            Return JObject.Parse(File.ReadAllText(Path.Combine(strFolder, CompanyFileName), Encoding.UTF8))
        End Function

        Friend Shared Sub Save(strFolder As String, objCompany As JObject)
            Dim strFile As String = Path.Combine(strFolder, CompanyFileName)
            Dim strTemp As String = strFile & ".tmp"
            File.WriteAllText(strTemp, objCompany.ToString(Formatting.Indented), New UTF8Encoding(False))
            File.Copy(strTemp, strFile, True)
            File.Delete(strTemp)
        End Sub

    End Class

    ''' <summary>The payroll library's last error, shared by every LastError object in the process.</summary>
    Friend NotInheritable Class ErrorState

        Friend Const CompanyNotFound As Integer = 1
        Friend Const LogonFailed As Integer = 2
        Friend Const NotConnected As Integer = 3
        Friend Const BadIndex As Integer = 4
        Friend Const NoRecord As Integer = 5

        Friend Shared Value As Integer
        Friend Shared Text As String = ""

        Private Sub New()
        End Sub

        ''' <summary>Records the error and returns an exception carrying the same text, for the caller to throw.</summary>
        Friend Shared Function Raise(intValue As Integer, strText As String) As Exception
            Value = intValue
            Text = strText
            Return New InvalidOperationException("Sage 50 Payroll error " & intValue & ": " & strText)
        End Function

    End Class

End Namespace
