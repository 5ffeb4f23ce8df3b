Imports ImageMentorLicensing

' The library's helpers as a caller uses them.
' Run: mono HelpersExample.exe PAGE_URL DATABASE_FILE (a database made from helpers.sql)
Module Module1

    Sub Main(ByVal args() As String)
        Dim strUrl As String = args(0)
        Dim strCon As String = "Data Source=" & args(1)
        Dim lngInternal, lngExternal As Integer

        Console.WriteLine("Title:          " & GetPageTitle(strUrl))
        Console.WriteLine("Description:    " & GetPageDescription(strUrl))

        GetPageUrlCount(strUrl, strCon, lngInternal, lngExternal)
        Console.WriteLine("Internal links: " & lngInternal)
        Console.WriteLine("External links: " & lngExternal)

        Console.WriteLine("Link count:     " & GetLinkCount(strUrl, strCon))
        Console.WriteLine("Page rank:      " & GetGooglePR(strUrl, strCon))
    End Sub

End Module
