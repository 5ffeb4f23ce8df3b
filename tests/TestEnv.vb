Imports System.Configuration
Imports System.IO
Imports System.Net

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests run on: the web stand-in (stubs/web) serving page files of a temporary folder,
''' reached through the proxy setting; databases made from the library's schema file; settings.
''' </summary>
Friend Module TestEnv

    Friend ReadOnly strWork As String = Path.Combine(Path.GetTempPath(), "security-tests-" & Process.GetCurrentProcess().Id)
    Friend ReadOnly strPages As String = Path.Combine(strWork, "pages")
    Friend ReadOnly strReports As String = Path.Combine(strWork, "reports.txt")
    Private bWebStarted As Boolean = False

    ''' <summary>Starts the stand-in once, on the port of the settings, and points the proxy at it.</summary>
    Friend Sub StartWeb()
        If bWebStarted Then Exit Sub
        Dim lngPort As Integer = New Uri(ConfigurationManager.AppSettings("ErrorReportUrl")).Port
        Directory.CreateDirectory(strPages)
        web.WebStandIn.Start(lngPort, strPages, strReports)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & lngPort)
        bWebStarted = True
    End Sub

    Friend Sub ServePage(ByVal strUrl As String, ByVal strHtml As String)
        StartWeb()
        File.WriteAllText(Path.Combine(strPages, web.WebStandIn.PageFileName(strUrl)), strHtml)
    End Sub

    ''' <summary>Runs a helper that must end without its error prompt, which would wait for an answer.</summary>
    Friend Sub WithoutPrompt(ByVal aWork As Action)
        Assert.True(Threading.Tasks.Task.Run(aWork).Wait(60000), "The helper stopped at its error prompt.")
    End Sub

    ''' <summary>A new database made from the library's schema file; returns its connection string.</summary>
    Friend Function NewDatabase() As String
        Dim strDb As String = Path.Combine(strWork, Guid.NewGuid().ToString("N") & ".db")
        Dim strSql As String
        Directory.CreateDirectory(strWork)
        Dim con As New ADODB.Connection
        con.Open("Data Source=" & strDb)
        For Each strSql In File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "helpers.sql")).Split(";"c)
            If strSql.Replace("--", "").Trim() <> "" AndAlso strSql.Contains("create") Then con.Execute(strSql)
        Next
        con.Close()
        Return "Data Source=" & strDb
    End Function

End Module
