' Stand-in for the racing authority's public site, which can't be had here: it serves on 127.0.0.1
' (and, as a proxy, for the site's own host name) the sitemap, the registration/deregistration page
' and each dated listing, made from a data file of deregistered horses that it reads on every
' request. One line a horse, tab-separated: date (yyyy-MM-dd), name, sex/age, stable, prize money,
' sire, dam.
Public Module Site

    Private Const Action As String = "/JRADB/accessM.html"

    ''' <summary>
    ''' Site.exe PORT [DATAFILE]; the data file defaults to sample.tsv beside the program.
    ''' </summary>
    Sub Main(ByVal args As String())
        Dim dataPath As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.tsv"))
        Serve(CInt(args(0)), dataPath)
        Console.WriteLine("Site stand-in on port " & args(0) & " with " & dataPath)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Answers on the port until the listener is stopped.
    ''' </summary>
    Public Function Serve(ByVal port As Integer, ByVal dataPath As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Dim worker As New Thread(
            Sub()
                Do While listener.IsListening
                    Try
                        Answer(listener.GetContext(), dataPath)
                    Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
                        Exit Do
                    End Try
                Loop
            End Sub) With {.IsBackground = True}
        worker.Start()
        Return listener
    End Function

    Private Sub Answer(ByVal context As HttpListenerContext, ByVal dataPath As String)
        Dim form As String
        Using reader As New StreamReader(context.Request.InputStream)
            form = reader.ReadToEnd()
        End Using
        Dim cname As String = WebUtility.UrlDecode(form.Split("&"c).Where(Function(field) field.StartsWith("cname=")).Select(Function(field) field.Substring(6)).FirstOrDefault())
        Dim horses As String()() = File.ReadAllLines(dataPath).Where(Function(line) line.Trim() <> "").Select(Function(line) line.Split(ControlChars.Tab)).ToArray()
        Dim dates As Date() = horses.Select(Function(horse) Date.ParseExact(horse(0), "yyyy-MM-dd", CultureInfo.InvariantCulture)).Distinct().OrderByDescending(Function(d) d).ToArray()

        Dim page As String
        If context.Request.Url.AbsolutePath = "/sitemap/index.html" Then
            page = SiteMap()
        ElseIf context.Request.Url.AbsolutePath <> Action OrElse cname Is Nothing Then
            page = ErrorPage("不正なアクセス")
        ElseIf cname = "ENTRY" Then
            page = EntryTop(dates, horses)
        ElseIf dates.Any(Function(d) cname = "ENTRY/" & d.ToString("yyyyMMdd")) Then
            Dim day As Date = dates.First(Function(d) cname = "ENTRY/" & d.ToString("yyyyMMdd"))
            page = Listing(day, horses.Where(Function(horse) horse(0) = day.ToString("yyyy-MM-dd")))
        Else
            page = ErrorPage("掲載期間の過ぎた抹消一覧")
        End If

        Dim body As Byte() = Encoding.UTF8.GetBytes(page)
        context.Response.ContentType = "text/html; charset=utf-8"
        context.Response.ContentLength64 = body.Length
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub

    Private Function Link(ByVal cname As String, ByVal text As String) As String
        Return "<a href=""#"" onclick=""doAction('" & Action & "','" & cname & "');return false;"">" & text & "</a>"
    End Function

    Private Function Page(ByVal title As String, ByVal body As String) As String
        Return "<html><head><meta charset=""utf-8""><title>" & title & "</title></head><body>" & body &
            "<p><a href=""/use/"">ご利用に際して</a></p></body></html>"
    End Function

    Private Function SiteMap() As String
        Return Page("サイトマップ", "<h1>サイトマップ</h1><ul><li>" & Link("ENTRY", "競走馬登録/抹消一覧") &
            "</li><li><a href=""/news/"">ＪＲＡからのお願い・お知らせ</a></li></ul>")
    End Function

    Private Function EntryTop(ByVal dates As Date(), ByVal horses As String()()) As String
        Dim rows As New StringBuilder()
        For Each day As Date In dates
            Dim count As Integer = horses.Count(Function(horse) horse(0) = day.ToString("yyyy-MM-dd"))
            rows.Append("<tr><td class=""datefileBtn"">" & Link("ENTRY/" & day.ToString("yyyyMMdd"), JapaneseDate(day) & "抹消(" & count & "頭)") & "</td></tr>")
        Next
        Return Page("競走馬登録/抹消一覧", "<h1>競走馬登録/抹消一覧</h1><p>通常、月曜日の１１時頃および木曜日の１８時頃に掲載いたします。</p>" &
            "<table><tbody>" & rows.ToString() & "</tbody></table>")
    End Function

    Private Function Listing(ByVal day As Date, ByVal horses As IEnumerable(Of String())) As String
        Dim rows As New StringBuilder("<tr><th>馬名<br>性齢</th><th>厩舎</th><th>入着賞金</th><th>父<br>母</th></tr>")
        For Each horse As String() In horses
            Dim cell = Function(i As Integer) WebUtility.HtmlEncode(horse(i))
            rows.Append("<tr><td>" & cell(1) & "<br>" & cell(2) & "</td><td>" & cell(3) & "</td><td>" & cell(4) & "</td><td>" & cell(5) & "<br>" & cell(6) & "</td></tr>")
        Next
        Return Page(JapaneseDate(day) & "抹消分", "<h1>" & JapaneseDate(day) & "抹消分</h1>" &
            "<table class=""gray12""><tbody>" & rows.ToString() & "</tbody></table>")
    End Function

    ''' <summary>
    ''' The site's own error page: the fault stands in a strong element of a table cell.
    ''' </summary>
    Private Function ErrorPage(ByVal fault As String) As String
        Return Page("エラー", "<p>お手数ですが、JRA内のリンクをクリックしてページを移動してください。</p>" &
            "<table><tbody><tr><td><strong>" & fault & "</strong></td></tr></tbody></table>")
    End Function

    Private Function JapaneseDate(ByVal day As Date) As String
        Return day.Year & "年" & day.Month & "月" & day.Day & "日"
    End Function

End Module
