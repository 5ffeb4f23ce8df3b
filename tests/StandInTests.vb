Imports ImageMentorLicensing

''' <summary>The database, web, report and volume stand-ins, as the helpers reach them.</summary>
Public Class StandInTests

    <Fact>
    Public Sub DriveSerialNumberIsTheRootFileSystemId()
        ' stat prints the id of the root file system in hexadecimal.
        Dim psiStat As New ProcessStartInfo("stat", "-f -c %i /") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim strId As String = Process.Start(psiStat).StandardOutput.ReadToEnd().Trim()
        ' stat prints the two words of the id high word first; the serial is the first word.
        Dim lngExpected As Long = Convert.ToUInt64(strId, 16) >> 32

        ' The id must be non-zero, so that a lookup returning zero cannot pass.
        Assert.NotEqual(0L, lngExpected)
        ' The drive letter alone, with a colon or with a backslash all give the same serial.
        Assert.Equal(lngExpected, DriveSerialNumber("C"))
        Assert.Equal(lngExpected, DriveSerialNumber("C:"))
        Assert.Equal(lngExpected, DriveSerialNumber("C:\"))
    End Sub

    <Fact>
    Public Sub StopListAndSearchEnginesLiveInTheDatabase()
        Dim strCon As String = NewDatabase()
        ' The apostrophe is stored and matched back, and the lookup ignores case.
        AddToStopList("don't", strCon)
        Assert.True(IsInStopList("DON'T", strCon))
        Assert.False(IsInStopList("do", strCon))
        ' A # inside a quoted value is no Jet date.
        AddToStopList("#5/6#", strCon)
        Assert.True(IsInStopList("#5/6#", strCon))

        Dim con As New ADODB.Connection
        con.Open(strCon)
        ' Seeds a search engine straight into the table.
        con.Execute("insert into searchengines(domain) values('dmoz.org')")
        con.Close()
        ' The domain matches in any case, with www before it and a path after it.
        Assert.True(IsSearchEngineUrl("http://www.DMOZ.org/Computers", strCon))
        Assert.False(IsSearchEngineUrl("http://www.example.com", strCon))
    End Sub

    <Fact>
    Public Sub PageTitleAndDescriptionComeFromTheServedPage()
        ServePage("http://www.example.com/a.html", "<html><head><title>Example Page</title><meta name=""description"" content=""About things""></head></html>")
        ' The title and the description both come from the served page.
        Assert.Equal("Example Page", GetPageTitle("http://www.example.com/a.html"))
        Assert.Equal("About things", GetPageDescription("http://www.example.com/a.html"))
        ' A page that is not there gives the URL back as its title.
        Assert.Equal("http://www.example.com/none.html", GetPageTitle("http://www.example.com/none.html"))
    End Sub

    <Fact>
    Public Sub AFailingHelperSubmitsItsReportWhenAsked()
        ' The web is started first, so that the helpers' reports reach the reports file.
        StartWeb()
        UiDriver.OnUiThread(Sub()
                                Dim ui As New UiDriver
                                Dim strName As String = "", strValue As String = ""
                                ' Queues answers for two windows: Yes on the error prompt, then OK
                                ' on the message that follows.
                                ui.ThenClick("Yes").ThenClick("OK")
                                ' The unclosed quote makes the helper fail and raise its prompt.
                                SplitMetaTag("<meta name=""description content=x", strName, strValue)
                                ' Messages(1) holds the text of the second box answered.
                                Assert.Equal("Submission was successful.", ui.Messages(1))
                                ui.ThenClick("Yes").ThenClick("OK")
                                ' Against this database the lookup fails and reports, then gives
                                ' False.
                                Assert.False(IsSearchEngineUrl("http://www.example.com", "Data Source=" & IO.Path.Combine(strWork, "empty.db")))
                            End Sub)
        ' The reports file names each helper that failed.
        Assert.Contains("SplitMetaTag", IO.File.ReadAllText(strReports))
        Assert.Contains("IsSearchEngineUrl", IO.File.ReadAllText(strReports))

        ' With no report address set (a program whose .config has none) the report fails.
        Dim adsSetup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = IO.Path.Combine(strWork, "none.config")}
        ' A configuration with no settings leaves the report address unset.
        IO.File.WriteAllText(adsSetup.ConfigurationFile, "<configuration/>")
        Dim adNoAddress As AppDomain = AppDomain.CreateDomain("NoReportAddress", Nothing, adsSetup)
        ' The callback runs inside that domain, on the window thread.
        UiDriver.OnUiThread(Sub() adNoAddress.DoCallBack(AddressOf SubmitWithNoAddress))
        ' The answer comes back through the domain's data slot.
        Assert.Equal("Submission failed.", adNoAddress.GetData("Answer"))
        AppDomain.Unload(adNoAddress)
    End Sub

    ''' <summary>
    ''' Runs inside the other domain, so it builds its own UiDriver and hands the message back with
    ''' SetData rather than through a shared variable.
    ''' </summary>
    Private Shared Sub SubmitWithNoAddress()
        Dim ui As New UiDriver
        Dim strName As String = "", strValue As String = ""
        ui.ThenClick("Yes").ThenClick("OK")
        SplitMetaTag("<meta name=""description content=x", strName, strValue)
        AppDomain.CurrentDomain.SetData("Answer", ui.Messages(1))
    End Sub

End Class
