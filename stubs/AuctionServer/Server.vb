' Stand-in for the auction site, which can't be reached here: it answers the signed-in user's
' "my status" pages, the watch list (select=watchlist) and the bidding list (select=bidding),
' rendered on each request from DATAFILE in the shape that Internet Explorer's innerHTML gives.
' The program reaches it as its HTTP proxy.  Usage: AuctionServer PORT [DATAFILE]
' DATAFILE: one auction a line, tab-separated: list (watchlist or bidding), auction ID, title,
' price in yen, number of bids, top bidder (empty when none; in parentheses it is shown as plain
' text, without a link), end time (yyyy-MM-ddTHH:mm:ss, local).
' Without DATAFILE nobody is signed in.
Public Class Server

    Private ReadOnly Listener As New HttpListener
    Private ReadOnly DataFile As String

    Public Sub New(ByVal Port As Integer, ByVal DataFile As String)
        Listener.Prefixes.Add("http://*:" & Port & "/")
        Me.DataFile = DataFile
    End Sub

    Public Shared Sub Main(ByVal Args() As String)
        Dim Site As New Server(CInt(Args(0)), If(Args.Length > 1, Args(1), Nothing))
        Site.Start()
        Console.WriteLine("Listening on port " & Args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub Start()
        Listener.Start()
        Listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Public Sub [Stop]()
        Listener.Close()
    End Sub

    Private Sub Answer(ByVal Result As IAsyncResult)
        Dim Context As HttpListenerContext
        Try
            Context = Listener.EndGetContext(Result)
        Catch ex As ObjectDisposedException
            Exit Sub
        End Try
        Listener.BeginGetContext(AddressOf Answer, Nothing)
        Dim Page = Render(Context.Request.QueryString("select"))
        If Page Is Nothing Then
            Context.Response.StatusCode = 404
        Else
            Dim Bytes = Encoding.UTF8.GetBytes(Page)
            Context.Response.ContentType = "text/html; charset=UTF-8"
            Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
        End If
        Context.Response.Close()
    End Sub

    Private Function Render(ByVal List As String) As String
        Dim Body As String
        If List <> "watchlist" AndAlso List <> "bidding" Then Return Nothing
        If DataFile Is Nothing Then
            Body = "パスワードを入力してログインしてください。"
        Else
            Dim Rows As New StringBuilder
            For Each Line In IO.File.ReadAllLines(DataFile)
                Dim Field = Line.Split(ControlChars.Tab)
                If Field(0) <> List Then Continue For
                Dim Left = Date.ParseExact(Field(6), "s", Globalization.CultureInfo.InvariantCulture) - Now
                If Left > TimeSpan.Zero Then Rows.Append(Row(List, Field, Left))
            Next
            If Rows.Length > 0 Then
                Body = "<TABLE>" & vbCrLf & "<TR>" & vbCrLf & "<TD><SMALL><B>商品名</B></SMALL></TD>" & vbCrLf &
                    "<TD><SMALL><B>現在の価格</B></SMALL></TD>" & vbCrLf & "<TD><SMALL><B>入札</B></SMALL></TD>" & vbCrLf &
                    "<TD><SMALL><B><A href=""/jp/show/mystatus?select=" & List & """>最高額入札者</A></B></SMALL></TD>" & vbCrLf &
                    "<TD><SMALL><B>残り時間</B></SMALL></TD>" & vbCrLf & "</TR>" & vbCrLf & Rows.ToString & "</TABLE>"
            ElseIf List = "watchlist" Then
                Body = "ウォッチリストに登録しているオークションはありません。"
            Else
                Body = "入札中のオークションはありません。"
            End If
        End If
        Return "<HTML><HEAD><TITLE>My Auction</TITLE></HEAD>" & vbCrLf & "<BODY>" & Body & "</BODY></HTML>"
    End Function

    ' One auction's row. Only the title links to http://page; the other links are on this site.
    Private Shared Function Row(ByVal List As String, ByVal Field() As String, ByVal Left As TimeSpan) As String
        Dim Bidder = If(Field(5) = "", "-", If(Field(5).StartsWith("("), Field(5), "<A href=""/jp/show/user?userID=" & Field(5) & """>" & Field(5) & "</A>"))
        Dim Time As String
        If Left.TotalDays >= 1 Then
            Time = Int(Left.TotalDays) & "日"
        ElseIf Left.TotalHours >= 1 Then
            Time = Int(Left.TotalHours) & "時間"
        Else
            Time = "<FONT color=red><B>" & Int(Left.TotalMinutes) & "分</B></FONT>"
        End If
        If List = "watchlist" Then
            Time = "<NOBR>" & Time & " </NOBR>"
        Else
            Time &= "<A href=""/jp/show/bid?aID=" & Field(1) & """>再入札</A>"
        End If
        Return "<TR>" & vbCrLf &
            "<TD><A href=""http://page.auctions.yahoo.co.jp/jp/auction/" & Field(1) & """>" & Field(2) & "</A></TD>" & vbCrLf &
            "<TD noWrap align=right><B>" & CLng(Field(3)).ToString("#,0") & " 円</B></TD>" & vbCrLf &
            "<TD noWrap align=middle><A href=""/jp/show/bids?aID=" & Field(1) & """>" & Field(4) & "</A></TD>" & vbCrLf &
            "<TD noWrap align=middle>" & Bidder & "</TD>" & vbCrLf &
            "<TD noWrap align=right>" & Time & "</TD>" & vbCrLf &
            "</TR>" & vbCrLf
    End Function

End Class
