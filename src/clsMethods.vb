Public Class clsMethods
    Public Shared Function GetAppPath() As String
        Return My.Application.Info.DirectoryPath
    End Function

    Public Shared Function BuildConnectionString(blnUseWindowAuth As Boolean,
                                                 strServerName As String,
                                                 strDBName As String,
                                                 strConnectionTimeout As String,
                                                 Optional ByVal strUsername As String = "",
                                                 Optional ByVal strUserPass As String = "")

        Dim strConnectionString As String = ""
        ' Example: server SRV, database DB and timeout 30 give "Data Source=SRV; Initial
        ' Catalog=DB; Integrated Security=true; Connection Timeout=30". Username and password are
        ' ignored on this branch.
        If blnUseWindowAuth Then
            strConnectionString = "Data Source=" & strServerName &
                              "; Initial Catalog=" & strDBName & "; Integrated Security=true; Connection Timeout=" & strConnectionTimeout
        Else
            strConnectionString = "Data Source=" & strServerName & "; Initial Catalog=" & strDBName &
                 "; User ID=" & strUsername & "; Password=" & strUserPass & ";Connection Timeout=" & strConnectionTimeout
        End If

        Return strConnectionString
    End Function

    Public Shared Sub CheckDir(strDir As String)
        ' Any failure to create the folder is passed on to the caller, so the folder exists
        ' afterward when no exception is raised.
        Try
            If Not System.IO.Directory.Exists(strDir) Then
                System.IO.Directory.CreateDirectory(strDir)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Shared Function EscapeXml(ByVal s As String) As String
        Dim toReturn As String = s
        ' Nothing and empty strings are returned unchanged.
        If Not String.IsNullOrEmpty(toReturn) Then
            ' & must be replaced first. Otherwise the entities added below would be escaped again,
            ' e.g. "<" would end up as "&amp;lt;".
            toReturn = toReturn.Replace("&", "&amp;")
            toReturn = toReturn.Replace("'", "&apos;")
            toReturn = toReturn.Replace("""", "&quot;")
            toReturn = toReturn.Replace(">", "&gt;")
            toReturn = toReturn.Replace("<", "&lt;")
        End If
        Return toReturn
    End Function

    Public Shared Function UnescapeXml(ByVal s As String) As String
        Dim toReturn As String = s
        If Not String.IsNullOrEmpty(toReturn) Then
            toReturn = toReturn.Replace("&apos;", "'")
            toReturn = toReturn.Replace("&quot;", """")
            toReturn = toReturn.Replace("&gt;", ">")
            toReturn = toReturn.Replace("&lt;", "<")
            ' &amp; is undone last, so "&amp;lt;" becomes the literal text "&lt;" and not "<".
            toReturn = toReturn.Replace("&amp;", "&")
        End If
        Return toReturn
    End Function

End Class
