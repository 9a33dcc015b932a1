' Stand-in for Internet Explorer's WebBrowser control, which doesn't exist here: only what Watch
' uses. Navigate2 fetches the page with WebClient, so the system proxy applies as to a browser, and
' raises DocumentComplete on the UI thread after it has returned, as the real control does.
Public Class AxWebBrowser
    Inherits Control
    Implements ISupportInitialize

    Public Property OcxState As AxHost.State

    ' Late-bound as the real control's: Document.body.innerHTML.
    Public ReadOnly Property Document As Object

    Public Event DocumentComplete(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)

    Public Sub Navigate2(ByVal URL As String)
        Dim Page As String
        Try
            Using Client As New System.Net.WebClient
                Client.Encoding = System.Text.Encoding.UTF8
                Page = Client.DownloadString(URL)
            End Using
        Catch ex As System.Net.WebException
            ' A browser shows an error page of its own.
            Page = ex.Message
        End Try
        Dim Body = Regex.Match(Page, "<BODY[^>]*>(.*)</BODY>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        _Document = New HTMLDocument With {.body = New HTMLBody With {.innerHTML = If(Body.Success, Body.Groups(1).Value, Page)}}
        BeginInvoke(New Action(Sub()
                                   RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent)
                                   ' Mono's ListView doesn't repaint rows added after it was emptied.
                                   Parent?.Invalidate(True)
                               End Sub))
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
End Class

Public Class DWebBrowserEvents2_DocumentCompleteEvent
End Class

Public Class HTMLDocument
    Public Property body As HTMLBody
End Class

Public Class HTMLBody
    Public Property innerHTML As String
End Class
