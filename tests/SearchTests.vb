''' <summary>
''' Runs the real search window against a local copy of the deregistration site: the shared fields
''' write the horse data and two owner lists, pick a free port, point http_proxy at it and start
''' Site.Serve there. Each test calls Settings, which rewrites the data file and gives the ini text,
''' opens frmMain through WithWindow, and clicks 検索 through Search, which gathers every message box.
''' Tests that must act in mid-search pass Search a label prefix and an action.
''' </summary>
Public Class SearchTests

    ' The site stand-in serves the data file on a port of this machine; http_proxy points the
    ' program's browser at it.
    Private Shared ReadOnly s_data As String = TextFile("site.tsv")
    Private Shared ReadOnly s_port As Integer = FreePort()
    ''' <summary>
    ''' Shared fields start in the order written, so s_port and s_data are set before StartSite
    ''' reads them.
    ''' </summary>
    Private Shared s_site As Net.HttpListener = StartSite()

    ''' <summary>
    ''' Dates 12-14 (2 horses), 12-10 (3) and 12-07 (1); サンプルスター stands on two dates, so one owner
    ''' line matches twice.
    ''' </summary>
    Private Shared ReadOnly s_horses As String() = {
        "2026-12-14" & vbTab & "サンプルスター" & vbTab & "牡3" & vbTab & "美浦・山田" & vbTab & "120" & vbTab & "サンプルキング" & vbTab & "サンプルクイーン",
        "2026-12-14" & vbTab & "テストウインド" & vbTab & "牝4" & vbTab & "栗東・佐藤" & vbTab & "0" & vbTab & "テストブリーズ" & vbTab & "テストレイン",
        "2026-12-10" & vbTab & "ホシノカケラ" & vbTab & "牡2" & vbTab & "美浦・鈴木" & vbTab & "0" & vbTab & "ホシノオウ" & vbTab & "ホシノヒメ",
        "2026-12-10" & vbTab & "サンプルスター" & vbTab & "牡5" & vbTab & "栗東・高橋" & vbTab & "2350" & vbTab & "サンプルロード" & vbTab & "サンプルローズ",
        "2026-12-10" & vbTab & "ミナモノツキ" & vbTab & "牝3" & vbTab & "美浦・田中" & vbTab & "480" & vbTab & "ミナモノウミ" & vbTab & "ミナモノソラ",
        "2026-12-07" & vbTab & "カゼノサキガケ" & vbTab & "せん6" & vbTab & "栗東・伊藤" & vbTab & "5210" & vbTab & "カゼノオウジ" & vbTab & "カゼノヒメミコ"}

    ''' <summary>
    ''' List A matches 3 horses, ミナモノツキ once and サンプルスター twice, and ノーマッチ none; list B matches
    ''' カゼノサキガケ.
    ''' </summary>
    Private Shared ReadOnly s_listA As String = TextFile("a.txt", "ミナモノツキ,鈴木", "サンプルスター,山田太郎", "ノーマッチ,誰か")
    Private Shared ReadOnly s_listB As String = TextFile("b.txt", "# comment line", "カゼノサキガケ,佐藤一郎")

    ''' <summary>
    ''' Port 0 lets the system pick a free port; the probe stops at once so the site can take it.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    Private Shared Function StartSite() As Net.HttpListener
        ' Set before any page is fetched, so the stub browser sends every request, whatever its
        ' host, to this listener.
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & s_port)
        Return Site.Serve(s_port, s_data)
    End Function

    Private Shared Function Settings(ByVal ParamArray lines As String()) As String
        ' Rewriting the data undoes what earlier tests changed in mid-search.
        File.WriteAllLines(s_data, s_horses)
        Return "[Erase]" & vbLf & String.Join(vbLf, lines) & vbLf
    End Function

    Private Shared ReadOnly Both As String() = {"PoListA=" & s_listA, "PoListB=" & s_listB, "CheckBoxA=1", "CheckBoxB=1"}

    ''' <summary>
    ''' Clicks 検索 and answers each box; runs onState when lblResult shows a text that starts so.
    ''' </summary>
    Private Shared Function Search(ByVal form As frmMain, Optional ByVal state As String = Nothing, Optional ByVal onState As Action = Nothing) As List(Of String)
        AddHandler form.lblResult.TextChanged, Sub() If state IsNot Nothing AndAlso form.lblResult.Text.StartsWith(state) Then onState()
        Return Boxes(AddressOf form.cmdPickUp.PerformClick)
    End Function

    ''' <summary>
    ''' Comes after list A's lines whenever list B is checked, even where B finds nothing.
    ''' </summary>
    Private Const Separator As String = vbCrLf & "----------------------------------------" & vbCrLf & vbCrLf

    <Fact>
    Public Sub Search_ListsDeregisteredHorsesOfBothLists()
        WithWindow(Settings(Both),
            Sub(form)
                ' Default order follows the owner list: ミナモノツキ, the first line of a.txt, comes
                ' before both サンプルスター lines.
                Assert.Equal({"抹消馬が " & vbCrLf & "A ： 3 頭" & vbCrLf & "B ： 1 頭" & vbCrLf & "見つかりました。"}, Search(form))
                Assert.Equal(
                    "2026/12/10抹消 鈴木 ミナモノツキ 美浦・田中 ミナモノウミ ミナモノソラ" & vbCrLf &
                    "2026/12/14抹消 山田太郎 サンプルスター 美浦・山田 サンプルキング サンプルクイーン" & vbCrLf &
                    "2026/12/10抹消 山田太郎 サンプルスター 栗東・高橋 サンプルロード サンプルローズ" & vbCrLf & Separator &
                    "2026/12/07抹消 佐藤一郎 カゼノサキガケ 栗東・伊藤 カゼノオウジ カゼノヒメミコ" & vbCrLf, form.txtPickList.Text)
                Assert.Equal("抹消馬 A ： 3 頭" & vbCrLf & "抹消馬 B ： 1 頭", form.lblResult.Text)
                Assert.Equal("検索終了", form.lblState.Text)
                Assert.True(form.cmdPickUp.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub Search_SortOne_FollowsListingOrder()
        WithWindow(Settings("PoListA=" & s_listA, "CheckBoxA=1", "Sort=1"),
            Sub(form)
                Search(form)
                ' Sort=1 follows the listings instead: 12-14 first, then 12-10 in its row order,
                ' so サンプルスター leads ミナモノツキ.
                Assert.Equal(
                    "2026/12/14抹消 山田太郎 サンプルスター 美浦・山田 サンプルキング サンプルクイーン" & vbCrLf &
                    "2026/12/10抹消 山田太郎 サンプルスター 栗東・高橋 サンプルロード サンプルローズ" & vbCrLf &
                    "2026/12/10抹消 鈴木 ミナモノツキ 美浦・田中 ミナモノウミ ミナモノソラ" & vbCrLf, form.txtPickList.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub Search_SpaceOne_PadsColumns_OwnersRightOrLeft()
        ' Owners pad to the widest owner of the list (8 Shift_JIS bytes), horses to 9 characters,
        ' stables to 5, sires to 18 bytes at least.
        Dim expected As String = "2026/12/10抹消 {0} ミナモノツキ" & Space(6) & " 美浦・田中 ミナモノウミ" & Space(6) & " ミナモノソラ"
        For Each ownerSpace As Integer In {0, 1}
            WithWindow(Settings("PoListA=" & s_listA, "CheckBoxA=1", "Space=1", "OwnerSpace=" & ownerSpace),
                Sub(form)
                    Search(form)
                    ' 鈴木 is 4 Shift_JIS bytes against the widest owner, 山田太郎, at 8, so 4 spaces
                    ' pad it.
                    Dim owner As String = If(ownerSpace = 0, Space(4) & "鈴木", "鈴木" & Space(4))
                    Assert.Equal(String.Format(expected, owner), form.txtPickList.Lines(0))
                End Sub)
        Next
    End Sub

    <Fact>
    Public Sub Search_PastN_ReadsOnlyTheNewestListings()
        ' DropDown=0 leaves only the newest listing, 12-14, so B, whose horse is on 12-07, finds
        ' none.
        WithWindow(Settings(Both.Concat({"OptionButton=1", "DropDown=0"}).ToArray()),
            Sub(form)
                Search(form)
                Assert.Equal("2026/12/14抹消 山田太郎 サンプルスター 美浦・山田 サンプルキング サンプルクイーン" & vbCrLf & Separator, form.txtPickList.Text)
                Assert.Equal("抹消馬 A ： 1 頭" & vbCrLf & "抹消馬 B ： 0 頭", form.lblResult.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub Search_UncheckedList_IsNotRead()
        ' List B names no file, yet unchecked it raises no box.
        WithWindow(Settings("PoListA=" & s_listB, "PoListB=/nowhere/b.txt", "CheckBoxA=1", "CheckBoxB=0"),
            Sub(form)
                Assert.Equal({"抹消馬が " & vbCrLf & "A ： 1 頭" & vbCrLf & "B ： 0 頭" & vbCrLf & "見つかりました。"}, Search(form))
                Assert.Equal("2026/12/07抹消 佐藤一郎 カゼノサキガケ 栗東・伊藤 カゼノオウジ カゼノヒメミコ" & vbCrLf, form.txtPickList.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub Search_CheckedList_NeedsPathFileAndHorseOwnerLines()
        Dim noHorses As String = TextFile("none.txt", "ミナモノツキ 鈴木")
        WithWindow(Settings("CheckBoxA=1"),
            Sub(form)
                ' Checks come in this order, each stopping the search with one box: no path, no
                ' file, no line with a comma.
                Assert.Equal({"PO馬一覧テキストが指定されていません。"}, Search(form))
                form.txtPoList(0).Text = "/nowhere/a.txt"
                Assert.Equal({"PO馬一覧テキストが見つかりません。" & vbCrLf & "[/nowhere/a.txt]"}, Search(form))
                form.txtPoList(0).Text = noHorses
                Assert.Equal({"PO馬一覧テキストを「*,*」の書式で書いてください。" & vbCrLf & "[" & noHorses & "]"}, Search(form))
                Assert.Equal("検索中止", form.lblState.Text)
                Assert.True(form.cmdPickUp.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub Search_SiteUnreachable_SaysSo()
        ' Stopping the shared listener makes the fetch fail; Finally starts the site again on the
        ' same port for later tests.
        s_site.Stop()
        Try
            WithWindow(Settings(Both),
                Sub(form)
                    Assert.Equal({"JRA公式サイトに接続できません。通信状況を確認して下さい。"}, Search(form))
                    Assert.Equal("", form.txtPickList.Text)
                End Sub)
        Finally
            s_site = Site.Serve(s_port, s_data)
        End Try
    End Sub

    <Fact>
    Public Sub Search_SiteErrorPage_NamesTheFault()
        ' The newest listing is gone from the site between the two pages.
        WithWindow(Settings(Both),
            Sub(form)
                ' Once the 12-14 listing is being read, its two lines leave the file, so the site,
                ' reading it on each request, finds no such date and sends its error page.
                Dim boxes As List(Of String) = Search(form, "抹消一覧（2026年12月14日）", Sub() File.WriteAllLines(s_data, s_horses.Skip(2)))
                Assert.Equal({"掲載期間の過ぎた抹消一覧です。最初からやり直してください。"}, boxes)
            End Sub)
    End Sub

    <Fact>
    Public Sub Search_ListingRowsDifferFromItsCount_Stops()
        WithWindow(Settings(Both),
            Sub(form)
                ' The top page counted 2 horses on 12-14; a third copy of the first line makes the
                ' listing serve 3 rows.
                Dim boxes As List(Of String) = Search(form, "抹消一覧（2026年12月14日）", Sub() File.AppendAllLines(s_data, {s_horses(0)}))
                Assert.Equal({"TBODYタグ内TRタグ数エラーです。"}, boxes)
            End Sub)
    End Sub

    <Fact>
    Public Sub Search_Stop_EndsARunningSearch()
        WithWindow(Settings(Both),
            Sub(form)
                Dim boxes As List(Of String) = Search(form, "競走馬登録／抹消一覧読み込み中", AddressOf form.cmdQuit.PerformClick)
                Assert.Equal({"競走馬登録／抹消一覧の読み込みを中止しました。"}, boxes)
                Assert.False(form.IsDisposed)
                Assert.Equal("終了", form.cmdQuit.Text)
            End Sub)

        ' Closing the window stops the search too.
        WithWindow(Settings(Both),
            Sub(form)
                ' Close is posted with BeginInvoke, so it runs from the message loop after the
                ' TextChanged handler returns.
                Dim boxes As List(Of String) = Search(form, "競走馬登録／抹消一覧読み込み中", Sub() form.BeginInvoke(New Action(AddressOf form.Close)))
                Assert.Equal({"競走馬登録／抹消一覧の読み込みを中止しました。"}, boxes)
                Assert.True(form.IsDisposed)
            End Sub)
    End Sub

End Class
