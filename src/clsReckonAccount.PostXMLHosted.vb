Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

Partial Public Class clsReckonAccount

    ''' <summary>
    ''' Posts a qbXML request to the hosted service at APIURL for the hosted company file, with the
    ''' held access token and the subscription key, and returns the JSON text of its reply
    ''' (a QBHostedResponse). An error status still carries that JSON, so its body is returned too.
    ''' </summary>
    Private Function PostXMLHosted(ByVal strXMLRequest As String) As String
        Dim strResponse As String = ""
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(m_apiConfigure.APIURL), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Bearer " & m_apiTokens.AccessToken)
        request.Headers.Add("Ocp-Apim-Subscription-Key", m_apiConfigure.SubscriptionKey)

        Dim strBody As String = JsonConvert.SerializeObject(New With {.FileName = m_strQBFilePath,
                                                                       .Operation = strXMLRequest,
                                                                       .UserName = m_apiConfigure.Username,
                                                                       .Password = m_apiConfigure.Password})
        Dim bBody As Byte() = Encoding.UTF8.GetBytes(strBody)
        Using oStream As Stream = request.GetRequestStream()
            oStream.Write(bBody, 0, bBody.Length)
        End Using

        Dim objResponse As WebResponse
        Try
            objResponse = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            objResponse = ex.Response
        End Try
        Using oStreamReader As New StreamReader(objResponse.GetResponseStream())
            strResponse = oStreamReader.ReadToEnd()
        End Using
        objResponse.Close()

        Return strResponse
    End Function

End Class
