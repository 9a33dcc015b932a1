' Each test opens Watch as the program does, against the auction-site stand-in reached as the
' browser's proxy, and pumps messages. A timer closes each message box and records its caption.
Public Class WatchTests
    Implements IDisposable

    ''' <summary>
    ''' Drives Watch end to end. Open picks a free port, starts the auction server there from a
    ''' temporary data file, points the default web proxy at it and shows a new window. Pump then
    ''' runs the message loop until the window has reacted, while the Boxes timer closes every other
    ''' form and keeps its caption for the assertions. Rows flattens the list view into strings that
    ''' can be compared. Dispose resets the shared state, and PageMessages calls it between
    ''' scenarios so that one test can open several windows.
    ''' </summary>
    Private Site As AuctionServer.Server
    Private Window As Watch
    Private ReadOnly Captions As New List(Of String)
    Private WithEvents Boxes As New Timer With {.Interval = 50}

    ' Serves these auctions (Nothing: nobody signed in; Serve False: no server on the port), then
    ' shows a new Watch and waits for its list.
    Private Sub Open(ByVal Auctions() As String, Optional ByVal Serve As Boolean = True)
        ' Binding to port 0 lets the system choose an unused port. The port is released at once so
        ' the server can take it, or, when Serve is False, so that requests to it fail.
        Dim Free As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Free.Start()
        Dim Port = CType(Free.LocalEndpoint, IPEndPoint).Port
        Free.Stop()
        If Serve Then
            Dim DataFile As String = Nothing
            If Auctions IsNot Nothing Then
                DataFile = IO.Path.GetTempFileName()
                IO.File.WriteAllLines(DataFile, Auctions)
            End If
            Site = New AuctionServer.Server(Port, DataFile)
            Site.Start()
        End If
        ' WebClient inside the browser control goes through this default proxy, so its absolute
        ' page URLs reach the server on that port.
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", Port)
        Window = New Watch
        Window.Show()
        Boxes.Start()
        Pump()
    End Sub

    Private Shared Function Auction(ByVal List As String, ByVal ID As String, ByVal Title As String, ByVal Bidder As String, ByVal Left As TimeSpan) As String
        ' The price is fixed, and bids are 2 only when there is a bidder. The end time is Now plus
        ' Left, so the remaining time the server computes is a little under Left: 3.5 days shows
        ' as 3日 and 30.5 minutes as 30分, with the half unit absorbing the delay before the page is
        ' rendered.
        Return String.Join(vbTab, List, ID, Title, "12000", If(Bidder = "", "0", "2"), Bidder, (Now + Left).ToString("s"))
    End Function

    ' Pumps messages until rows appear, a message box shows or three seconds pass.
    Private Sub Pump()
        Dim Until = Now.AddSeconds(3)
        ' The conditions are checked in order, so Rows is not read once the window is disposed.
        Do
            Application.DoEvents()
        Loop Until Now > Until OrElse Captions.Count > 0 OrElse Window.IsDisposed OrElse Rows().Count > 0
    End Sub

    Private Function Rows() As List(Of String)
        ' Skip(1) drops the item's own text and keeps the sub-items the tests compare, e.g.
        ' "a1|古いカメラ|12,000 円|taro|3日".
        Return Window.ListView1.Items.Cast(Of ListViewItem).Select(Function(Item) String.Join("|", Item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(1).Select(Function(Cell) Cell.Text))).ToList()
    End Function

    Private Sub Boxes_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Boxes.Tick
        ' The forms are copied to a list first, because closing one changes OpenForms while the
        ' loop runs.
        For Each Box In Application.OpenForms.Cast(Of Form).Where(Function(Open) Open IsNot Window).ToList()
            Captions.Add(Box.Text)
            Box.Close()
        Next
    End Sub

    <Fact>
    Public Sub OpenListsEachWatchedAuction()
        Open({Auction("watchlist", "a1", "古いカメラ", "taro", TimeSpan.FromDays(3.5)),
              Auction("watchlist", "a2", "木製の椅子", "", TimeSpan.FromHours(5.5)),
              Auction("watchlist", "a3", "万年筆", "hanako", TimeSpan.FromMinutes(30.5)),
              Auction("bidding", "b1", "腕時計", "suzuki", TimeSpan.FromDays(2.5))})
        Assert.Equal({"a1|古いカメラ|12,000 円|taro|3日", "a2|木製の椅子|12,000 円|-|5時間", "a3|万年筆|12,000 円|hanako|30分"}, Rows())
        Assert.Empty(Captions)
    End Sub

    <Fact>
    Public Sub SwitchReplacesTheRows()
        Open({Auction("watchlist", "a1", "古いカメラ", "taro", TimeSpan.FromDays(3.5)),
              Auction("bidding", "b1", "腕時計", "suzuki", TimeSpan.FromDays(2.5)),
              Auction("bidding", "b2", "万年筆", "(hanako)", TimeSpan.FromMinutes(30.5))})
        Window.Button4.PerformClick()
        Pump()
        Assert.Equal("入札中のオークション", Window.Text)
        Assert.Equal({"b1|腕時計|12,000 円|suzuki|2日", "b2|万年筆|12,000 円|(hanako)|30分"}, Rows())
        Window.Button3.PerformClick()
        Pump()
        Assert.Equal("ウォッチリスト", Window.Text)
        Assert.Equal({"a1|古いカメラ|12,000 円|taro|3日"}, Rows())
    End Sub

    <Fact>
    Public Sub ChooseRaisesMCloseWithTheRowSelected()
        Open({Auction("watchlist", "a1", "古いカメラ", "taro", TimeSpan.FromDays(3.5)),
              Auction("watchlist", "a2", "木製の椅子", "", TimeSpan.FromHours(5.5))})
        ' With no row selected, the click only shows an error box and leaves the window open.
        Window.Button1.PerformClick()
        Assert.Equal({"エラー"}, Captions)
        Assert.False(Window.IsDisposed)
        Dim Chosen As String = Nothing
        AddHandler Window.MClose, Sub() Chosen = Window.ListView1.SelectedItems(0).SubItems(1).Text
        Window.ListView1.Items(1).Selected = True
        Window.Button1.PerformClick()
        Assert.Equal("a2", Chosen)
        Assert.True(Window.IsDisposed)
    End Sub

    <Fact>
    Public Sub CloseClosesTheWindow()
        Open({Auction("watchlist", "a1", "古いカメラ", "taro", TimeSpan.FromDays(3.5))})
        Window.Button2.PerformClick()
        Assert.True(Window.IsDisposed)
    End Sub

    <Fact>
    Public Sub PageMessages()
        Open(Nothing)
        Assert.Equal({"エラー"}, Captions)
        Assert.True(Window.IsDisposed, "signed out closes")
        Dispose()
        Open({Auction("bidding", "b1", "腕時計", "suzuki", TimeSpan.FromDays(2.5))})
        Assert.Equal({"エラー"}, Captions)
        Assert.False(Window.IsDisposed, "an empty list stays open")
        Dispose()
        Open({}, Serve:=False)
        Assert.Equal({"エラー(原因不明)"}, Captions)
        Assert.True(Window.IsDisposed, "a page it can't read closes")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Boxes.Stop()
        Captions.Clear()
        If Site IsNot Nothing Then Site.Stop()
        ' Cleared so that a later Dispose, after an Open with Serve False, does not stop the
        ' closed server again.
        Site = Nothing
        Window.Dispose()
    End Sub

End Class
