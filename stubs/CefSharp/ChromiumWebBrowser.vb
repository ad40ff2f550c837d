' Stand-in for CefSharp.WinForms.ChromiumWebBrowser (the embedded Chromium control): once its handle exists it GETs its address over HTTP on a background thread, following redirects, and reports frame load end or load error to its LoadHandler; nothing is drawn.

Imports System.Net
Imports System.Threading
Imports System.Windows.Forms

Namespace CefSharp.WinForms

    ''' <summary>A Windows Forms control that loads one address and reports the outcome.</summary>
    Public Class ChromiumWebBrowser
        Inherits Control
        Implements IWebBrowser

        Private Const MAX_REDIRECTS As Integer = 20
        Private m_strAddress As String
        Private m_intStarted As Integer

        ''' <param name="address">The address to load once the control is shown.</param>
        ''' <param name="requestContext">Not used by the stand-in (pass Nothing).</param>
        Public Sub New(address As String, Optional requestContext As Object = Nothing)
            m_strAddress = address
        End Sub

        Public ReadOnly Property Address As String Implements IWebBrowser.Address
            Get
                Return m_strAddress
            End Get
        End Property

        ''' <summary>Receives the load events; set it before the control is shown.</summary>
        Public Property LoadHandler As ILoadHandler

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ' The first handle starts the one load of the address.
            If Interlocked.Exchange(m_intStarted, 1) = 0 Then
                Dim objThread As New Thread(AddressOf LoadAddress)
                objThread.IsBackground = True
                objThread.Name = "ChromiumWebBrowser load"
                objThread.Start()
            End If
        End Sub

        ''' <summary>GETs the address, following redirects by hand so that the address that failed is known.</summary>
        Private Sub LoadAddress()
            Dim strUrl As String = m_strAddress
            RaiseLoading(True)
            Try
                For intHop = 0 To MAX_REDIRECTS
                    RaiseEvent_(Sub(h) h.OnFrameLoadStart(Me, New FrameLoadStartEventArgs(strUrl)))
                    Dim strNext As String = Nothing
                    Dim intStatus As Integer
                    Try
                        Dim objUri As New Uri(strUrl)
                        If objUri.Scheme <> Uri.UriSchemeHttp AndAlso objUri.Scheme <> Uri.UriSchemeHttps Then
                            Throw New NotSupportedException("Only http and https addresses are loaded.")
                        End If
                        Dim objReq = CType(WebRequest.Create(objUri), HttpWebRequest)
                        objReq.Method = "GET"
                        objReq.AllowAutoRedirect = False
                        objReq.Timeout = 30000
                        objReq.UserAgent = "Mozilla/5.0 (CefSharp stand-in)"
                        Using objResp = GetResponse(objReq)
                            intStatus = CInt(objResp.StatusCode)
                            If intStatus >= 300 AndAlso intStatus < 400 AndAlso Not String.IsNullOrEmpty(objResp.Headers("Location")) Then
                                strNext = New Uri(objUri, objResp.Headers("Location")).AbsoluteUri
                            End If
                        End Using
                    Catch ex As Exception When Not TypeOf ex Is ThreadAbortException
                        ' Nothing answered (refused, unknown host, timeout, bad address): a load error.
                        RaiseEvent_(Sub(h) h.OnLoadError(Me, New LoadErrorEventArgs(strUrl)))
                        Return
                    End Try
                    If strNext Is Nothing Then
                        RaiseEvent_(Sub(h) h.OnFrameLoadEnd(Me, New FrameLoadEndEventArgs(strUrl)))
                        Return
                    End If
                    strUrl = strNext
                Next
                ' Too many redirects.
                RaiseEvent_(Sub(h) h.OnLoadError(Me, New LoadErrorEventArgs(strUrl)))
            Finally
                RaiseLoading(False)
            End Try
        End Sub

        ''' <summary>The response, also for HTTP error statuses (a page is still shown for those).</summary>
        Private Shared Function GetResponse(objReq As HttpWebRequest) As HttpWebResponse
            Try
                Return CType(objReq.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                Return CType(ex.Response, HttpWebResponse)
            End Try
        End Function

        Private Sub RaiseLoading(blnIsLoading As Boolean)
            RaiseEvent_(Sub(h) h.OnLoadingStateChange(Me, New LoadingStateChangedEventArgs(blnIsLoading)))
        End Sub

        ''' <summary>Calls the handler unless the control has gone.</summary>
        Private Sub RaiseEvent_(aCall As Action(Of ILoadHandler))
            Dim objHandler = LoadHandler
            If objHandler IsNot Nothing AndAlso Not IsDisposed Then aCall(objHandler)
        End Sub

    End Class

End Namespace
