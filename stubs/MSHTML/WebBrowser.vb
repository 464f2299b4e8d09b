' Stand-in for the browser control (a renderer, not to be had under Mono): it loads pages, runs the
' site's doAction script, and hands the page on as an MSHTML document. It shows nothing.

Public Class WebBrowser
    Inherits Control

    ''' <summary>
    ''' Raised with CurrentProgress -1 when a load ends, as the real control does.
    ''' </summary>
    Public Event ProgressChanged As WebBrowserProgressChangedEventHandler

    Private m_document As HTMLDocument
    Private m_url As Uri

    Public ReadOnly Property Document() As HTMLDocument
        Get
            Return m_document
        End Get
    End Property

    ''' <summary>
    ''' An http address is fetched. javascript:doAction('path','cname') does what the site's
    ''' doAction does: it posts cname to path, against the current page. No other script runs.
    ''' </summary>
    Public Sub Navigate(ByVal url As Uri)
        If url.Scheme <> "javascript" Then
            Load(url, Nothing)
            Return
        End If
        Dim action As Match = Regex.Match(url.OriginalString, "^javascript:doAction\('([^']*)','([^']*)'\)")
        If action.Success Then Load(New Uri(m_url, action.Groups(1).Value), "cname=" & Uri.EscapeDataString(action.Groups(2).Value))
    End Sub

    Private Sub Load(ByVal url As Uri, ByVal form As String)
        ThreadPool.QueueUserWorkItem(
            Sub()
                Dim html As String
                Try
                    ' WebClient takes the proxy from the http_proxy setting.
                    Using client As New WebClient With {.Encoding = Encoding.UTF8}
                        If form Is Nothing Then
                            html = client.DownloadString(url)
                        Else
                            client.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
                            html = client.UploadString(url, form)
                        End If
                    End Using
                Catch ex As WebException
                    ' The control's own error page for a site that can't be reached.
                    html = "<html><head><title>サーバーが見つかりません</title></head><body><h1>サーバーが見つかりません</h1><p>" & WebUtility.HtmlEncode(ex.Message) & "</p></body></html>"
                End Try
                ' A window closed while the page loaded takes no page.
                If Not IsDisposed Then BeginInvoke(New Action(Sub() Loaded(url, html)))
            End Sub)
    End Sub

    Private Sub Loaded(ByVal url As Uri, ByVal html As String)
        m_url = url
        m_document = New HTMLDocument(html)
        RaiseEvent ProgressChanged(Me, New WebBrowserProgressChangedEventArgs(-1, 0))
    End Sub
End Class
