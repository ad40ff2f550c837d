' Stand-in for CefSharp (embedded Chromium browser, core interfaces and event args): the load handler contract that ChromiumWebBrowser reports page loads through.

Namespace CefSharp

    ''' <summary>A browser whose loads are reported to an ILoadHandler.</summary>
    Public Interface IWebBrowser
        ''' <summary>The address the browser was asked to load.</summary>
        ReadOnly Property Address As String
    End Interface

    ''' <summary>Receives the load events of a browser (raised on a background thread, not the UI thread).</summary>
    Public Interface ILoadHandler
        Sub OnLoadingStateChange(chromiumWebBrowser As IWebBrowser, loadingStateChangedArgs As LoadingStateChangedEventArgs)
        Sub OnFrameLoadStart(chromiumWebBrowser As IWebBrowser, frameLoadStartArgs As FrameLoadStartEventArgs)
        Sub OnFrameLoadEnd(chromiumWebBrowser As IWebBrowser, frameLoadEndArgs As FrameLoadEndEventArgs)
        Sub OnLoadError(chromiumWebBrowser As IWebBrowser, loadErrorArgs As LoadErrorEventArgs)
    End Interface

    Public Class LoadingStateChangedEventArgs
        Inherits EventArgs
        ''' <summary>True while a load runs, False once it has ended or failed.</summary>
        Public ReadOnly Property IsLoading As Boolean
        Friend Sub New(blnIsLoading As Boolean)
            IsLoading = blnIsLoading
        End Sub
    End Class

    Public Class FrameLoadStartEventArgs
        Inherits EventArgs
        ''' <summary>The address being requested.</summary>
        Public ReadOnly Property Url As String
        Friend Sub New(strUrl As String)
            Url = strUrl
        End Sub
    End Class

    Public Class FrameLoadEndEventArgs
        Inherits EventArgs
        ''' <summary>The address reached, after any redirects.</summary>
        Public ReadOnly Property Url As String
        Friend Sub New(strUrl As String)
            Url = strUrl
        End Sub
    End Class

    Public Class LoadErrorEventArgs
        Inherits EventArgs
        ''' <summary>The address that could not be loaded.</summary>
        Public ReadOnly Property FailedUrl As String
        Friend Sub New(strFailedUrl As String)
            FailedUrl = strFailedUrl
        End Sub
    End Class

End Namespace
