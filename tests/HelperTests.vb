Imports ImageMentorLicensing

''' <summary>The helpers of modHelpers as a caller uses them: text, URLs, files, database and served pages.</summary>
Public Class HelperTests

    ''' <summary>
    ''' Link-search queries are this prefix, the domain and "&amp;num=100". Served pages are stored
    ''' under a file name made from the exact URL, so a test's URL must match the helper's request
    ''' character for character.
    ''' </summary>
    Private Const strLinkSearchUrl As String = "http://www.google.com/search?hl=en&q=link:"

    ''' <summary>
    ''' Reads back what a helper wrote. It opens its own connection, takes the first field of the
    ''' first row, or Nothing when the query yields no rows, and closes the connection before
    ''' returning the value.
    ''' </summary>
    Private Shared Function Scalar(ByVal strCon As String, ByVal strSql As String) As Object
        Dim con As New ADODB.Connection
        con.Open(strCon)
        Dim rs As ADODB.Recordset = con.Execute(strSql)
        Dim objValue As Object = If(rs.EOF, Nothing, rs.Fields(0).Value)
        con.Close()
        Return objValue
    End Function

    ''' <summary>
    ''' Seeds rows straight into the database, so that a helper meets data it did not write itself.
    ''' </summary>
    Private Shared Sub Exec(ByVal strCon As String, ByVal strSql As String)
        Dim con As New ADODB.Connection
        con.Open(strCon)
        con.Execute(strSql)
        con.Close()
    End Sub

    ' L2
    <Fact>
    Public Sub ComputeTimeSpellsOutDaysHoursMinutesSeconds()
        ' 2 days, 3 hours, 4 minutes and 5 seconds make 183845 seconds, and each unit above one
        ' takes its plural.
        Assert.Equal("2 days 3 hours 4 minutes 5 seconds.", ComputeTime(2 * 86400 + 3 * 3600 + 4 * 60 + 5))
        ' 90061 is 86400 + 3600 + 60 + 1, so day, hour and minute go singular, yet the seconds
        ' word stays plural.
        Assert.Equal("1 day 1 hour 1 minute 1 seconds.", ComputeTime(90061))
        ' The sign is dropped: 3725 is 3600 + 120 + 5, and a day count of zero leaves the days
        ' out.
        Assert.Equal("1 hour 2 minutes 5 seconds.", ComputeTime(-3725))
        ' Under a minute, only the seconds are spelled out.
        Assert.Equal("59 seconds.", ComputeTime(59))
    End Sub

    ' L3
    <Fact>
    Public Sub TextValuesAreReadAndCleaned()
        ' Month names match in any case, by short or full name, after trimming.
        Assert.Equal(1S, GetMonthNum("jan"))
        Assert.Equal(9S, GetMonthNum(" September "))
        Assert.Equal(5S, GetMonthNum("MAY"))
        ' An unknown name gives 0.
        Assert.Equal(0S, GetMonthNum("Smarch"))

        ' The leading number is read with its thousands comma dropped and the trailing words
        ' ignored.
        Assert.Equal(1234.0, GetValue("1,234 pages"))
        ' Words before the number are skipped.
        Assert.Equal(3.5, GetValue("about 3.5"))
        ' With the second argument True, a K suffix multiplies by 1000; without it the K is
        ' ignored.
        Assert.Equal(12000.0, GetValue("12K", True))
        Assert.Equal(12.0, GetValue("12K"))
        ' Text with no digits gives 0.
        Assert.Equal(0.0, GetValue("none"))

        ' The text is cut at the first Chr(0) and then trimmed, unless False keeps its spaces.
        Assert.Equal("abc", TrimNulls(" abc " & Chr(0) & "junk"))
        Assert.Equal(" abc ", TrimNulls(" abc " & Chr(0), False))
        ' An empty text stays empty.
        Assert.Equal("", TrimNulls(""))

        ' Positions are 1-based: the last slash of "a/b/c" is the fourth character. No match gives
        ' 0, while a one-character text gives -1.
        Assert.Equal(4L, FindLast("a/b/c", "/"))
        Assert.Equal(0L, FindLast("abc", "/"))
        Assert.Equal(-1L, FindLast("a", "/"))
        ' The compare method is passed through as the third argument.
        Assert.Equal(4L, FindLast("xAxa", "a", CompareMethod.Text))

        ' Each of . , ; ! / \ - becomes the replacement, which is a space by default.
        Assert.Equal("a b c d e f g h", ReplaceForSplit("a.b,c;d!e/f\g-h"))
        Assert.Equal("a.b.c", ReplaceForSplit("a.b,c", "."))
        ' A run of spaces collapses to one.
        Assert.Equal("one two", ReplaceForSplit("one   two"))

        ' Tabs, line breaks and nulls are removed outright, not turned into spaces.
        Assert.Equal("abc", RemoveOtherChars("a" & vbTab & "b" & vbCrLf & "c" & Chr(0)))
    End Sub

    ' L4
    <Fact>
    Public Sub HtmlAndKeywordsAreCleaned()
        ' Brackets, parentheses and the question mark are removed, and the result is trimmed.
        Assert.Equal("blue shoes", FixKeyword("(blue) [shoes]?"))
        ' "&amp;" is dropped whole, joining the words around it.
        Assert.Equal("shoesboots", FixKeyword("shoes&amp;boots"))
        ' A %xx escape turns into a space rather than its character, so %41 gives a space.
        Assert.Equal("a b", FixKeyword("a%41b"))
        Assert.Equal("red shoes", FixKeyword("red%20shoes"))
        ' An empty keyword gives Nothing, not an empty string.
        Assert.Null(FixKeyword(""))

        Assert.Equal("Hello World", RemoveHtml("<p>Hello <b>World</b></p>"))
        ' Encoded tags are decoded first and then stripped like real ones.
        Assert.Equal("bold text", RemoveHtml("&lt;b&gt;bold&lt;/b&gt; text"))
        ' A lone > with no opening < is left alone.
        Assert.Equal("a > b", RemoveHtml("a > b"))

        Dim strData As String = "Tom &AMP; Jerry&nbsp;&copy;%20&quot;x&quot; &lt;3"
        ' The string is changed in place: the entity is matched in any case, and &nbsp; and %20
        ' each become one space.
        ReplaceHtmlCodes(strData)
        Assert.Equal("Tom & Jerry © ""x"" <3", strData)

        Dim strLink As String = "<a  href = 'x.html'" & vbTab & "  title= 'X'>"
        ' Spaces around = and runs of whitespace, tab included, shrink to the tight form, while
        ' the argument itself is left as it was.
        Assert.Equal("<a href='x.html' title='X'>", RemoveLinkWhiteSpaces(strLink))
        Assert.Equal("<a  href = 'x.html'  title= 'X'>", strLink)

        strLink = "<a href=""x.html"" onmousedown=""track()"" onmouseover='hi()' onmouseout='bye()' onmouseup=""up()"">Go</a>"
        ' Every onmouse attribute goes, in double or single quotes, together with its leading
        ' space, and the string is changed in place.
        RemoveExcessiveHrefCodes(strLink)
        Assert.Equal("<a href=""x.html"">Go</a>", strLink)
    End Sub

    ' L5
    <Fact>
    Public Sub UrlsAndTagsAreParsed()
        ' Only scheme and host are kept, so a URL with no path comes back whole.
        Assert.Equal("http://www.example.com", ParseDomain("http://www.example.com/dir/page.html"))
        Assert.Equal("http://www.example.com", ParseDomain("http://www.example.com"))
        ' The https scheme is kept as given.
        Assert.Equal("https://www.example.com", ParseDomain("https://www.example.com/dir/page.html"))

        ' Hosts compare in any case, and the path on either side is ignored.
        Assert.True(InDomain("http://WWW.example.com/a.html", "http://www.example.com/b/c.html"))
        Assert.False(InDomain("http://www.other.com/a.html", "http://www.example.com"))
        ' An empty URL is never in the domain.
        Assert.False(InDomain("", "http://www.example.com"))

        Assert.True(IsSite("http://www.example.com/a.html", "http://www.example.com"))
        Assert.True(IsSite("http://www.EXAMPLE.com", "http://www.example.com/x/y.html"))
        ' A host that merely begins with the site's host counts as another site.
        Assert.False(IsSite("http://www.example.com.evil.org/a.html", "http://www.example.com"))
        Assert.False(IsSite("", "http://www.example.com"))

        ' The last segment after \ or / is cut along with its separator.
        Assert.Equal("C:\dir", RemoveFilename("C:\dir\file.txt"))
        Assert.Equal("http://www.example.com/dir", RemoveFilename("http://www.example.com/dir/page.html"))
        ' A path whose only separator is its first character is returned unchanged.
        Assert.Equal("/page.html", RemoveFilename("/page.html"))

        Dim strTag As String = "", strUrl As String = "", strTitle As String = ""
        ' The outputs are ByRef: the link text, the href and a raw title fragment that keeps its
        ' leading space and opening quote. Spaces around = are tolerated.
        SplitUrl("<a  href = ""http://www.example.com/p.html"" title=""Page"">The Page</a>", strTag, strUrl, strTitle)
        Assert.Equal("The Page", strTag)
        Assert.Equal("http://www.example.com/p.html", strUrl)
        Assert.Equal(" title=""Page", strTitle)
        ' Each call overwrites all three outputs. An image inside the link adds its alt and src to
        ' the text as bracketed notes, and a link with no title leaves an empty one.
        SplitUrl("<a href='/logo.html'><img src='logo.gif' alt='Logo'></a>", strTag, strUrl, strTitle)
        Assert.Equal("/logo.html", strUrl)
        Assert.Equal("<img src='logo.gif' alt='Logo'> [IMG: alt='Logo'] [IMG: src='logo.gif']", strTag)
        Assert.Equal("", strTitle)
        ' An unquoted href ends at the closing >.
        SplitUrl("<a href=http://z.net/r>R</a>", strTag, strUrl, strTitle)
        Assert.Equal("http://z.net/r", strUrl)

        Dim strName As String = "", strValue As String = ""
        ' The line break and the tab in the content each become single spaces, and the trailing
        ' one is trimmed.
        SplitMetaTag("<meta name=""description"" content=""Blue" & vbCrLf & "shoes" & vbTab & """", strName, strValue)
        Assert.Equal("description", strName)
        Assert.Equal("Blue shoes", strValue)
        SplitMetaTag("<meta name='keywords' content='shoes, boots'", strName, strValue)
        Assert.Equal("keywords", strName)
        Assert.Equal("shoes, boots", strValue)
        ' Unquoted values at the end of the chunk (GetPageDescription passes it without ">").
        SplitMetaTag("<meta name=description content=Shoes", strName, strValue)
        Assert.Equal("Shoes", strValue)
        ' Attribute order does not matter.
        SplitMetaTag("<meta content=Shoes name=description", strName, strValue)
        Assert.Equal("description", strName)
        ' An http-equiv value is taken as the name.
        SplitMetaTag("<meta http-equiv=""refresh"" content=""5""", strName, strValue)
        Assert.Equal("refresh", strName)
    End Sub

    ' L6
    <Fact>
    Public Sub DirectoriesAndFilesAreFound()
        ' A fresh folder named by a GUID keeps runs apart.
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "helpertests-" & Guid.NewGuid().ToString("N"))
        Dim strFile As String = IO.Path.Combine(strDir, "data.txt")
        Dim strEmpty As String = IO.Path.Combine(strDir, "empty.txt")
        IO.Directory.CreateDirectory(strDir)
        IO.File.WriteAllText(strFile, "data")
        IO.File.WriteAllText(strEmpty, "")

        Assert.True(IsDirectory(strDir))
        Assert.False(IsDirectory(IO.Path.Combine(strDir, "nothere")))
        Assert.True(FileExists(strFile))
        ' A zero-length file does not count as existing.
        Assert.False(FileExists(strEmpty))
        Assert.False(FileExists(IO.Path.Combine(strDir, "nothere.txt")))
        IO.Directory.Delete(strDir, True)
    End Sub

    ' L7
    <Fact>
    Public Sub ListItemBecomesATabbedLine()
        Dim lviItem As New ListViewItem("http://www.example.com")
        lviItem.SubItems.Add("12")
        lviItem.SubItems.Add("Example")
        ' The item text and its subitems are joined by tabs and end in vbNewLine, so a lone item
        ' has no tab.
        Assert.Equal("http://www.example.com" & vbTab & "12" & vbTab & "Example" & vbNewLine, ListItemToTabString(lviItem))
        Assert.Equal("alone" & vbNewLine, ListItemToTabString(New ListViewItem("alone")))
    End Sub

    ' L10
    <Fact>
    Public Sub UrlIdIsFoundByDomain()
        Dim strCon As String = NewDatabase()
        ' An empty table gives -1.
        Assert.Equal(-1L, GetUrlID("http://www.l10.example/page.html", strCon))
        ' A row for another domain is inserted first, so the match cannot simply be the first row.
        Exec(strCon, "insert into urls(url) values('http://www.other10.example')")
        Exec(strCon, "insert into urls(url) values('http://www.l10.example')")
        Dim lngId As Long = CLng(Scalar(strCon, "select urlid from urls where url='http://www.l10.example'"))
        ' The URL is reduced to its domain and matched in any case.
        Assert.Equal(lngId, GetUrlID("http://www.L10.example/page.html", strCon))
        Assert.Equal(lngId, GetUrlID("http://www.l10.example", strCon))
    End Sub

    ' L11
    <Fact>
    Public Sub LinkDataAndLinkCountsComeFromTheServedPage()
        Dim strPage As String = "http://www.l11.example/index.html"
        ServePage(strPage, "<html><body><p>See <a href=""http://www.target11.example/"" title=""Target"">Target Site</a>" &
                  " <a href=/about>About</a> <a href='http://www.l11.example/contact.html'>Contact</a>" &
                  " <a href=""http://www.other11.example/x"">Other</a></p></body></html>")
        Dim strText As String = "", strTitle As String = ""

        ' The anchor whose href equals the target gives its text and its raw title fragment, split
        ' the way SplitUrl splits them.
        GetLinkData("http://www.target11.example/", strPage, strText, strTitle)
        Assert.Equal("Target Site", strText)
        Assert.Equal(" title=""Target", strTitle)
        ' A link missing from the page gives marker text in both outputs.
        GetLinkData("http://www.missing11.example/", strPage, strText, strTitle)
        Assert.Equal("{Not Found!!}", strText)
        Assert.StartsWith("{Not Found!!", strTitle)

        ' Both counts start at -5, which shows that the helper overwrites them.
        Dim lngInternal As Integer = -5, lngExternal As Integer = -5
        ' Two links are internal, the relative one and the one on the page's own host, and the two
        ' to other hosts are external.
        GetPageUrlCount(strPage, NewDatabase(), lngInternal, lngExternal)
        Assert.Equal(2, lngInternal)
        Assert.Equal(2, lngExternal)
    End Sub

    ' L12
    <Fact>
    Public Sub ArraysBecomeHtmlTableRows()
        ' The empty entry is skipped, so red and blue share the first row, and green stands alone
        ' in a last row that is not padded.
        Dim strWords() As String = {"red", "", "blue", "green"}
        ' Cell width is 100 divided by the column count, shown with one decimal. Each row opens
        ' with vbNewLine, each cell starts with a tab, and the table ends at its last </tr> with
        ' no newline.
        Assert.Equal(vbNewLine & "<tr valign='top'>" &
                     vbTab & "<td width='50.0%'>red<br></td>" & vbNewLine &
                     vbTab & "<td width='50.0%'>blue<br></td>" & vbNewLine & "</tr>" & vbNewLine & "<tr valign='top'>" &
                     vbTab & "<td width='50.0%'>green<br></td>" & vbNewLine & "</tr>", ConvertArrayToHtmlTable(strWords, 2))

        ServePage("http://www.l12.example/a.html", "<html><head><title>Page A & Co</title><meta name=""description"" content=""All about A""></head></html>")
        ServePage("http://www.l12.example/b.html", "<html><head><title>Page B</title></head></html>")
        ' The entry lacking its first h is repaired and fetched, the search-engine URL is left
        ' out, and the empty entry is skipped.
        Dim strUrls() As String = {"http://www.l12.example/a.html", "ttp://www.l12.example/b.html", "http://www.google.com/x", ""}
        ' With the last argument True, each URL is fetched, and its cell shows the page title
        ' bolded, escaped and linked to the URL, with the description in italics.
        Dim strTable As String = ConvertArrayToHtmlTable(strUrls, 4, "", True)
        Assert.Contains(vbTab & "<td width='25.0%'><a href=""http://www.l12.example/a.html""><strong>Page A &amp; Co</strong></a><br><i>All about A</i><br>&nbsp;</td>" & vbNewLine, strTable)
        ' A page without a description still gets an empty italic element.
        Assert.Contains("<a href=""http://www.l12.example/b.html""><strong>Page B</strong></a><br><i></i>", strTable)
        Assert.DoesNotContain("google.com", strTable)
        Assert.EndsWith("</td>" & vbNewLine & "</tr>", strTable)
    End Sub

    ' L13
    <Fact>
    Public Sub PageCountAndCachedLinkCount()
        ' The count is the bold number after " of about ", with its comma removed. The page URL is
        ' reduced to its domain before the site: query.
        ServePage("http://www.google.com/search?hl=en&ie=UTF-8&nocalc=1&q=site:http://www.l13.example", "Results <b>1</b> - <b>10</b> of about <b>1,230</b> from site.")
        Assert.Equal(1230.0, GetGooglePageCount("http://www.l13.example/page.html"))
        ' An exact count, preceded only by " of ", is read too.
        ServePage("http://www.google.com/search?hl=en&ie=UTF-8&nocalc=1&q=site:http://www.exact13.example", "Results <b>1</b> - <b>7</b> of <b>7</b> from site.")
        Assert.Equal(7.0, GetGooglePageCount("http://www.exact13.example/"))

        Dim strCon As String = NewDatabase()
        Dim strSearch As String = strLinkSearchUrl & "http://www.l13.example&num=100"
        ServePage(strSearch, "Results <b>1</b> - <b>100</b> of about <b>2,500</b> linking to it.")
        ' The first call fetches the count and stores it in numlinks of the domain's row.
        Assert.Equal(2500L, GetLinkCount("http://www.l13.example/index.html", strCon))
        Assert.Equal(2500L, CLng(Scalar(strCon, "select numlinks from urls where url='http://www.l13.example'")))
        ' Within five days the count comes from the database, not the page.
        ServePage(strSearch, "Results <b>1</b> - <b>7</b> of about <b>7</b> linking to it.")
        Assert.Equal(2500L, GetLinkCount("http://www.l13.example/", strCon))
        ' With the results page gone, the count can only come from the row.
        IO.File.Delete(IO.Path.Combine(strPages, web.WebStandIn.PageFileName(strSearch)))
        Assert.Equal(2500L, GetLinkCount("http://www.l13.example", strCon))

        ' An old row is counted again: numlinks is updated and lastparsed written as a date.
        Exec(strCon, "insert into urls(url, numlinks, lastparsed) values('http://www.old13.example', 5, '2000-01-01 00:00:00')")
        ServePage(strLinkSearchUrl & "http://www.old13.example&num=100", "Results <b>1</b> - <b>10</b> of about <b>42</b> linking to it.")
        ' The row is found by domain and updated in place: numlinks takes the new count,
        ' lastparsed becomes now, and no second row appears.
        Assert.Equal(42L, GetLinkCount("http://www.old13.example/a.html", strCon))
        Assert.Equal(42L, CLng(Scalar(strCon, "select numlinks from urls where url='http://www.old13.example'")))
        Dim dtParsed As Date = CDate(Scalar(strCon, "select lastparsed from urls where url='http://www.old13.example'"))
        Assert.True(Math.Abs((Now - dtParsed).TotalMinutes) < 1, "lastparsed " & dtParsed)
        Assert.Equal(1L, CLng(Scalar(strCon, "select count(*) from urls where url='http://www.old13.example'")))

        ' An exact count, with no " of about ".
        ServePage(strLinkSearchUrl & "http://www.exact13.example&num=100", "Results <b>1</b> - <b>7</b> of <b>7</b> linking to it.")
        Assert.Equal(7L, GetLinkCount("http://www.exact13.example", strCon))
        Assert.Equal(7L, CLng(Scalar(strCon, "select numlinks from urls where url='http://www.exact13.example'")))
    End Sub

    ' L14
    <Fact>
    Public Sub RankingDetailsAndBacklinksSortTheResults()
        Dim strCon As String = NewDatabase()
        Dim strUrl As String = "http://www.l14.example"
        ' Hosts listed in searchengines count as directories.
        Exec(strCon, "insert into searchengines(domain) values('dir14.example')")
        ' This count page and the results pages for start=0 and start=100 are the pages served for
        ' this URL.
        ServePage(strLinkSearchUrl & strUrl & "&num=100", "Results <b>1</b> - <b>4</b> of about <b>4</b> linking to it.")
        ' On the first results page, a link before "Google Images", a cached-copy link and a link
        ' past the form sit beside an own-host, an other-host and a directory link.
        ServePage(strLinkSearchUrl & strUrl & "&num=100&start=0", "<a href=/nav.html>Nav</a> Google Images" &
                  " <a href=""http://www.l14.example/two.html"">Own</a> <a href=""http://www.ext14.example/"">Ext</a>" &
                  " <a href=""/search?q=cache:x"">Cached</a> <a href=""http://www.dir14.example/Top/"">Dir</a>" &
                  " <img src=/nav_next.gif> <form action=/search> <a href=""http://www.after14.example/"">After</a>")
        ServePage(strLinkSearchUrl & strUrl & "&num=100&start=100", "Google Images <a href=""http://www.ext14b.example/"">Ext</a> <form action=/search>")
        Dim lngInternal, lngExternal, lngDirs As Long
        GetRankingDetails(strUrl, strCon, lngInternal, lngExternal, lngDirs)
        ' The three counts are compared at once as arrays.
        Assert.Equal({1L, 2L, 1L}, {lngInternal, lngExternal, lngDirs})
        ' The external count is also stored in backlinks.
        Assert.Equal(2L, CLng(Scalar(strCon, "select externallinks from backlinks")))

        strUrl = "http://www.l14b.example"
        Exec(strCon, "insert into searchengines(domain) values('dir14b.example')")
        ' Backlinks use a longer query string than the count, so this page is served under that
        ' exact URL.
        ServePage("http://www.google.com/search?hl=en&lr=&num=100&safe=off&filter=0&q=link:" & strUrl & "&num=100&start=0",
                  "Google Images <a href=""http://www.l14b.example/a.html"">Own</a> <a href=""http://www.ext14b.example/p.html"">Ext</a>" &
                  " <a href=""http://www.dir14b.example/Top/"">Dir</a> <form action=/search>")
        Dim strInternal(0), strExternal(0), strDirs(0) As String
        ' The arrays are passed ByRef and refilled, with each link reduced to scheme and host.
        GetBacklinks(strUrl, strCon, strInternal, strExternal, strDirs)
        Assert.Equal("http://www.l14b.example", strInternal(0))
        Assert.Equal("http://www.ext14b.example", strExternal(0))
        Assert.Equal("http://www.dir14b.example", strDirs(0))
        ' Only one slot of the external array holds a link.
        Assert.Equal(1, strExternal.Count(Function(s) s <> ""))

        ' A results page without "Google Images" is parsed whole.
        strUrl = "http://www.l14c.example"
        ServePage("http://www.google.com/search?hl=en&lr=&num=100&safe=off&filter=0&q=link:" & strUrl & "&num=100&start=0", "<a href=""http://www.ext14c.example/"">Ext</a>")
        WithoutPrompt(Sub() GetBacklinks(strUrl, strCon, strInternal, strExternal, strDirs))
        Assert.Equal("http://www.ext14c.example", strExternal(0))
    End Sub

    ' L15
    <Fact>
    Public Sub PageRankFromReportAndDirectory()
        Dim strCon As String = NewDatabase()
        ' The rank is the bold number after "PageRank" on the report page.
        ServePage("http://www.freelance-help.com/google-ranking-report/google.php?addr=http://www.l15.example", "<p>http://www.l15.example has Google PageRank <b>6</b> out of 10</p>")
        Assert.Equal(6, GetGooglePR("http://www.l15.example", strCon))
        ' The new rank is stored in prs.
        Assert.Equal(6L, CLng(Scalar(strCon, "select pr from prs")))
        ' A stored rank (older than five seconds) is used without asking the report page.
        Exec(strCon, "insert into urls(url) values('http://www.old15.example')")
        ' The old rank is tied to its URL row through urlid.
        Exec(strCon, "insert into prs(urlid, pr, dateupdated) select urlid, 4, '2000-01-01 00:00:00' from urls where url='http://www.old15.example'")
        Assert.Equal(4, GetGooglePR("http://www.old15.example", strCon))

        Dim strCategory As String = "http://directory.google.com/Top/Shopping/Shoes/"
        ' The directory search page carries a category link, and the category page lists the site.
        ServePage("http://www.google.com/search?num=1&hl=en&lr=&safe=off&cat=gwd%2FTop&q=http://www.l15d.example",
                  "<p>Shoes for all</p> Category: <a href=" & strCategory & ">Shopping &gt; Shoes</a>")
        ServePage(strCategory, "<html>" & New String("x"c, 400) & "<a href=/dirhelp.html#pagerank><img src=/img/pos.gif width=32 height=4>" &
                  "<img src=/img/neg.gif width=8 height=4></a> <a href=""http://www.l15d.example/"">L15D Shoes</a></html>")
        ' The rank read through the category page comes back as a Short and is stored along with
        ' the category path.
        Assert.Equal(8S, GetGooglePr_Domain("http://www.l15d.example/", strCon))
        Assert.Equal(strCategory, Scalar(strCon, "select directorypath from urls where url='http://www.l15d.example'"))
        Assert.Equal(8L, CLng(Scalar(strCon, "select pr from prs inner join urls on urls.urlid=prs.urlid where url='http://www.l15d.example'")))
    End Sub

    ' L16
    <Fact>
    Public Sub AlexaRankComesFromTheTrafficPage()
        ServePage("http://www.alexa.com/data/details/traffic_details?q=&url=http://www.l16.example",
                  "<table><tr><td>Traffic rank for l16.example: <b>12,345</b></td><td>more</td></tr></table>")
        ' The rank is the bold number after the "Traffic rank for" label, with its comma removed,
        ' and the page URL is reduced to its domain first.
        Assert.Equal(12345L, GetAlexaRank("http://www.l16.example/page.html"))
    End Sub

    ' L17
    <Fact>
    Public Sub OvertureSuggestionsBecomeKeywords()
        ' The suggestion page holds a help link, a relative suggestion link and an absolute one
        ' with MKT in capitals.
        ServePage("http://inventory.overture.com/d/searchinventory/suggestion/?mkt=us&lang=en_US&term=blue%20shoes",
                  "<a href=""/help.html"">Help</a><a href=""/d/searchinventory/suggestion/?term=blue%20shoes&mkt=us&lang=en_US"">blue shoes</a>" &
                  "<a href=""http://inventory.overture.com/d/searchinventory/suggestion/?term=cheap%20blue%20shoes&MKT=us"">cheap</a>")
        Dim strKeywords() As String = Nothing
        ' A link that is no suggestion leaves its slot unset.
        WithoutPrompt(Sub() GetOvertureRelatedKeywords("blue shoes", strKeywords))
        Assert.Equal({Nothing, "blue shoes", "cheap blue shoes"}, strKeywords)
        ' With no suggestion page served for this keyword, the array becomes one empty string.
        GetOvertureRelatedKeywords("no such keyword", strKeywords)
        Assert.Equal({""}, strKeywords)
    End Sub

    ' Branches: the wording of search pages without a count, and pages without a label.
    <Fact>
    Public Sub SearchPagesWithoutACount()
        Dim strCon As String = NewDatabase()
        ServePage(strLinkSearchUrl & "http://www.none.example&num=100", "Sorry.<br>No pages were found containing <b>link:none</b>.")
        ' The no-results wording gives 0.
        Assert.Equal(0L, GetLinkCount("http://www.none.example", strCon))
        ServePage(strLinkSearchUrl & "http://www.one.example&num=100", "Showing web page information for <b>one.example</b>")
        ' The single-page wording gives 1.
        Assert.Equal(1L, GetLinkCount("http://www.one.example", strCon))
        ServePage(strLinkSearchUrl & "http://www.err.example&num=100", "<H1>Server Error</H1>")
        ' A server error page gives -1.
        Assert.Equal(-1L, GetLinkCount("http://www.err.example", strCon))
        ' A stored -1 is never taken from the cache.
        ServePage(strLinkSearchUrl & "http://www.err.example&num=100", "Results <b>1</b> - <b>3</b> of about <b>3</b>")
        Assert.Equal(3L, GetLinkCount("http://www.err.example", strCon))
        ' A URL on the search engine's own host gives -1.
        Assert.Equal(-1L, GetLinkCount("http://www.google.com/about", strCon))
        ' Fetching the errored domain again updates its row rather than adding one.
        Assert.Equal(1L, CLng(Scalar(strCon, "select count(*) from urls where url='http://www.err.example'")))
    End Sub

    <Fact>
    Public Sub PagesWithoutTheirLabelGiveMinusOne()
        Dim strCon As String = NewDatabase()
        ServePage("http://www.alexa.com/data/details/traffic_details?q=&url=http://www.nolabel.example", "<p>No data</p>")
        ' With no label on the page, each helper gives -1.
        Assert.Equal(-1L, GetAlexaRank("http://www.nolabel.example"))
        ServePage("http://www.freelance-help.com/google-ranking-report/google.php?addr=http://www.nolabel.example", "<p>Not ranked</p>")
        Assert.Equal(-1, GetGooglePR("http://www.nolabel.example", strCon))
        ' A missing rank writes nothing to prs.
        Assert.Null(Scalar(strCon, "select pr from prs"))
        ServePage("http://www.google.com/search?num=1&hl=en&lr=&safe=off&cat=gwd%2FTop&q=http://www.nolabel.example", "<p>No category</p>")
        Assert.Equal(-1S, GetGooglePr_Domain("http://www.nolabel.example", strCon))
    End Sub

End Class
