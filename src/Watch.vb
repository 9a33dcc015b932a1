''' <summary>
''' Shows the user's auction watch list or bidding list in ListView1 by loading the page into the
''' embedded browser and scraping its HTML. Load and the two list buttons set ListType and navigate;
''' once the page finishes loading, DocumentComplete parses it with the branch ListType selects and
''' appends one row per auction. Choosing a row and confirming raises MClose and closes the form.
''' </summary>
Public Class Watch

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#End Region

    ''' <summary>
    ''' Only starts navigation; the rows are filled later, when DocumentComplete fires. ListType
    ''' already defaults to "Watch", which matches this page.
    ''' </summary>
    Private Sub Watch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ウォッチリストの読込み開始
        Me.AxWebBrowser1.Navigate2("http://openwatchlist10.auctions.yahoo.co.jp/jp/show/mystatus?select=watchlist&watchclosed=0")
    End Sub

    ''' <summary>
    ''' Parses the HTML by moving WSentence forward past each marker it finds, so every search only
    ''' sees text after the previous field. Each row found yields an ID, a title, a price, a top
    ''' bidder and a remaining time in WatchList(0) to WatchList(4).
    ''' </summary>
    Private Sub AxWebBrowser1_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser1.DocumentComplete
        Dim WatchList(5) As Object   '取込み配列
        Dim WStart As Integer   '文字列位置(開始)
        Dim [WEnd] As Integer     '文字列位置(終了)
        Dim Wbody As Object     'HTML全体保持
        Dim WSentence As Object '解析中文章格納
        ' Importing is never set to False. The loops end only through Exit While when a search finds
        ' nothing.
        Dim Importing As Boolean   '取込み継続フラグ

        '最初のバイドの位置を探す
        Importing = True
        Wbody = AxWebBrowser1.Document.body.innerHTML
        ' A result of 0 means the list header marker is missing, so the known page messages are
        ' checked to choose an error.
        WStart = InStr(Wbody, "最高額入札者</A></B></SMALL></TD>")
        If WStart = 0 Then
            If InStr(Wbody, "ウォッチリストに登録しているオークションはありません。") Then
                MessageBox.Show("ウォッチリストに登録しているオークションはありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf InStr(Wbody, "入札中のオークションはありません") Then
                MessageBox.Show("入札中のオークションはありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf InStr(Wbody, "パスワードを入力してログインしてください") Then
                MessageBox.Show("ヤフーオークションにログインしてください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ' Login and setup errors close the form, but the two empty-list messages leave it
                ' open so the user can switch lists with Button3 or Button4.
                Me.Close()
            ElseIf InStr(Wbody, "パスワードを再入力してください") Then
                MessageBox.Show("ヤフーオークションにログインしてください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.Close()
            ElseIf InStr(Wbody, "Yahoo!オークションを利用するには、次の手続きが必要です。") Then
                MessageBox.Show("ヤフーオークションの開始手続きを行ってください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.Close()
            Else
                MessageBox.Show("リストの取り込みに失敗しました。", "エラー(原因不明)", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Me.Close()
            End If
            Exit Sub
        End If

        ' From here on, positions count from the header marker, not from the start of the page.
        WSentence = Mid(Wbody, WStart)
        If ListType = "Watch" Then
            While Importing = True
                'オークションIDを取得
                WStart = InStr(WSentence, "http://page")
                If WStart = 0 Then Exit While
                WSentence = Mid(WSentence, WStart)
                WStart = InStr(WSentence, ">")
                ' Keeps the text up to two characters before the first '>'. For example, if '>' is
                ' at position 40, the first 38 characters are kept.
                WatchList(0) = Mid(WSentence, 1, WStart - 2)
                [WEnd] = InStr(WSentence, "</A>")
                WatchList(1) = Mid(WSentence, WStart + 1, [WEnd] - WStart - 1)

                WStart = InStr(WatchList(0), "auction/")
                ' The offset 8 is the length of "auction/", so only the text after it is kept as
                ' the ID.
                WatchList(0) = Mid(WatchList(0), WStart + 8)

                '現在の価格取得
                WStart = InStr(WSentence, "<TD noWrap align=right><B>")
                If WStart = 0 Then Exit While
                ' The offset 26 is the length of the price-cell marker, so WSentence starts at the
                ' price itself.
                WSentence = Mid(WSentence, WStart + 26)
                WStart = InStr(WSentence, "</B></TD>")
                WatchList(2) = Mid(WSentence, 1, WStart - 1)

                '最高額入札者の取得
                WStart = InStr(WSentence, "</A></TD>" & vbCrLf & "<TD noWrap align=middle>")
                If WStart = 0 Then Exit While
                ' The offset 35 is 9 for "</A></TD>", plus 2 for vbCrLf, plus 24 for the
                ' middle-aligned cell tag.
                WSentence = Mid(WSentence, WStart + 35)
                WStart = InStr(WSentence, "</TD>")
                WatchList(3) = Mid(WSentence, 1, WStart - 1)

                ' WatchList(3) is a prefix of WSentence, so positions found in it also index
                ' WSentence. A linked name is cut out between the quote-and-'>' pair and "</A>",
                ' while "-" is kept as it is.
                If WatchList(3) <> "-" And WatchList(3).ToString.IndexOf("</A>") <> -1 Then
                    WStart = InStr(WatchList(3), """>")
                    [WEnd] = InStr(WatchList(3), "</A>")
                    WatchList(3) = Mid(WSentence, WStart + 2, [WEnd] - WStart - 2)
                End If

                '残り時間の取得
                WStart = InStr(WSentence, "<TD noWrap align=right>")
                If WStart = 0 Then Exit While
                ' Skips the 23-character cell tag and 6 more characters before the time text.
                WSentence = Mid(WSentence, WStart + 23 + 6)
                WStart = InStr(WSentence, " </NOBR>")
                WatchList(4) = Mid(WSentence, 1, WStart - 1)
                ' With the red bold form, the length WEnd - WStart - 2 keeps the "分" character.
                ' For example, with "<B>" at 10 and "分" at 15, three characters are taken starting
                ' at 13, covering positions 13 to 15.
                If WatchList(4) Like "*red><B>*" Then
                    WStart = InStr(WatchList(4), "<B>")
                    [WEnd] = InStr(WatchList(4), "分")
                    WatchList(4) = Mid(WSentence, WStart + 3, [WEnd] - WStart - 2)
                ElseIf WatchList(4) Like "*</FONT>*" Then
                    WStart = InStr(WatchList(4), "red>")
                    [WEnd] = InStr(WatchList(4), "</FONT>")
                    WatchList(4) = Mid(WSentence, WStart + 4, [WEnd] - WStart - 4)
                ElseIf WatchList(4) Like "*<A href*" Then
                    [WEnd] = InStr(WatchList(4), " <A href")
                    WatchList(4) = Mid(WSentence, 1, [WEnd] - 1)
                End If


                '次の項目へ移動
                WStart = InStr(WSentence, "</TR>")
                WSentence = Mid(WSentence, WStart + 5)

                ' The item text is left empty with image index 0, and the five fields become its
                ' subitems in a fixed order.
                ListView1.Items.Add(Nothing, 0).SubItems.AddRange(New String() {WatchList(0), WatchList(1), WatchList(2), WatchList(3), WatchList(4)})
            End While
        ElseIf ListType = "Bidding" Then
            ' Runs the same steps as the watch branch, but this page has an extra column linking
            ' to the bidder list, which is skipped first.
            While Importing = True
                'オークションIDを取得
                WStart = InStr(WSentence, "http://page")
                If WStart = 0 Then Exit While
                WSentence = Mid(WSentence, WStart)
                WStart = InStr(WSentence, ">")
                WatchList(0) = Mid(WSentence, 1, WStart - 2)
                [WEnd] = InStr(WSentence, "</A>")
                WatchList(1) = Mid(WSentence, WStart + 1, [WEnd] - WStart - 1)

                WStart = InStr(WatchList(0), "auction/")
                WatchList(0) = Mid(WatchList(0), WStart + 8)

                '現在の価格取得
                WStart = InStr(WSentence, "<TD noWrap align=right><B>")
                If WStart = 0 Then Exit While
                WSentence = Mid(WSentence, WStart + 26)
                WStart = InStr(WSentence, "</B></TD>")
                WatchList(2) = Mid(WSentence, 1, WStart - 1)

                '入札者一覧へのリンクを飛ばす
                WStart = InStr(WSentence, "<TD noWrap align=middle><A")
                ' Moves 36 characters past the start of the bidder-list link cell, so the next
                ' middle-aligned cell found is the top-bidder cell.
                WSentence = Mid(WSentence, WStart + 36)

                '最高額入札者の取得
                WStart = InStr(WSentence, "<TD noWrap align=middle>")
                If WStart = 0 Then Exit While
                WSentence = Mid(WSentence, WStart + 24)
                WStart = InStr(WSentence, "</TD>")
                WatchList(3) = Mid(WSentence, 1, WStart - 1)
                If WatchList(3) <> "-" And WatchList(3).ToString.IndexOf("</A>") <> -1 Then
                    WStart = InStr(WatchList(3), """>")
                    [WEnd] = InStr(WatchList(3), "</A>")
                    WatchList(3) = Mid(WSentence, WStart + 2, [WEnd] - WStart - 2)
                End If

                '残り時間の取得
                WStart = InStr(WSentence, "<TD noWrap align=right>")
                If WStart = 0 Then Exit While
                ' Here the time cell is cut at "<A href" rather than " </NOBR>", and no extra 6
                ' characters are skipped.
                WSentence = Mid(WSentence, WStart + 23)
                WStart = InStr(WSentence, "<A href")
                WatchList(4) = Mid(WSentence, 1, WStart - 1)
                If WatchList(4) Like "*red><B>*" Then
                    WStart = InStr(WatchList(4), "<B>")
                    [WEnd] = InStr(WatchList(4), "分")
                    WatchList(4) = Mid(WSentence, WStart + 3, [WEnd] - WStart - 2)
                ElseIf WatchList(4) Like "*</FONT>*" Then
                    WStart = InStr(WatchList(4), "red>")
                    [WEnd] = InStr(WatchList(4), "</FONT>")
                    WatchList(4) = Mid(WSentence, WStart + 4, [WEnd] - WStart - 4)
                End If

                '次の項目へ移動
                WStart = InStr(WSentence, "</TR>")
                WSentence = Mid(WSentence, WStart + 5)

                ListView1.Items.Add(Nothing, 0).SubItems.AddRange(New String() {WatchList(0), WatchList(1), WatchList(2), WatchList(3), WatchList(4)})
            End While
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The button and a double-click on the list share this handler, which acts only when exactly
    ''' one row is selected.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click, ListView1.DoubleClick
        If ListView1.SelectedItems.Count = 1 Then
            ' The event fires before Close, while ListView1 still holds the selected row.
            RaiseEvent MClose()
            Me.Close()
        Else
            MessageBox.Show("オークションが選択されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' The event has no arguments, so a receiver must read the selection from this form.
    ''' </summary>
    Public Event MClose()

    ''' <summary>
    ''' Picks which parsing branch DocumentComplete runs; a value other than "Watch" or "Bidding"
    ''' would add no rows.
    ''' </summary>
    Private ListType As String = "Watch"

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim i As Integer
        ListType = "Watch"
        Me.Text = "ウォッチリスト"
        ' Removes item 0 once for each item, which empties the list. DocumentComplete only appends
        ' rows, so without this, rows from the previous page would remain.
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items.RemoveAt(0)
        Next
        Me.AxWebBrowser1.Navigate2("http://openwatchlist10.auctions.yahoo.co.jp/jp/show/mystatus?select=watchlist&watchclosed=0")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim i As Integer
        ' The title and ListType must be set before Navigate2, because DocumentComplete reads
        ' ListType when the page arrives.
        ListType = "Bidding"
        Me.Text = "入札中のオークション"
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items.RemoveAt(0)
        Next
        Me.AxWebBrowser1.Navigate2("http://openuser10.auctions.yahoo.co.jp/jp/show/mystatus?select=bidding")
    End Sub
End Class
