' Shared helpers for web-page analysis: text cleanup (entity decoding, tag stripping, keyword,
' meta-tag and anchor parsing) plus site metrics scraped from search-result and ranking pages. The
' network functions fetch HTML through clsUrlParser, find fixed text markers in it, and turn the
' text near them into numbers with GetValue. Results are cached in an ADODB database: a url's row
' in urls is looked up or inserted first, and counts, ranks and directory paths are stored against
' its urlid. Each database call opens and closes its own connection from the passed string, and
' most network functions trap errors, offer a report through DebugHelpers.SubmitError, then return
' a fallback value.
Imports ADODB


Public Module modHelpers

    ''' <summary>
    ''' Win32 volume query in its ANSI form. DriveSerialNumber reads only the serial-number output;
    ''' the two string buffers it passes receive the volume label and file-system name, and the
    ''' sizes passed with them tell the API how much it may write.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib _
                                                   "kernel32.dll" Alias _
                                    "GetVolumeInformationA" (ByVal lpRootPathName As _
                                    String, ByVal lpVolumeNameBuffer As String, ByVal _
                                    nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As _
                                    UInteger, ByRef lpMaximumComponentLength As Integer, _
                                    ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer _
                                    As String, ByVal nFileSystemNameSize As Integer) As Integer

    ''' <summary>
    ''' Returns the serial number of the volume whose root is given. The drive text is first
    ''' normalized to a root path, then the serial comes back through the ByRef argument sn, which
    ''' is returned directly.
    ''' </summary>
    Public Function DriveSerialNumber(ByVal Drive As String) As Long

        Dim Res, sn As Long

        Dim DriveID As String = Drive

        ' A single letter such as "D" becomes "D:\", and "D:" becomes "D:\", the root-path form
        ' the API takes; longer text, such as "D:\" or a UNC root, is passed as it is.
        If Len(DriveID) = 1 Then
            DriveID = DriveID & ":\"
        ElseIf (Len(DriveID) = 2) And (Right(DriveID, 1) = ":") Then
            DriveID = DriveID & "\"
        End If

        '	Call routine to retrieve drive serial number.

        Dim NameBuffer, SysNameBuffer As String

        ' Both buffers are filled with null characters and sized to match the 255 passed as their
        ' lengths.
        NameBuffer = New String(vbNullChar, 255)
        SysNameBuffer = New String(vbNullChar, 255)

        ' Only sn is read afterwards; the label, file-system name and other outputs are ignored.
        Res = GetVolumeInformation(DriveID, NameBuffer, 255, _
                                                        sn, 0&, 0&, SysNameBuffer, 255&)

        DriveSerialNumber = sn

    End Function

    ''' <summary>
    ''' Formats a duration in seconds as text such as "2 days 3 hours 1 minute 5 seconds.". Each
    ''' larger unit is first derived from the fractional value of the unit below it, then whole
    ''' larger units are subtracted back out, and the leftover seconds are rounded when formatted. A
    ''' unit of zero is left out; seconds are always written.
    ''' </summary>
    Public Function ComputeTime(ByVal NumSeconds As Single) As String

        On Error GoTo ErrorHandler

        Dim NumDays As Integer
        Dim NumHours, NumMinutes, NumLeftOverSeconds As Single
        Dim TimeString As String

        ' The sign is dropped, so -90 and 90 both give "1 minute 30 seconds.".
        NumSeconds = Math.Abs(NumSeconds)

        ' Each unit is computed only once the total reaches it, so anything under 60 seconds
        ' leaves minutes, hours and days at 0 and falls straight through to the seconds text.
        If NumSeconds >= 60 Then
            NumMinutes = NumSeconds / 60
        Else
            NumMinutes = 0
        End If

        If NumMinutes >= 60 Then
            NumHours = NumMinutes / 60
        Else
            NumHours = 0
        End If

        If NumHours >= 24 Then
            NumDays = Int(NumHours / 24)
        Else
            NumDays = 0
        End If

        ' Whole days are removed from the fractional hours, then whole hours and days from the
        ' fractional minutes. For 90061 seconds: minutes 1501.02, hours 25.02, days 1; hours
        ' become Int(25.02 - 24) = 1 and minutes Int(1501.02 - 60 - 1440) = 1.
        NumHours = Int(NumHours - Int(NumDays * 24))
        NumMinutes = Int(NumMinutes - Int(NumHours * 60) - Int(NumDays * 1440))

        ' The leftover is the input minus every whole unit in seconds: 90061 - (60 + 3600 + 86400)
        ' = 1, giving "1 day 1 hour 1 minute 1 seconds.".
        NumLeftOverSeconds = NumSeconds - (Int(NumMinutes * 60) + Int(NumHours * 3600) + Int(NumDays * 86400.0))

        TimeString = ""

        ' A value of exactly 1 takes the singular word; only days get a thousands separator, so
        ' 1500 days is written "1,500 days".
        If NumDays > 1 Then
            TimeString = TimeString & Format(NumDays, "#,##0") & " days "
        ElseIf NumDays = 1 Then
            TimeString = TimeString & Format(NumDays, "#,##0") & " day "
        End If

        If NumHours > 1 Then
            TimeString = TimeString & NumHours & " hours "
        ElseIf NumHours = 1 Then
            TimeString = TimeString & NumHours & " hour "
        End If

        If NumMinutes > 1 Then
            TimeString = TimeString & NumMinutes & " minutes "
        ElseIf NumMinutes = 1 Then
            TimeString = TimeString & NumMinutes & " minute "
        End If

        ' Seconds are appended on both paths with "#0", which rounds the fractional leftover to a
        ' whole number, and always with the plural word.
        If Len(TimeString) > 2 Then
            TimeString = TimeString & Format(NumLeftOverSeconds, "#0") & " seconds."
        Else
            TimeString = TimeString & Format(NumLeftOverSeconds, "#0") & " seconds."
        End If

        Return TimeString

' Reached on any runtime error above. The user is asked before the error is sent with
' DebugHelpers.SubmitError, and the function then ends without setting a result, so the caller
' receives Nothing.
ErrorHandler:

        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "ComputeTime", "Line: " & Err.Erl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

    End Function

    ''' <summary>
    ''' Tests the path with Dir, with directory entries included in the match; any non-empty name
    ''' returned means the path matched something on disk.
    ''' </summary>
    Public Function IsDirectory(ByVal strPath As String) As Boolean

        If Dir(strPath, FileAttribute.Directory) <> "" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Maps an English month name or its three-letter abbreviation to 1 through 12, ignoring case
    ''' and surrounding spaces, so " sep " gives 9. Any other text, including other abbreviations
    ''' such as "Sept", reaches the end without a Return and yields 0.
    ''' </summary>
    Public Function GetMonthNum(ByVal NameOfMonth As String) As Short

        Dim TempVal As String

        TempVal = Trim(UCase(NameOfMonth))

        If TempVal = "JANUARY" Or TempVal = "JAN" Then
            Return 1
        ElseIf TempVal = "FEBRUARY" Or TempVal = "FEB" Then
            Return 2
        ElseIf TempVal = "MARCH" Or TempVal = "MAR" Then
            Return 3
        ElseIf TempVal = "APRIL" Or TempVal = "APR" Then
            Return 4
        ElseIf TempVal = "MAY" Then
            Return 5
        ElseIf TempVal = "JUNE" Or TempVal = "JUN" Then
            Return 6
        ElseIf TempVal = "JULY" Or TempVal = "JUL" Then
            Return 7
        ElseIf TempVal = "AUGUST" Or TempVal = "AUG" Then
            Return 8
        ElseIf TempVal = "SEPTEMBER" Or TempVal = "SEP" Then
            Return 9
        ElseIf TempVal = "OCTOBER" Or TempVal = "OCT" Then
            Return 10
        ElseIf TempVal = "NOVEMBER" Or TempVal = "NOV" Then
            Return 11
        ElseIf TempVal = "DECEMBER" Or TempVal = "DEC" Then
            Return 12
        End If

    End Function

    ''' <summary>
    ''' Extracts a number from text by keeping only its digits and periods, in order, and passing
    ''' them to Val. "$1,234.50" becomes "1234.50" and returns 1234.5; text with no digits gives 0,
    ''' and with several periods Val stops at the second one, so "1.2.3" gives 1.2.
    ''' </summary>
    Public Function GetValue(ByVal InString As String, Optional ByVal UseSymbols As Boolean = False) As Double

        Dim i, V As Integer
        Dim TempVal As String

        For i = 1 To InString.Length
            V = Asc(Mid(InString, i, 1))
            ' Character codes 48 to 57 are the digits 0 to 9 and 46 is the period. Every other
            ' character is skipped rather than treated as a separator, so digits from separate
            ' parts join up: "page 2 of 5" yields 25.
            If (V >= 48 And V <= 57) Or (V = 46) Then
                TempVal = TempVal & Chr(V)
            ElseIf (V = 75 Or V = 107) And TempVal <> "" And i = InString.Length And UseSymbols Then 'just assumed 0
                TempVal = TempVal & "000"
                Exit For
            End If
        Next

        Return Val(TempVal)

    End Function

    ''' <summary>
    ''' Cuts a string at its first null character, as left in fixed-size API buffers, and by default
    ''' trims surrounding spaces too. "AB" &amp; Chr(0) &amp; "x" gives "AB", a string without nulls
    ''' is kept whole, and empty input returns "". The ByRef argument itself is not changed.
    ''' </summary>
    Public Function TrimNulls(ByRef InData As String, Optional ByVal TrimSpaces As Boolean = True) As String

        Dim x As Long = 0
        Dim Done As Boolean = False

        If InData.Length = 0 Then Return ""

        ' x counts the characters before the first null, or reaches the full length when there is
        ' none; it becomes the length kept by Left.
        While Done = False
            If Asc(InData.Chars(x)) = 0 Then
                Done = True
            Else
                x = x + 1
                If x = InData.Length Then Done = True
            End If
        End While

        If TrimSpaces Then
            Return Trim(Left(InData, x))
        Else
            Return Left(InData, x)
        End If

    End Function

    ''' <summary>
    ''' Joins the item's subitem texts, which in a ListView include the item's own text as the first
    ''' subitem, with tabs between them and a line break at the end: columns "a" and "b" give "a"
    ''' &amp; vbTab &amp; "b" &amp; vbNewLine. The trailing tab added by the loop is removed before
    ''' the line break.
    ''' </summary>
    Public Function ListItemToTabString(ByRef lviItem As ListViewItem) As String

        Dim TempVal As String = ""
        Dim objSubItem As ListViewItem.ListViewSubItem

        For Each objSubItem In lviItem.SubItems
            TempVal += objSubItem.Text & vbTab
        Next

        TempVal = TempVal.Remove(TempVal.Length - 1, 1)
        TempVal &= vbNewLine

        Return TempVal

    End Function

    ''' <summary>
    ''' FileLen raises an error for a path that cannot be read as a file, which lands in the handler
    ''' and returns False. A file that exists but has zero length takes the Exit Function path with
    ''' the default result, so it also returns False.
    ''' </summary>
    Public Function FileExists(ByVal strFileName As String) As Boolean

        On Error GoTo ErrorHandler

        If FileLen(strFileName) > 0 Then Return True
        Exit Function

ErrorHandler:

        Return False

    End Function

    ''' <summary>
    ''' Cleans a keyword: HTML entities and the two percent codes known to ReplaceHtmlCodes are
    ''' decoded, listed punctuation is removed and any other percent escape becomes a space. "(red)
    ''' shoes?" gives "red shoes" and "a%2Bb" gives "a b".
    ''' </summary>
    Public Function FixKeyword(ByVal Keyword As String) As String

        Dim ParsedKeyword As String = ""
        Dim ch, tempch As Char
        Dim x As Long
        Dim ErrString As String

        Try
            ' Both early exits leave the result unset, so empty input, or input starting with a
            ' null character, gives Nothing rather than an empty string.
            If Keyword.Length = 0 Then Exit Function
            If Asc(Keyword.Chars(0)) = 0 Then Exit Function

            ' Entities are decoded first, so "&amp;" becomes "&" and is then dropped by the loop.
            ReplaceHtmlCodes(Keyword)

            For x = 0 To Keyword.Length - 1
                ch = Keyword.Chars(x)
                Select Case ch
                    ' A percent sign starts a two-digit escape: adding 2 to x, plus the loop's own
                    ' step, skips the sign and both digits, and a single space takes their place.
                    ' The %20 and %3A escapes were already decoded above and do not reach this
                    ' case.
                    Case "%"
                        x = x + 2
                        ch = " "
                    ' Each listed punctuation character is replaced by the null character (Nothing
                    ' for a Char), which the test below drops.
                    Case ";"
                        ch = Nothing
                    Case "'"
                        ch = Nothing
                    Case ","
                        ch = Nothing
                    Case "|"
                        ch = Nothing
                    Case ":"
                        ch = Nothing
                    Case "#"
                        ch = Nothing
                    Case "?"
                        ch = Nothing
                    Case "{"
                        ch = Nothing
                    Case "}"
                        ch = Nothing
                    Case "("
                        ch = Nothing
                    Case ")"
                        ch = Nothing
                    Case "["
                        ch = Nothing
                    Case "]"
                        ch = Nothing
                    Case "<"
                        ch = Nothing
                    Case ">"
                        ch = Nothing
                    Case "="
                        ch = Nothing
                    Case "+"
                        ch = Nothing
                    Case "*"
                        ch = Nothing
                    Case "@"
                        ch = Nothing
                    Case "&"
                        ch = Nothing
                End Select

                ' Only non-null characters are kept, so nulls already present in the keyword are
                ' dropped as well. Trim then removes spaces only at the ends, leaving inner runs
                ' of spaces as they are.
                If ch <> "" And Asc(ch) <> 0 Then
                    ParsedKeyword += ch
                End If
            Next

            Return Trim(ParsedKeyword)

        Catch ex As Exception
            ' On an error the parsing state, including the current character and its code, is
            ' shown to the user and the function returns Nothing.
            ErrString = "There was an error in [FixKeyword()]" & vbNewLine
            ErrString += "Keyword: " & Keyword & vbNewLine
            ErrString += "Parsed Data: " & ParsedKeyword & vbNewLine
            ErrString += "Current Char: " & ch & "(" & Asc(ch) & ")" & vbNewLine
            ErrString += "Error: " & Err.Description & vbNewLine
            MsgBox(ErrString)
        End Try

    End Function

    ''' <summary>
    ''' Strips markup from HTML and returns the trimmed text. A counter tracks how deeply the scan
    ''' is inside angle brackets, and characters are kept only at depth zero: "&lt;b&gt;Hi&lt;/b&gt;
    ''' there" gives "Hi there", and "&lt;a&lt;b&gt;&gt;x" gives "x". A "&gt;" outside any tag is
    ''' kept as ordinary text.
    ''' </summary>
    Public Function RemoveHtml(ByVal inHtml As String) As String

        Dim ParsedHtml As String = ""
        Dim ch As Char
        Dim x, InType As Integer

        InType = 0

        ' In VB, comparing with vbNullString is also true for an empty string, so both Nothing and
        ' "" return "" here.
        If inHtml = vbNullString Then Return ""

        ' Entities are decoded before stripping, so "&lt;b&gt;" becomes a tag and is removed.
        ReplaceHtmlCodes(inHtml)

        For x = 0 To inHtml.Length - 1
            ch = inHtml.Chars(x)
            If ch = "<" Then
                InType = InType + 1
            ElseIf ch = ">" And InType > 0 Then
                InType = InType - 1
            Else
                If InType <= 0 Then
                    ParsedHtml = ParsedHtml & ch
                End If
            End If
        Next

        Return Trim(ParsedHtml)

    End Function

    ''' <summary>
    ''' Decodes a fixed set of percent codes and named HTML entities in place, overwriting the
    ''' caller's variable through the ByRef argument. Anything not listed, such as numeric entities
    ''' like "&amp;#39;" or other percent codes, is left as it is.
    ''' </summary>
    Public Sub ReplaceHtmlCodes(ByRef strData As String)

        strData = Replace(strData, "%20", " ", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "%3A", ":", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&nbsp;", " ", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&copy;", "©", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&acute;", "'", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&cent;", "¢", 1, -1, CompareMethod.Text)
        ' "&amp;" is replaced before "&gt;", "&lt;" and "&quot;", so "&amp;lt;" ends as "<". Text
        ' comparison makes every match case-insensitive.
        strData = Replace(strData, "&amp;", "&", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&deg;", "°", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&divide;", "÷", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&gt;", ">", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&lt;", "<", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&micro;", "µ", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&reg;", "®", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&trade;", "™", 1, -1, CompareMethod.Text)
        strData = Replace(strData, "&quot;", """", 1, -1, CompareMethod.Text)

    End Sub

    ''' <summary>
    ''' Removes every control character, codes 0 through 31, so tabs, carriage returns and line
    ''' feeds disappear rather than becoming spaces. The loop makes 32 binary replacement passes,
    ''' one per code.
    ''' </summary>
    Public Function RemoveOtherChars(ByVal InString As String) As String

        Dim x As Short

        x = 0

        Do
            InString = Replace(InString, Chr(x), "", 1, -1, CompareMethod.Binary)
            x = x + 1
        Loop While x <= 31

        Return InString

    End Function

    ''' <summary>
    ''' Finds the urlid of the row whose url matches the scheme and host of strUrl, so every page of
    ''' a site gives the same lookup; apostrophes are doubled to keep the SQL literal intact.
    ''' Returns -1 when there is no row and 0 after an error has been reported, and the first row
    ''' wins if several match.
    ''' </summary>
    Public Function GetUrlID(ByVal strUrl As String, ByVal ConString As String) As Long

        On Error GoTo ErrorHandler

        Dim DataCon As Connection
        Dim UrlRS As Recordset
        Dim RetVal As Long

        DataCon = New Connection
        strUrl = ParseDomain(strUrl)

        DataCon.Open(ConString)

        UrlRS = DataCon.Execute("select urlid from urls where url like '" & Replace(strUrl, "'", "''") & "'")

        If UrlRS.EOF Then
            RetVal = -1
        Else
            RetVal = UrlRS.Fields(0).Value
        End If

        UrlRS.Close()
        UrlRS = Nothing

        DataCon.Close()
        DataCon = Nothing

        Return RetVal

ErrorHandler:

        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetUrlID", "URL: " & strUrl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Reports whether the url contains any domain listed in the searchengines table. Both sides
    ''' are upper-cased and compared as substrings, so a listed domain matches a url that contains
    ''' it anywhere, and the scan stops at the first match. A connection is opened and the table
    ''' read on every call; returns False when nothing matches and after an error.
    ''' </summary>
    Public Function IsSearchEngineUrl(ByVal strUrl As String, ByVal ConString As String) As Boolean

        On Error GoTo ErrorHandler

        Dim DataCon As Connection
        Dim UrlRS As Recordset
        Dim RetVal As Boolean
        Dim strTestUrl As String

        RetVal = False
        DataCon = New Connection
        strUrl = UCase(strUrl)

        DataCon.Open(ConString)

        UrlRS = DataCon.Execute("select domain from searchengines")

        While Not UrlRS.EOF
            strTestUrl = UCase(UrlRS.Fields(0).Value)

            If InStr(strUrl, strTestUrl) > 0 Then
                RetVal = True
                Exit While
            End If

            UrlRS.MoveNext()
        End While

        UrlRS.Close()
        DataCon.Close()

        UrlRS = Nothing
        DataCon = Nothing

        Return RetVal

ErrorHandler:

        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "IsSearchEngineUrl", "Line: " & Err.Erl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

        Return False
    End Function

    Public Function InDomain(ByVal strTestUrl As String, ByVal strDomainUrl As String) As Boolean

        Dim strDomain As String

        If strTestUrl = vbNullString Then Return False

        strDomain = UCase(ParseDomain(strDomainUrl))

        If UCase(Left(strTestUrl, strDomain.Length)) = strDomain Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Counts the links on one page as internal or external to the page's own site. The page is
    ''' fetched and its links parsed by clsUrlParser, then each entry of KnownUrls is tested with
    ''' InDomain against the page's scheme and host, and the totals come back through the two ByRef
    ''' counts. Application.DoEvents runs once per link so window messages keep being processed
    ''' during long lists.
    ''' </summary>
    Public Sub GetPageUrlCount(ByVal strUrl As String, ByVal DbConString As String, ByRef lngInternalLinks As Integer, ByRef lngExternalLinks As Integer)

        Dim strDomain As String = ParseDomain(strUrl)
        Dim Up As New clsUrlParser
        Dim strPage As String = Up.GetPageHTML(strUrl)
        Dim NumInternal As Integer = 0
        Dim NumExternal As Integer = 0
        Dim strLink As String

        Up.ParseUrls(ParseDomain(strUrl), strPage, 1, False, False, False)

        For Each strLink In Up.KnownUrls

            If InDomain(strLink, strDomain) Then
                NumInternal = NumInternal + 1
            Else
                NumExternal = NumExternal + 1
            End If

            Application.DoEvents()

        Next

        Up = Nothing

        lngInternalLinks = NumInternal
        lngExternalLinks = NumExternal

    End Sub

    ''' <summary>
    ''' True when both urls have the same scheme and host, ignoring case. Unlike InDomain, which
    ''' tests a prefix, this compares the two ParseDomain results whole, so a host that merely
    ''' starts with the other host's name does not match here.
    ''' </summary>
    Public Function IsSite(ByVal strTestUrl As String, ByVal strDomainUrl As String) As Boolean

        Dim strURL As String

        If strTestUrl = vbNullString Then Return False

        strURL = UCase(ParseDomain(strDomainUrl))

        If UCase(ParseDomain(strTestUrl)) = strURL Then
            Return True
        End If

        Return False

    End Function

    Public Function ParseDomain(ByVal strUrl As String) As String

        Dim i As Integer
        Dim strDomain As String

        ' The host starts after "http://", or after "https://", one character longer.
        If LCase(Left(strUrl, 8)) = "https://" Then
            i = InStr(9, strUrl, "/")
        Else
            i = InStr(8, strUrl, "/")
        End If

        ' No slash after the host means the url is already just scheme and host, and it is
        ' returned unchanged.
        If i = 0 Then
            strDomain = strUrl
        Else
            strDomain = Left(strUrl, i - 1)
        End If

        Return strDomain

    End Function

    ''' <summary>
    ''' Returns the number of pages linking to a site, as reported by a search engine's link: query,
    ''' and caches it in the urls table. A cached NumLinks is reused for five days after LastParsed;
    ''' otherwise the results page is fetched, the count is read from its summary text, and the row
    ''' is updated or inserted. Errors are reported and return 0.
    ''' </summary>
    Public Function GetLinkCount(ByVal strUrl As String, ByVal ConString As String) As Long

        On Error GoTo ErrorHandler

        Dim htmlPage As String
        Dim ParsePos, NewVal As Long
        Dim UrlParser As New clsUrlParser
        Dim DataCon As New Connection
        Dim UrlRS As Recordset
        Dim UrlId As Long
        Dim DateCompare As Integer = 0
        Dim LastParsed As DateTime
        Dim strQuery As String

        UrlId = -1

        ' Urls of the search engine itself, its cached pages and its relative search links are
        ' refused with -1 before any database or network work.
        If InStr(strUrl, "google.com", CompareMethod.Text) > 0 Or InStr(strUrl, "search?q=cache", CompareMethod.Text) > 0 Or InStr(strUrl, "href=/search?", CompareMethod.Text) > 0 Then
            Return -1
        End If

        ' The count is kept per site, so the url is reduced to scheme and host both for the lookup
        ' and for the saved row.
        strUrl = ParseDomain(strUrl)

        DataCon.Open(ConString)

        UrlRS = DataCon.Execute("select urlid,numlinks,lastparsed from urls where url like '" & Replace(strUrl, "'", "''") & "'")

        If Not UrlRS.EOF Then

            UrlId = UrlRS.Fields("UrlId").Value
            LastParsed = UrlRS.Fields("LastParsed").Value
            ' CompareTo returns 1 when LastParsed plus five days is still later than now; the
            ' cached count is then returned, but only if it is not -1.
            DateCompare = LastParsed.AddDays(5).CompareTo(Now())

            If DateCompare = 1 And UrlRS.Fields("NumLinks").Value > -1 Then
                NewVal = UrlRS.Fields("NumLinks").Value
                UrlRS.Close()
                DataCon.Close()
                UrlRS = Nothing
                DataCon = Nothing

                Return NewVal
            End If

        End If

        UrlRS.Close()
        UrlRS = Nothing

        ' num=100 asks for 100 results per page; the count itself comes from the page's summary
        ' text, not from counting links.
        strQuery = "http://www.google.com/search?hl=en&q=link:" & strUrl & "&num=100"
        htmlPage = UrlParser.GetPageHTML(strQuery)

        UrlParser.ParseUrls(ParseDomain(strQuery), htmlPage, 1, True, False, False)

        ' The result count is read from text such as " of about <b>1,230</b>". The 100 characters
        ' from the marker are cut at the first "</b>" after its first character, and GetValue keeps
        ' only the digits: 1230. For "</b> of <b>7</b>" that is the "</b>" after 7.
        ParsePos = InStr(htmlPage, " of about ")

        ' When no count text is present, the page is classified by other markers: a no-results
        ' message gives 0, a single-page information page gives 1, a server error gives -1, and
        ' anything else gives 0. Each case jumps to SaveCount so the value is still stored.
        If ParsePos = 0 Then
            If InStr(htmlPage, "<br>No pages were found containing <b>", CompareMethod.Text) > 0 Then
                NewVal = 0
                GoTo SaveCount
            End If


            ParsePos = InStr(htmlPage, "</b> of <b>", CompareMethod.Text)

            If ParsePos = 0 Then

                ParsePos = InStr(htmlPage, "</b> - did not match any documents.  <br>", CompareMethod.Text)
                If ParsePos > 0 Then
                    NewVal = 0
                    GoTo SaveCount
                End If

                If InStr(htmlPage, "Showing web page information for <b>", CompareMethod.Text) > 0 Then
                    NewVal = 1
                    GoTo SaveCount
                End If

                If InStr(htmlPage, "<H1>Server Error</H1>", CompareMethod.Text) > 0 Then
                    NewVal = -1
                    GoTo SaveCount
                End If

                NewVal = 0
                GoTo SaveCount

            End If

        End If

        ' The count text is located again, preferring " of about " and falling back to "</b> of
        ' <b>", now compared without regard to case.
        ParsePos = InStr(htmlPage, " of about ", CompareMethod.Text)

        If ParsePos = 0 Then
            ParsePos = InStr(htmlPage, "</b> of <b>", CompareMethod.Text)
        End If

        htmlPage = Mid(htmlPage, ParsePos, 100)
        ParsePos = InStr(2, htmlPage, "</b>")
        htmlPage = Left(htmlPage, ParsePos)

        NewVal = GetValue(htmlPage)

SaveCount:

        ' An existing row gets the new count and the current time as LastParsed, written between #
        ' delimiters as a date literal; an unknown site gets a new row holding the url and count.
        If UrlId > -1 Then
            DataCon.Execute("update urls set NumLinks=" & NewVal & ", LastParsed=#" & Format(Now, "") & "# where urlid=" & UrlId)
        Else
            DataCon.Execute("insert into urls(NumLinks, Url) Values(" & NewVal & ",'" & Replace(strUrl, "'", "''") & "')")
        End If

        DataCon.Close() 'Everything's grand!!!
        DataCon = Nothing

        Return NewVal

ErrorHandler:

        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetLinkCount", "URL: " & strUrl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Returns a site's traffic rank, read from a traffic-details page requested for its scheme and
    ''' host. The number is the text after the first ":" following "Traffic rank for ", up to the
    ''' next "&lt;/td&gt;" (or "&lt;td&gt;", or 500 characters if neither follows), with markup
    ''' stripped: ": &lt;b&gt;12,345&lt;/b&gt;&lt;/td&gt;" gives 12345. Returns -1 when the marker
    ''' is missing and 0 after a reported error.
    ''' </summary>
    Public Function GetAlexaRank(ByVal strUrl As String) As Long

        On Error GoTo ErrorHandler

        Dim AlexaUrl, Page, CorePageData As String
        Dim Up As New clsUrlParser
        Dim TempPos, Pos As Integer

        AlexaUrl = "http://www.alexa.com/data/details/traffic_details?q=&url=" & ParseDomain(strUrl)
        Page = Up.GetPageHTML(AlexaUrl)

        Up = Nothing

        TempPos = InStr(Page, "Traffic rank for ", CompareMethod.Text)

        If TempPos = 0 Then
            Return -1
        End If

        ' TempPos moves to the character right after the colon, so the colon is not part of the
        ' slice.
        TempPos = InStr(TempPos, Page, ":", CompareMethod.Text) + 1
        Pos = InStr(TempPos, Page, "</td>", CompareMethod.Text)

        If Pos = 0 Then
            Pos = InStr(TempPos, Page, "<td>", CompareMethod.Text)
        End If

        If Pos = 0 Then
            Pos = TempPos + 500
        End If

        CorePageData = Mid(Page, TempPos, Pos - TempPos)
        Page = Trim(RemoveHtml(CorePageData))

        Return GetValue(Page)

ErrorHandler:
        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetAlexaRank", "URL: " & strUrl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Drops the last path segment: "C:\data\file.txt" gives "C:\data" and "docs/a/b.htm" gives
    ''' "docs/a". Backslashes are checked first, so a path containing both separators is cut at its
    ''' last backslash; a path with no separator is returned unchanged.
    ''' </summary>
    Public Function RemoveFilename(ByVal path As String) As String

        If path.IndexOf("\") > 0 Then
            path = path.Substring(0, path.LastIndexOf("\"))
        ElseIf path.IndexOf("/") > 0 Then
            path = path.Substring(0, path.LastIndexOf("/"))
        End If
        Return path

    End Function

    ''' <summary>
    ''' Counts a site's backlinks by kind, internal, directory or search engine, and external, and
    ''' caches the counts in the backlinks table. A backlinks row under five days old is returned as
    ''' it is; otherwise up to ten result pages of 100 links each are fetched from a link: query,
    ''' each result link is classified, and the row is updated or inserted. The url is used as given
    ''' for the urls lookup.
    ''' </summary>
    Public Sub GetRankingDetails(ByVal strUrl As String, ByVal strDBaseConString As String, ByRef NumInternalLinks As Long, ByRef NumExternalLinks As Long, ByRef NumDirectories As Long)

        On Error GoTo ErrorHandler

        Dim strNewUrl As String
        Dim DataCon As Connection
        Dim UrlRS As Recordset
        Dim ResultStart As Long
        Dim HRef, tHRef As Integer
        Dim Complete As Boolean
        Dim Page As String
        Dim TotalLinks As Long
        Dim UrlId As Long
        Dim UrlParser As New clsUrlParser
        Dim strLink As String

        ' Asking for the search engine's own backlinks is refused, with all three counts set to
        ' -1.
        If InStr(strUrl, "google.com", CompareMethod.Text) > 0 Then
            NumInternalLinks = -1
            NumExternalLinks = -1
            NumDirectories = -1
            Exit Sub
        End If

        DataCon = New Connection

        ResultStart = 0
        HRef = 0
        tHRef = 0
        Complete = False
        UrlId = -1

        DataCon.Open(strDBaseConString)

        'Run search on urlId
        UrlRS = DataCon.Execute("select urlid from urls where url like '" & Replace(strUrl, "'", "''") & "'")

        ' A url seen for the first time is inserted and selected again, so the code below can read
        ' its new urlid.
        If UrlRS.EOF Then
            UrlRS.Close()
            UrlRS = Nothing
            DataCon.Execute("insert into urls(Url) Values('" & Replace(strUrl, "'", "''") & "')")
            UrlRS = DataCon.Execute("select urlid from urls where url like '" & Replace(strUrl, "'", "''") & "'")
        End If

        UrlId = UrlRS.Fields(0).Value

        UrlRS.Close()
        UrlRS = Nothing

        'Run search on backlinks
        UrlRS = DataCon.Execute("select * from backlinks where urlid=" & UrlId)

        If Not UrlRS.EOF Then
            ' DateDiff counts whole day boundaries between LastParsed and now; fewer than five
            ' returns the stored counts without fetching anything.
            If DateDiff(DateInterval.Day, CDate(UrlRS.Fields("LastParsed").Value), Now()) < 5 Then
                NumInternalLinks = UrlRS.Fields("InternalLinks").Value
                NumExternalLinks = UrlRS.Fields("ExternalLinks").Value
                NumDirectories = UrlRS.Fields("DirectoryLinks").Value

                UrlRS.Close()
                DataCon.Close()
                UrlRS = Nothing
                DataCon = Nothing
                Exit Sub
            End If
        End If

        UrlRS.Close()
        UrlRS = Nothing

        'Each time it gets to this part, the database doesn't have a record of the site, or the record is out of date.

        NumInternalLinks = 0
        ' The ByRef counts are reset before the scan because the loop only increments them.
        NumExternalLinks = 0
        NumDirectories = 0

        ' GetLinkCount also refreshes the site's cached total. A total of 0 means there is nothing
        ' to page through, so the zero counts go straight to the save below.
        TotalLinks = GetLinkCount(strUrl, strDBaseConString)

        If TotalLinks = 0 Then Complete = True

        While Complete = False

            'if the site is not known before in the database, run a search on it.
            strNewUrl = "http://www.google.com/search?hl=en&q=link:" & strUrl & "&num=100&start=" & ResultStart
            Page = UrlParser.GetPageHTML(strNewUrl)

            ' Only the results block is parsed. It starts at "Google Images", or at "
            ' seconds)&nbsp;" as a fallback, and ends at the search form ("action=/search"). This
            ' keeps navigation links out of the counts.
            HRef = InStr(Page, "Google Images", CompareMethod.Text)

            If HRef = 0 Then
                HRef = InStr(Page, " seconds)&nbsp;", CompareMethod.Text)
            End If

            ' Without either start marker the page is not treated as a results page, and the scan
            ' ends with the counts so far.
            If HRef = 0 Then
                Complete = True
                Exit While
            End If

            tHRef = InStr(HRef, Page, "action=/search", CompareMethod.Text)

            ' The slice is taken only when the end marker lies after the start; otherwise the
            ' whole page is parsed.
            If HRef > 0 And tHRef > HRef Then Page = Mid(Page, HRef, tHRef - HRef)

            UrlParser.ParseUrls("http://www.google.com", Page, 1, False, False, False)

            HRef = 0
            tHRef = 0

            ' A page with no parsed links ends the scan.
            If UrlParser.KnownUrlCount = 0 Then
                Complete = True
                Exit While
            End If

            For Each strLink In UrlParser.KnownUrls
                strNewUrl = strLink

                ' Links to the search engine itself, its cached copies and empty entries are not
                ' counted.
                If InStr(strNewUrl, "google.com", CompareMethod.Text) = 0 And strNewUrl <> vbNullString _
                    And InStr(strNewUrl, "search?q=cache", CompareMethod.Text) = 0 _
                    And InStr(strUrl, "href=/", CompareMethod.Text) = 0 _
                    And InStr(strUrl, "href=""/", CompareMethod.Text) = 0 _
                    And InStr(strUrl, "href='/", CompareMethod.Text) = 0 Then

                    HRef = HRef + 1
                    ' Each link is reduced to scheme and host before it is classified, so several
                    ' linking pages from one site each add to the counts.
                    strNewUrl = ParseDomain(strNewUrl)

                    ' Order matters: a link into the site itself counts as internal even if its
                    ' host is also listed as a search engine, and IsSearchEngineUrl opens a
                    ' database connection for each link that is not internal.
                    If InDomain(strNewUrl, strUrl) Then
                        NumInternalLinks = NumInternalLinks + 1
                    ElseIf IsSearchEngineUrl(strNewUrl, strDBaseConString) Then
                        NumDirectories += 1
                    Else
                        NumExternalLinks = NumExternalLinks + 1
                    End If
                End If

            Next

            If ResultStart = 900 Then 'got 1k result enough to deduce PR
                Complete = True
            ElseIf InStr(Page, "img src=/nav_next.gif", CompareMethod.Text) = 0 Then 'no next page
                Complete = True
            Else 'run search on next page
                ResultStart = ResultStart + 100
                strNewUrl = "http://www.google.com/search?hl=en&q=link:" & strUrl & "&num=100&hl=en&lr=&safe=off&sa=N&start=" & ResultStart

                Page = UrlParser.GetPageHTML(strNewUrl) 'go to next page

                UrlParser.ParseUrls("http://www.google.com", Page, 0, True, False, False)

            End If

            Application.DoEvents()

        End While

        ' The backlinks row is looked up again to choose between update and insert; only the
        ' update writes LastParsed.
        UrlRS = DataCon.Execute("select lastparsed from backlinks where urlid=" & UrlId)

        If Not UrlRS.EOF Then
            UrlRS.Close()
            UrlRS = Nothing
            strNewUrl = "Update BackLinks Set "
            strNewUrl = strNewUrl & "InternalLinks=" & NumInternalLinks & ", "
            strNewUrl = strNewUrl & "ExternalLinks=" & NumExternalLinks & ", "
            strNewUrl = strNewUrl & "DirectoryLinks=" & NumDirectories & ", "
            strNewUrl = strNewUrl & "LastParsed=#" & Format(Now, "") & "#"
            strNewUrl = strNewUrl & " where urlid=" & UrlId

            DataCon.Execute(strNewUrl)
        Else
            strNewUrl = "insert into BackLinks(UrlId,InternalLinks,ExternalLinks,DirectoryLinks) Values("
            strNewUrl = strNewUrl & UrlId & ","
            strNewUrl = strNewUrl & NumInternalLinks & ","
            strNewUrl = strNewUrl & NumExternalLinks & ","
            strNewUrl = strNewUrl & NumDirectories & ")"

            DataCon.Execute(strNewUrl)
        End If

        ' UrlRS is Nothing here on the update path, where it was closed before the update ran; on
        ' the insert path it is still open and is closed now.
        If UrlRS IsNot Nothing Then UrlRS.Close()
        UrlRS = Nothing


        DataCon.Close()
        DataCon = Nothing

        Exit Sub

ErrorHandler:

        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetRankingDetails", "URL: " & strUrl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects the site of every backlink found through a link: query into three arrays: internal,
    ''' directory or search engine, and external. It pages through results like GetRankingDetails
    ''' but does not reuse cached counts, and after the scan the array counts are written to the
    ''' backlinks table. The caller must pass arrays that are already dimensioned, because UBound is
    ''' read before any ReDim on the classification path.
    ''' </summary>
    Public Sub GetBacklinks(ByVal strUrl As String, ByVal strDBaseConString As String, ByRef strInternalLinks() As String, ByRef strExternalLinks() As String, ByRef strDirectories() As String)

        On Error GoTo ErrorHandler


        ' For the search engine's own url each array is reset to one empty slot and nothing is
        ' fetched.
        If InStr(strUrl, "google.com", CompareMethod.Text) > 0 Then
            ReDim strInternalLinks(0)
            ReDim strExternalLinks(0)
            ReDim strDirectories(0)
            Exit Sub
        End If

        Dim strNewUrl As String
        Dim DataCon As Connection
        Dim UrlRS As Recordset
        Dim ResultStart, TotalLinks As Long
        Dim HRef As Short
        Dim tHRef As Long
        Dim Complete As Boolean
        Dim Page As String
        Dim UrlId As Long
        Dim lngInternalLinks, lngDirLinks, lngExternalLinks As Integer
        Dim UrlParser As New clsUrlParser
        Dim strLink As String

        DataCon = New Connection

        ResultStart = 0
        HRef = 0
        tHRef = 0
        Complete = False
        UrlId = -1
        lngInternalLinks = 0
        lngExternalLinks = 0
        lngDirLinks = 0

        DataCon.Open(strDBaseConString)

        UrlRS = DataCon.Execute("select urlid from urls where url like '" & Replace(strUrl, "'", "''") & "'")

        ' A first-time url is inserted so a urlid exists for the save at the end.
        If UrlRS.EOF Then
            UrlRS.Close()
            UrlRS = Nothing
            DataCon.Execute("insert into urls(Url) Values('" & Replace(strUrl, "'", "''") & "')")
            UrlRS = DataCon.Execute("select urlid from urls where url like '" & Replace(strUrl, "'", "''") & "'")

        End If

        UrlId = UrlRS.Fields(0).Value

        UrlRS.Close()
        UrlRS = Nothing

        'Each time it gets to this part, the database doesn't have a record of the site, or the record is out of date.

        TotalLinks = GetLinkCount(strUrl, strDBaseConString)

        While Complete = False

            'if the site is not known before in the database, run a search on it.
            strNewUrl = "http://www.google.com/search?hl=en&lr=&num=100&safe=off&filter=0&q=link:" & strUrl & "&num=100&start=" & ResultStart

            Page = UrlParser.GetPageHTML(strNewUrl)

            ' When this marker appears, each array is reset to a single empty slot, nothing is
            ' saved and the sub returns.
            If InStr(Page, "Try more Google Keywords", CompareMethod.Text) > 0 Then

                ReDim strInternalLinks(0)
                ReDim strExternalLinks(0)
                ReDim strDirectories(0)

                UrlParser = Nothing

                DataCon.Close()
                DataCon = Nothing

                Exit Sub

            End If

            ' Unlike GetRankingDetails, no fallback start marker is tried here.
            HRef = InStr(Page, "Google Images", CompareMethod.Text)

            ' Without that marker the whole page is parsed.
            If HRef > 0 Then tHRef = InStr(HRef, Page, "action=/search", CompareMethod.Text)

            If HRef > 0 And tHRef > HRef Then Page = Mid(Page, HRef, tHRef - HRef)

            UrlParser.ParseUrls("http://www.google.com", Page, 1, False, False, False)

            HRef = 0
            tHRef = 0

            ' A page with no parsed links ends the scan and goes on to the save.
            If UrlParser.KnownUrlCount = 0 Then
                Complete = True
                Exit While
            End If

            For Each strLink In UrlParser.KnownUrls

                strNewUrl = strLink

                If InStr(strNewUrl, "google.com", CompareMethod.Text) = 0 And strNewUrl <> vbNullString _
                    And InStr(strNewUrl, "search?q=cache", CompareMethod.Text) = 0 _
                    And InStr(strUrl, "href=/", CompareMethod.Text) = 0 _
                    And InStr(strUrl, "href=""/", CompareMethod.Text) = 0 _
                    And InStr(strUrl, "href='/", CompareMethod.Text) = 0 Then
                    HRef = HRef + 1
                    ' Only the linking site's scheme and host are stored, and duplicates are not
                    ' removed, so one site can appear many times.
                    strNewUrl = ParseDomain(strNewUrl)

                    If InDomain(strNewUrl, strUrl) Then

                        ' Arrays grow ten slots at a time whenever the count reaches the upper
                        ' bound. Starting from a one-slot array, the first link grows it to 11
                        ' slots and the eleventh link to 21, so the array stays longer than the
                        ' count and its trailing slots hold Nothing.
                        If lngInternalLinks = UBound(strInternalLinks) Then ReDim Preserve strInternalLinks(lngInternalLinks + 10)

                        strInternalLinks(lngInternalLinks) = strNewUrl
                        lngInternalLinks = lngInternalLinks + 1

                    ElseIf IsSearchEngineUrl(strNewUrl, strDBaseConString) Then

                        If lngDirLinks = UBound(strDirectories) Then ReDim Preserve strDirectories(lngDirLinks + 10)

                        strDirectories(lngDirLinks) = strNewUrl
                        lngDirLinks = lngDirLinks + 1

                    Else

                        If lngExternalLinks = UBound(strExternalLinks) Then ReDim Preserve strExternalLinks(lngExternalLinks + 10)

                        strExternalLinks(lngExternalLinks) = strNewUrl
                        lngExternalLinks = lngExternalLinks + 1

                    End If
                End If
            Next

            ' ResultStart is the start offset of a 100-result page. Stopping at offset 900 caps
            ' the scan at ten pages, or 1,000 results.
            If ResultStart = 900 Then 'got 1k result enough to deduce PR
                Complete = True
            ElseIf InStr(Page, "img src=/nav_next.gif", CompareMethod.Text) = 0 Then 'no next page
                Complete = True
            Else 'run search on next page

                ResultStart = ResultStart + 100
                strNewUrl = "http://www.google.com/search?hl=en&q=link:" & strUrl & "&num=100&hl=en&lr=&safe=off&sa=N&start=" & ResultStart

                Page = UrlParser.GetPageHTML(strNewUrl) 'go to next page

                UrlParser.ParseUrls("http://www.google.com", Page, 0, True, False, False)

            End If

        End While

        ' The totals saved are the numbers of links collected into each array.
        UrlRS = DataCon.Execute("select lastparsed from backlinks where urlid=" & UrlId)

        If Not UrlRS.EOF Then
            UrlRS.Close()
            UrlRS = Nothing

            strNewUrl = "Update BackLinks Set "
            strNewUrl = strNewUrl & "InternalLinks=" & lngInternalLinks & ", "
            strNewUrl = strNewUrl & "ExternalLinks=" & lngExternalLinks & ", "
            strNewUrl = strNewUrl & "DirectoryLinks=" & lngDirLinks & ", "
            strNewUrl = strNewUrl & "LastParsed=#" & Format(Now, "") & "#"
            strNewUrl = strNewUrl & " where urlid=" & UrlId

            DataCon.Execute(strNewUrl)
        Else
            strNewUrl = "insert into BackLinks(UrlId,InternalLinks,ExternalLinks,DirectoryLinks) Values("
            strNewUrl = strNewUrl & UrlId & ","
            strNewUrl = strNewUrl & lngInternalLinks & ","
            strNewUrl = strNewUrl & lngExternalLinks & ","
            strNewUrl = strNewUrl & lngDirLinks & ")"

            DataCon.Execute(strNewUrl)
        End If

        If UrlRS IsNot Nothing Then UrlRS.Close()
        UrlRS = Nothing

        DataCon.Close()
        DataCon = Nothing

        UrlParser = Nothing

        Exit Sub

' On an error the arrays keep whatever they held when it occurred.
ErrorHandler:
        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetBackLinks", "URL: " & strUrl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Estimates a site's page rank from a web-directory listing and stores it in the prs table.
    ''' The site's category page is found by a directory search or taken from urls.DirectoryPath,
    ''' the site's entry is located on it, and the widths of the positive and negative bar images
    ''' beside it give a score from 0 to 10. Returns -1 when no category is found, and 0 when the
    ''' site is not on its category page.
    ''' </summary>
    Public Function GetGooglePr_Domain(ByVal strUrl As String, ByVal strDBaseConString As String) As Short

        On Error GoTo ErrorHandler

        ' The search engine's own urls are refused with -1.
        If InStr(strUrl, "google.com", CompareMethod.Text) > 0 Then
            Return -1
        End If

        ' Only scheme and host are used, both for the urls row and for finding the site's entry on
        ' the category page.
        strUrl = ParseDomain(strUrl)

        Dim DataCon As New Connection
        Dim UrlRS As Recordset
        Dim ret As Short
        Dim NextFound, HrefEnd As Integer
        Dim UrlId As Long
        Dim PrDirectoryPath, PrDirUrl As String
        Dim UrlParser As clsUrlParser
        Dim LookForPos As Long
        Dim SearchParser As New clsUrlParser
        Dim NegWidth, PosWidth As Short

        Dim UrlPageRS As Recordset

        UrlId = -1
        NextFound = 0
        HrefEnd = 0

        DataCon.Open(strDBaseConString)

        UrlRS = DataCon.Execute("select urlid,DirectoryPath,LastParsed from urls where url like '" & Replace(strUrl, "'", "''") & "'")

        If UrlRS.EOF Then
            UrlRS.Close()
            UrlRS = Nothing
            DataCon.Execute("insert into urls(Url) Values('" & Replace(strUrl, "'", "''") & "')")
            UrlRS = DataCon.Execute("select urlid,DirectoryPath,LastParsed from urls where url like '" & Replace(strUrl, "'", "''") & "'")
        End If

        UrlId = UrlRS.Fields("UrlId").Value

        ' A Null DirectoryPath means no category page has been stored yet, which forces a
        ' directory search below.
        If IsDBNull(UrlRS.Fields("DirectoryPath").Value) Then
            PrDirectoryPath = ""
        Else
            PrDirectoryPath = UrlRS.Fields("DirectoryPath").Value
        End If

        UrlRS.Close()
        UrlRS = Nothing

        UrlRS = DataCon.Execute("select * from prs where urlid=" & UrlId)

        ' A stored prs row that passes the DateUpdated test is returned at once, without any
        ' network request.
        If Not UrlRS.EOF AndAlso Math.Abs(DateDiff(DateInterval.Second, CDate(UrlRS.Fields("DateUpdated").Value), Now)) > 5 Then
            ret = UrlRS.Fields("PR").Value
            UrlRS.Close()
            UrlRS = Nothing
            DataCon.Close()
            DataCon = Nothing

            Return ret
        End If

        UrlRS.Close()
        UrlRS = Nothing

        'No sure Domain PR found....do a little research

        Do
            ' The loop runs at most twice: a stored path whose page no longer lists the site is
            ' cleared and a fresh directory search is made, while a freshly searched path whose
            ' page does not list it ends the function with 0.
            If PrDirectoryPath = "" Then

                If Right(strUrl, 1) = "/" Then
                    strUrl = Left(strUrl, strUrl.Length - 1)
                End If

                PrDirUrl = "http://www.google.com/search?num=1&hl=en&lr=&safe=off&cat=gwd%2FTop&q=" & strUrl
                PrDirUrl = SearchParser.GetPageHTML(PrDirUrl)

                NextFound = InStr(PrDirUrl, "Category:", CompareMethod.Text)

                If NextFound > 0 Then
                    NextFound = InStr(NextFound, PrDirUrl, "http://", CompareMethod.Text)
                    HrefEnd = InStr(NextFound, PrDirUrl, ">", CompareMethod.Text)
                    PrDirUrl = Mid(PrDirUrl, NextFound, HrefEnd - NextFound)
                Else
                    ret = -1
                    DataCon.Close()
                    DataCon = Nothing
                    Return ret
                End If

                ' The category page's url is saved in urls.DirectoryPath so later calls skip the
                ' search.
                DataCon.Execute("update urls set directorypath='" & Replace(PrDirUrl, "'", "''") & "' where urlid=" & UrlId)

            Else
                PrDirUrl = PrDirectoryPath
            End If

            ' The category page is fetched and searched for the site's scheme and host, ignoring
            ' case.
            UrlParser = New clsUrlParser
            PrDirUrl = UrlParser.GetPageHTML(PrDirUrl)
            LookForPos = InStr(PrDirUrl, strUrl, CompareMethod.Text)

            If LookForPos <> 0 Then
                Exit Do
            End If

            If PrDirectoryPath = "" Then
                ret = 0
                UrlParser = Nothing
                DataCon.Close()
                DataCon = Nothing
                Return ret
            Else
                PrDirectoryPath = ""
            End If
        Loop

        ' The bar images come just before the site's entry: the 300 characters preceding the match
        ' are kept and cut to start at the "dirhelp.html#pagerank" link. The number after "width="
        ' following "pos.gif", and the one following "neg.gif", is each read from at most four
        ' characters.
        PrDirUrl = Mid(PrDirUrl, LookForPos - 300, 300)
        LookForPos = InStr(PrDirUrl, "dirhelp.html#pagerank", CompareMethod.Text)
        PrDirUrl = Right(PrDirUrl, PrDirUrl.Length - LookForPos)
        LookForPos = InStr(PrDirUrl, "pos.gif", CompareMethod.Text)

        LookForPos = InStr(LookForPos, PrDirUrl, "width=", CompareMethod.Text)

        PosWidth = GetValue(Mid(PrDirUrl, LookForPos + 6, 4))

        LookForPos = InStr(PrDirUrl, "neg.gif", CompareMethod.Text)

        LookForPos = InStr(LookForPos, PrDirUrl, "width=", CompareMethod.Text)

        NegWidth = GetValue(Mid(PrDirUrl, LookForPos + 6, 4))

        ' Score is the positive share of the bar scaled to 10, and the ranges below round it to a
        ' whole rank. Boundaries belong to the lower rank because the branches are tested in
        ' order: widths 30 and 10 give 7.5, which lands in the 6.5 to 7.5 branch and returns 7;
        ' anything above 9.5 gives 10.
        Dim Score As Double = PosWidth / (PosWidth + NegWidth) * 10

        If Score >= 0 AndAlso Score <= 0.5 Then
            ret = 0
        ElseIf Score >= 0.5 AndAlso Score <= 1.5 Then
            ret = 1
        ElseIf Score >= 1.5 AndAlso Score <= 2.5 Then
            ret = 2
        ElseIf Score >= 2.5 AndAlso Score <= 3.5 Then
            ret = 3
        ElseIf Score >= 3.5 AndAlso Score <= 4.5 Then
            ret = 4
        ElseIf Score >= 4.5 AndAlso Score <= 5.5 Then
            ret = 5
        ElseIf Score >= 5.5 AndAlso Score <= 6.5 Then
            ret = 6
        ElseIf Score >= 6.5 AndAlso Score <= 7.5 Then
            ret = 7
        ElseIf Score >= 7.5 AndAlso Score <= 8.5 Then
            ret = 8
        ElseIf Score >= 8.5 AndAlso Score <= 9.5 Then
            ret = 9
        Else
            ret = 10
        End If

        UrlParser = Nothing

        ' An existing prs row is updated, otherwise one is inserted; only the pr column and urlid
        ' are written.
        UrlPageRS = DataCon.Execute("select pr from prs where urlid=" & UrlId)

        If UrlPageRS.EOF Then
            DataCon.Execute("insert into prs(pr,urlid) values(" & ret & "," & UrlId & ")")
        Else
            DataCon.Execute("update prs set pr=" & ret & " where urlid=" & UrlId)
        End If

        UrlPageRS.Close()
        UrlPageRS = Nothing

        DataCon.Close()
        DataCon = Nothing

        Return ret

' After a reported error the function returns ret as it stood, 0 if no rank had been set yet.
ErrorHandler:
        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetGooglePR_Domain", "URL: " & strUrl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Returns a url's page rank, 0 to 10, or -1 when none could be read, using an external
    ''' rank-report page and caching the value in prs. The url is used as given; a cached value is
    ''' returned when the DateUpdated test passes, otherwise the report page is fetched and the
    ''' number between "has Google PageRank " and " out of " is parsed.
    ''' </summary>
    Public Function GetGooglePR(ByVal strUrl As String, ByVal strDBaseConString As String) As Integer

        On Error GoTo ErrorHandler

        Dim DataCon As Connection
        Dim UrlRS As Recordset
        Dim MoreSearch As Boolean
        Dim UrlId As Long
        Dim RetVal, TempPos As Integer
        Dim UrlParser As clsUrlParser

        DataCon = New Connection

        MoreSearch = True

        DataCon.Open(strDBaseConString)

        ' The inner join finds only urls that already have a prs row; a url without one goes down
        ' the insert path.
        UrlRS = DataCon.Execute("select urls.urlid, prs.pr, prs.dateupdated from urls inner join prs on urls.urlid=prs.urlid where url like '" & Replace(strUrl, "'", "''") & "'")

        If UrlRS.EOF Then
            UrlRS.Close()
            UrlRS = Nothing

            ' A new url row is inserted and selected again to obtain the urlid the rank is saved
            ' under.
            DataCon.Execute("insert into urls(Url) Values('" & Replace(strUrl, "'", "''") & "')")

            UrlRS = DataCon.Execute("select urlid from urls where url like '" & Replace(strUrl, "'", "''") & "'")
            UrlId = UrlRS.Fields("UrlID").Value

        Else
            UrlId = UrlRS.Fields("UrlID").Value
            If Math.Abs(DateDiff(DateInterval.Second, CDate(UrlRS.Fields("DateUpdated").Value), Now)) > 5 Then
                RetVal = UrlRS.Fields("PR").Value
                MoreSearch = False
            End If

        End If

        UrlRS.Close()
        UrlRS = Nothing

        If MoreSearch Then

            UrlParser = New clsUrlParser
            ' Spaces in the url are escaped as %20 before it is added to the query, and strUrl is
            ' reused to hold the fetched page.
            strUrl = UrlParser.GetPageHTML("http://www.freelance-help.com/google-ranking-report/google.php?addr=" & Replace(strUrl, " ", "%20"))
            UrlParser = Nothing

            TempPos = InStr(strUrl, "has Google PageRank ", CompareMethod.Text)

            If TempPos > 0 Then
                ' The slice runs from the marker to " out of ", so "has Google PageRank <b>6</b>
                ' out of 10" becomes "has Google PageRank <b>6</b>", then "has Google PageRank 6"
                ' after RemoveHtml, and GetValue returns 6.
                strUrl = Mid(strUrl, TempPos, InStr(TempPos, strUrl, " out of ", CompareMethod.Binary) - TempPos)
                strUrl = RemoveHtml(strUrl)
                RetVal = GetValue(strUrl)
                ' A parsed 400 is treated like a missing rank.
                If RetVal = 400 Then
                    RetVal = -1
                End If
            Else
                RetVal = -1
            End If

            'Do nothing with a null value;
            If RetVal > -1 And RetVal < 11 Then

                ' Only ranks 0 to 10 are stored. MoreSearch is reused to hold whether the prs row
                ' is missing, which chooses insert over update.
                UrlRS = DataCon.Execute("select * from prs where urlid=" & UrlId)
                MoreSearch = UrlRS.EOF
                UrlRS.Close()
                UrlRS = Nothing

                If MoreSearch Then
                    DataCon.Execute("insert into PRS (PR,UrlID) Values(" & RetVal & " ," & UrlId & ")")
                Else
                    DataCon.Execute("Update PRs set pr=" & RetVal & " where urlid=" & UrlId)
                End If

            End If

        End If

        DataCon.Close()
        DataCon = Nothing

        Return RetVal

' Errors here close the connection and return -1, the rank's "no value", without asking the user
' to submit a report.
ErrorHandler:

        DataCon.Close()

        Return -1

    End Function

    ''' <summary>
    ''' Fills NewKeywords with the related search terms offered by a keyword-suggestion service. The
    ''' page is fetched for the keyword with spaces escaped, its links are parsed, and the text
    ''' between "?term=" and "&amp;MKT=" in each link is decoded and kept:
    ''' "?term=red%20shoes&amp;mkt=us" gives "red shoes". With no links the array holds one empty
    ''' string.
    ''' </summary>
    Public Sub GetOvertureRelatedKeywords(ByVal strKeyword As String, ByRef NewKeywords() As String)

        On Error GoTo ErrorHandler

        Dim Up As New clsUrlParser
        Dim strPage As String = Up.GetPageHTML("http://inventory.overture.com/d/searchinventory/suggestion/?mkt=us&lang=en_US&term=" & Replace(strKeyword, " ", "%20"))
        Dim TempPos As Integer
        Dim x As Integer

        Up.ParseUrls("http://inventory.overture.com", strPage, 0, True, False, False)

        If Up.KnownUrlCount = 0 Then
            ReDim NewKeywords(0)
            NewKeywords(0) = ""
            Exit Sub
        End If

        ' One slot is made per parsed link, so a link with no "?term=" leaves its slot unset.
        ReDim NewKeywords(Up.KnownUrlCount - 1)

        For x = 0 To Up.KnownUrlCount - 1
            strPage = Up.KnownUrls(x)
            If InStr(strPage, "?term=", CompareMethod.Text) > 0 Then
                ' TempPos ends one short of the term's first character, so Right keeps everything
                ' after "?term="; the "&MKT=" search ignores case.
                TempPos = InStr(strPage, "?term=", CompareMethod.Text) + 5
                strPage = Right(strPage, strPage.Length - TempPos)
                TempPos = InStr(strPage, "&MKT=", CompareMethod.Text) - 1
                strPage = Left(strPage, TempPos)
                ReplaceHtmlCodes(strPage)
                NewKeywords(x) = strPage
            End If
        Next

        Exit Sub

ErrorHandler:
        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetOvertureRelatedKeywords", "Keyword: " & strKeyword) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Splits one meta tag, passed without its closing "&gt;", into its name (from name= or
    ''' http-equiv=) and its content value. A value in single or double quotes runs to the matching
    ''' quote, and an unquoted one to the next space or the end of the text: &lt;meta
    ''' name="description" content="Blue widgets" gives "description" and "Blue widgets".
    ''' </summary>
    Public Sub SplitMetaTag(ByVal strInChunk As String, ByRef strMetaName As String, ByRef strMetaValue As String)

        On Error GoTo ErrorHandler

        Dim i, x As Integer
        Dim strChar As String

        i = InStr(strInChunk, "name=", CompareMethod.Text)

        ' Adding 6 lines up the offsets used for name=: "http-equiv=" is 11 characters and "name="
        ' is 5, so i + 5 lands on the first character of the value either way.
        If i = 0 Then i = InStr(strInChunk, "http-equiv", CompareMethod.Text) + 6

        ' This is the character right after the "=", which decides how the value is delimited.
        strChar = Mid(strInChunk, i + 5, 1)

        If strChar = "'" Then
            x = InStr(i + 6, strInChunk, "'", CompareMethod.Text)
            strMetaName = Mid(strInChunk, i + 6, x - (i + 6))
        ElseIf strChar = """" Then
            x = InStr(i + 6, strInChunk, """", CompareMethod.Text)
            strMetaName = Mid(strInChunk, i + 6, x - (i + 6))
        Else
            x = InStr(i + 6, strInChunk, " ", CompareMethod.Text)
            If x > 0 Then
                strMetaName = Mid(strInChunk, i + 5, x - (i + 5))
            Else
                strMetaName = Mid(strInChunk, i + 5, strInChunk.Length - (i + 4))
            End If
        End If

        ' The content value follows the same rules, with offsets for the 8-character "content=".
        i = InStr(strInChunk, "content=", CompareMethod.Text)

        strChar = Mid(strInChunk, i + 8, 1)

        If strChar = "'" Then
            x = InStr(i + 9, strInChunk, "'", CompareMethod.Text)
            strMetaValue = Mid(strInChunk, i + 9, x - (i + 9))
        ElseIf strChar = """" Then
            x = InStr(i + 9, strInChunk, """", CompareMethod.Text)
            strMetaValue = Mid(strInChunk, i + 9, x - (i + 9))
        Else
            x = InStr(i + 9, strInChunk, " ", CompareMethod.Text)
            If x > 0 Then
                strMetaValue = Mid(strInChunk, i + 8, x - (i + 8))
            Else
                strMetaValue = Mid(strInChunk, i + 8, strInChunk.Length - (i + 7))
            End If
        End If

        ' Line breaks inside the value become spaces and tabs are removed.
        strMetaValue = Replace(strMetaValue, vbCrLf, " ", 1, -1, CompareMethod.Binary)
        strMetaValue = Replace(strMetaValue, vbTab, "", 1, -1, CompareMethod.Binary)

        Exit Sub

ErrorHandler:

        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "SplitMetaTag", "Tag: " & strInChunk) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds a word to the StopWords table with apostrophes doubled for the SQL literal; an existing
    ''' entry is not checked for first.
    ''' </summary>
    Public Sub AddToStopList(ByVal strWord As String, ByVal strDbConString As String)

        Dim DataCon As New Connection
        DataCon.Open(strDbConString)

        DataCon.Execute("insert into StopWords (Word) Values('" & Replace(strWord, "'", "''") & "')")

        DataCon.Close()
        DataCon = Nothing

    End Sub

    ''' <summary>
    ''' True when StopWords has any row matching the word through LIKE, so matching follows the
    ''' database's LIKE rules.
    ''' </summary>
    Public Function IsInStopList(ByVal strWord As String, ByVal strDbConString As String) As Boolean

        Dim DataCon As New Connection
        Dim StopRs As Recordset
        Dim RetVal As Boolean

        DataCon.Open(strDbConString)

        StopRs = DataCon.Execute("select * from StopWords where word like '" & Replace(strWord, "'", "''") & "'")

        If StopRs.EOF Then
            RetVal = False
        Else
            RetVal = True
        End If

        StopRs.Close()
        StopRs = Nothing

        DataCon.Close()
        DataCon = Nothing

        Return RetVal

    End Function

    ''' <summary>
    ''' Returns the 1-based position of the last occurrence of SearchItem, found by repeating InStr
    ''' from just past each hit until it fails: "a/b/c" with "/" finds 2, then 4, then nothing, so
    ''' it returns 4. With no occurrence it returns 0, and -1 when SearchString is shorter than two
    ''' characters or shorter than SearchItem.
    ''' </summary>
    Public Function FindLast(ByVal SearchString As String, _
                              ByVal SearchItem As String, _
                              Optional ByVal Compare As CompareMethod = _
                              CompareMethod.Binary) As Long

        Dim NextPos As Integer
        Dim LastPos As Integer

        If Len(SearchString) < 2 Or Len(SearchItem) > Len(SearchString) Then
            FindLast = -1
            Exit Function
        End If

        NextPos = InStr(1, SearchString, _
                      SearchItem, Compare)

        Do While NextPos

            LastPos = NextPos
            NextPos = InStr(LastPos + 1, SearchString, _
                          SearchItem, Compare)
        Loop

        If NextPos Then
            LastPos = NextPos
        End If

        FindLast = LastPos

    End Function

    ''' <summary>
    ''' Splits one anchor tag, such as &lt;a href="page.htm" title="Info"&gt;Home&lt;/a&gt;, into
    ''' its link text, href value and title through the ByRef outputs. Whitespace is normalized
    ''' first, and alt, name and src attributes found in the tag are appended to the link text as "
    ''' [IMG:...]" markers. An absent title or href sets its output to "".
    ''' </summary>
    Public Sub SplitUrl(ByVal strUrlData As String, ByRef strUrlTag As String, ByRef strUrl As String, ByRef strTitleTag As String)

        On Error GoTo ErrorHandler

        ' Application.DoEvents lets pending window messages run before the parse.
        Application.DoEvents()

        Dim i, j, k As Integer
        Dim HrefData As String
        Dim strChar As String

        i = 0
        j = 0
        k = 0

        If strUrlData = "" Then Exit Sub

        ' Normalizing removes control characters, collapses spaces and tightens " = " to "=",
        ' which the fixed offsets below rely on: they expect each attribute's value to start right
        ' after its "=".
        strUrlData = RemoveLinkWhiteSpaces(strUrlData)

        'put the text into variables....this is so ugly.... i dont see any better way to do this
        i = InStr(strUrlData, ">", CompareMethod.Text)

        ' The first ">" must be past position 4 for link text to be taken. For <a
        ' href="x.htm">Home</a> it is at 16, Substring(16) gives "Home</a>", and removing the last
        ' four characters leaves "Home".
        If i > 4 Then
            HrefData = strUrlData.Substring(i)
            If HrefData <> "" Then
                HrefData = HrefData.Remove(HrefData.Length - 4, 4)
                strUrlTag = HrefData
            Else
                strUrlTag = ""
            End If
        Else
            strUrlTag = ""
        End If

        ' The title is cut from the attribute's leading space up to the matching quote, or for an
        ' unquoted value up to the first space or ">", whichever comes first.
        i = InStr(strUrlData, " title=", CompareMethod.Text)

        If i > 0 Then
            strChar = Mid(strUrlData, i + 7, 1)
            If strChar = "'" Then
                j = InStr(i + 8, strUrlData, "'", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i)
            ElseIf strChar = """" Then
                j = InStr(i + 8, strUrlData, """", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i)
            Else
                j = InStr(i + 8, strUrlData, ">", CompareMethod.Text)
                k = InStr(i + 8, strUrlData, " ", CompareMethod.Text)
                If k > 0 And k < j Then j = k
                If j = 0 Then j = k
                HrefData = Mid(strUrlData, i, j - i)
            End If
            strTitleTag = HrefData
        Else
            strTitleTag = ""
        End If


        ' The href slice runs from "href=" to just before the closing quote, then the five
        ' characters of "href=" and any surrounding quotes are removed: href="x.htm" gives
        ' "x.htm". A slice of six characters or fewer leaves strUrl as the caller passed it.
        i = InStr(strUrlData, "href=", CompareMethod.Text)

        If i > 0 Then
            strChar = Mid(strUrlData, i + 5, 1)
            If strChar = "'" Then
                j = InStr(i + 7, strUrlData, "'", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i)
            ElseIf strChar = """" Then
                j = InStr(i + 7, strUrlData, """", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i)
            Else
                j = InStr(i + 6, strUrlData, ">", CompareMethod.Text)
                k = InStr(i + 6, strUrlData, " ", CompareMethod.Text)
                If k > 0 And k < j Then j = k
                If j = 0 Then j = k
                HrefData = Mid(strUrlData, i, j - i)
            End If
            If HrefData.Length > 6 Then
                strUrl = HrefData.Remove(0, 5)
                If strUrl.Length > 0 Then
                    If strUrl.Chars(0) = """" Or strUrl.Chars(0) = "'" Then
                        strUrl = strUrl.Remove(0, 1)
                    End If
                    If strUrl.Length > 0 Then
                        If strUrl.Chars(strUrl.Length - 1) = """" Or strUrl.Chars(strUrl.Length - 1) = "'" Then
                            strUrl = strUrl.Remove(strUrl.Length - 1, 1)
                        End If
                    Else
                        strUrl = ""
                    End If
                Else
                    strUrl = ""
                End If
            End If
        Else
            strUrl = ""
        End If

        ' An alt attribute is copied with its closing quote restored and appended to the link
        ' text, so link text "Go" with alt="Logo" becomes: Go [IMG: alt="Logo"].
        i = InStr(strUrlData, " alt=", CompareMethod.Text)

        If i > 0 Then
            strChar = Mid(strUrlData, i + 5, 1)
            If strChar = "'" Then
                j = InStr(i + 6, strUrlData, "'", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i) & "'"
            ElseIf strChar = """" Then
                j = InStr(i + 6, strUrlData, """", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i) & """"
            Else
                j = InStr(i + 6, strUrlData, ">", CompareMethod.Text)
                k = InStr(i + 6, strUrlData, " ", CompareMethod.Text)
                If k > 0 And k < j Then j = k
                If j = 0 Then j = k
                HrefData = Mid(strUrlData, i, j - i)
            End If
            strUrlTag = strUrlTag & " [IMG:" & HrefData & "]"
        End If

        ' name and src attributes are appended the same way, each as its own " [IMG:...]" marker
        ' after the alt one.
        i = InStr(strUrlData, " name=", CompareMethod.Text)
        If i > 0 Then
            strChar = Mid(strUrlData, i + 6, 1)
            If strChar = "'" Then
                j = InStr(i + 7, strUrlData, "'", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i) & "'"
            ElseIf strChar = """" Then
                j = InStr(i + 7, strUrlData, """", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i) & """"
            Else
                j = InStr(i + 7, strUrlData, ">", CompareMethod.Text)
                k = InStr(i + 7, strUrlData, " ", CompareMethod.Text)
                If k > 0 And k < j Then j = k
                If j = 0 Then j = k
                HrefData = Mid(strUrlData, i, j - i)
            End If
            strUrlTag = strUrlTag & " [IMG:" & HrefData & "]"
        End If


        i = InStr(strUrlData, " src=", CompareMethod.Text)
        If i > 0 Then
            strChar = Mid(strUrlData, i + 5, 1)
            If strChar = "'" Then
                j = InStr(i + 6, strUrlData, "'", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i) & "'"
            ElseIf strChar = """" Then
                j = InStr(i + 6, strUrlData, """", CompareMethod.Text)
                HrefData = Mid(strUrlData, i, j - i) & """"
            Else
                j = InStr(i + 6, strUrlData, ">", CompareMethod.Text)
                k = InStr(i + 6, strUrlData, " ", CompareMethod.Text)
                If k > 0 And k < j Then j = k
                If j = 0 Then j = k
                HrefData = Mid(strUrlData, i, j - i)
            End If
            strUrlTag = strUrlTag & " [IMG:" & HrefData & "]"
        End If

        Exit Sub

ErrorHandler:
        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "SplitURL", "URL: " & strUrlData & vbNewLine & "Line: " & Err.Erl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes the first onmousedown, onmouseover, onmouseout and onmouseup attribute from a tag in
    ''' place, along with the character before each. For &lt;a href=x onmouseover='f()'&gt; the
    ''' attribute starts at 11 and its closing quote is at 27, so Remove(9, 18) deletes the space
    ''' and the whole attribute, leaving &lt;a href=x&gt;.
    ''' </summary>
    Public Sub RemoveExcessiveHrefCodes(ByRef strUrl As String)

        On Error GoTo ErrorHandler

        Dim i, HrefData As Integer

        i = InStr(strUrl, "onmousedown=", CompareMethod.Text)
        If i > 0 Then
            ' The character after "=" chooses the end: the matching quote, or the next space for
            ' an unquoted value. For onmousedown a missing end is taken as the end of the string.
            If Mid(strUrl, i + 12, 1) = "'" Then
                HrefData = InStr(i + 13, strUrl, "'", CompareMethod.Text)
                If HrefData = 0 Then HrefData = strUrl.Length
            ElseIf Mid(strUrl, i + 12, 1) = """" Then
                HrefData = InStr(i + 13, strUrl, """", CompareMethod.Text)
                If HrefData = 0 Then HrefData = strUrl.Length
            Else
                HrefData = InStr(i + 13, strUrl, " ", CompareMethod.Text)
                If HrefData = 0 Then HrefData = strUrl.Length
            End If
            ' Without an end found after the attribute, everything from the preceding character to
            ' the end of the string is removed.
            If HrefData > i Then
                strUrl = strUrl.Remove(i - 2, HrefData - i + 2)
            Else
                strUrl = strUrl.Remove(i - 2, strUrl.Length - i + 2)
            End If
        End If

        ' The other three handlers follow the same steps with offsets for their own name lengths:
        ' 12 for onmouseover=, 11 for onmouseout= and 10 for onmouseup=.
        i = InStr(strUrl, "onmouseover=", CompareMethod.Text)
        If i > 0 Then
            If Mid(strUrl, i + 12, 1) = "'" Then
                HrefData = InStr(i + 13, strUrl, "'", CompareMethod.Text)
            ElseIf Mid(strUrl, i + 12, 1) = """" Then
                HrefData = InStr(i + 13, strUrl, """", CompareMethod.Text)
            Else
                HrefData = InStr(i + 13, strUrl, " ", CompareMethod.Text)
            End If
            If HrefData > i Then
                strUrl = strUrl.Remove(i - 2, HrefData - i + 2)
            Else
                strUrl = strUrl.Remove(i - 2, strUrl.Length - i + 2)
            End If
        End If

        i = InStr(strUrl, "onmouseout=", CompareMethod.Text)
        If i > 0 Then
            If Mid(strUrl, i + 11, 1) = "'" Then
                HrefData = InStr(i + 12, strUrl, "'", CompareMethod.Text)
            ElseIf Mid(strUrl, i + 11, 1) = """" Then
                HrefData = InStr(i + 12, strUrl, """", CompareMethod.Text)
            Else
                HrefData = InStr(i + 12, strUrl, " ", CompareMethod.Text)
            End If
            If HrefData > i Then
                strUrl = strUrl.Remove(i - 2, HrefData - i + 2)
            Else
                strUrl = strUrl.Remove(i - 2, strUrl.Length - i + 2)
            End If
        End If

        i = InStr(strUrl, "onmouseup=", CompareMethod.Text)
        If i > 0 Then
            If Mid(strUrl, i + 10, 1) = "'" Then
                HrefData = InStr(i + 11, strUrl, "'", CompareMethod.Text)
            ElseIf Mid(strUrl, i + 10, 1) = """" Then
                HrefData = InStr(i + 11, strUrl, """", CompareMethod.Text)
            Else
                HrefData = InStr(i + 11, strUrl, " ", CompareMethod.Text)
            End If
            If HrefData > i Then
                strUrl = strUrl.Remove(i - 2, HrefData - i + 2)
            Else
                strUrl = strUrl.Remove(i - 2, strUrl.Length - i + 2)
            End If
        End If

        Exit Sub

ErrorHandler:

        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "RemoveExcessiveHrefCodes", "URL: " & strUrl & vbNewLine & "Line: " & Err.Erl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns punctuation into ReplaceChar so a phrase can be split into words: periods, commas and
    ''' semicolons (unless one of them is ReplaceChar), then !, /, \ and -, and finally runs of
    ''' three and then two spaces. With the default space, "red-shoes, big" becomes "red shoes big":
    ''' the comma and hyphen become spaces and the double space left by the comma is collapsed.
    ''' </summary>
    Public Function ReplaceForSplit(ByVal strInPhrase As String, Optional ByVal ReplaceChar As String = " ") As String

        If ReplaceChar <> "." Then
            strInPhrase = Replace(strInPhrase, ".", ReplaceChar, 1, -1, CompareMethod.Binary)
        End If
        If ReplaceChar <> "," Then
            strInPhrase = Replace(strInPhrase, ",", ReplaceChar, 1, -1, CompareMethod.Binary)
        End If
        If ReplaceChar <> ";" Then
            strInPhrase = Replace(strInPhrase, ";", ReplaceChar, 1, -1, CompareMethod.Binary)
        End If

        strInPhrase = Replace(strInPhrase, "!", ReplaceChar, 1, -1, CompareMethod.Binary)
        strInPhrase = Replace(strInPhrase, "/", ReplaceChar, 1, -1, CompareMethod.Binary)
        strInPhrase = Replace(strInPhrase, "\", ReplaceChar, 1, -1, CompareMethod.Binary)
        strInPhrase = Replace(strInPhrase, "-", ReplaceChar, 1, -1, CompareMethod.Binary)

        strInPhrase = Replace(strInPhrase, "   ", ReplaceChar, 1, -1, CompareMethod.Binary)
        strInPhrase = Replace(strInPhrase, "  ", ReplaceChar, 1, -1, CompareMethod.Binary)

        ReplaceForSplit = strInPhrase

    End Function

    ''' <summary>
    ''' Finds the anchor text and title a source page uses when linking to strLinkUrl. The page is
    ''' fetched, the first occurrence of the link followed somewhere later by "&lt;/a&gt;" is cut
    ''' out, rebuilt into a complete anchor tag and handed to SplitUrl. When the link cannot be
    ''' found both outputs get not-found placeholder text.
    ''' </summary>
    Public Sub GetLinkData(ByVal strLinkUrl As String, ByVal strSourceUrl As String, ByRef strAnchorText As String, ByRef strAnchorTitle As String)

        On Error GoTo ErrorHandler

        Dim Up As New clsUrlParser
        Dim strPage As String = Up.GetPageHTML(strSourceUrl)
        Dim lngFirst, lngSecond As Integer
        Dim ch As String

        lngSecond = 0

        lngFirst = InStr(strPage, strLinkUrl, CompareMethod.Text)

        If lngFirst = 0 Then
            strAnchorText = "{Not Found!!}"
            strAnchorTitle = "{Not Found!!)"
        Else

            lngSecond = InStr(lngFirst, strPage, "</a>", CompareMethod.Text)

            ' If no "</a>" follows an occurrence, later occurrences of the url are tried until one
            ' has a closing tag after it or none are left.
            While lngSecond = 0 And lngFirst > 0
                lngFirst = InStr(lngFirst + 1, strPage, strLinkUrl, CompareMethod.Text)
                If lngFirst > 0 Then lngSecond = InStr(lngFirst, strPage, "</a>", CompareMethod.Text)
            End While

            If lngSecond > lngFirst And lngFirst > 0 Then
                strPage = Mid(strPage, lngFirst, lngSecond - lngFirst)
                ' The character right after the url tells whether the href was quoted, so the
                ' rebuilt tag opens with the same quote: <a href="u">Home</a> is cut to u">Home,
                ' rebuilt as <a href="u">Home</a>, and SplitUrl then gives anchor text "Home".
                ch = Mid(strPage, InStr(strPage, strLinkUrl, CompareMethod.Text) + strLinkUrl.Length, 1)
                If ch = "'" Then
                    strPage = "<a href='" & strPage & "</a>"
                ElseIf ch = """" Then
                    strPage = "<a href=""" & strPage & "</a>"
                Else
                    strPage = "<a href=" & strPage & "</a>"
                End If

                ' strPage is passed as SplitUrl's url output and is overwritten with the parsed
                ' href; only the text and title are returned.
                SplitUrl(strPage, strAnchorText, strPage, strAnchorTitle)
            Else
                strAnchorText = "{Not Found!!}"
                strAnchorTitle = "{Not Found!!)"
            End If
        End If

        strPage = Nothing
        Up = Nothing

        Exit Sub

ErrorHandler:
        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetLinkData", "URL: " & strSourceUrl & vbNewLine & "Line: " & Err.Erl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns how many pages of a site a site: search reports, using the same summary-text markers
    ''' and slicing as GetLinkCount but without caching. A no-results page gives 0, a single-page
    ''' information page 1, a server error -1, other pages without a count 0, and a reported error
    ''' 0.
    ''' </summary>
    Public Function GetGooglePageCount(ByVal strUrl As String) As Double

        On Error GoTo ErrorHandler

        Dim ParsePos As Long

        Dim UrlParser As New clsUrlParser
        Dim htmlPage As String
        Dim searchString As String = "http://www.google.com/search?hl=en&ie=UTF-8&nocalc=1&q=site:" & ParseDomain(strUrl)

        htmlPage = UrlParser.GetPageHTML(searchString)

        UrlParser = Nothing

        ParsePos = InStr(htmlPage, " of about ")

        If ParsePos = 0 Then
            If InStr(htmlPage, "<br>No pages were found containing <b>", CompareMethod.Text) > 0 Then
                Return 0
            End If

            ParsePos = InStr(htmlPage, "</b> of <b>", CompareMethod.Text)

            If ParsePos = 0 Then

                ParsePos = InStr(htmlPage, "</b> - did not match any documents.  <br>", CompareMethod.Text)
                If ParsePos > 0 Then
                    Return 0
                End If

                If InStr(htmlPage, "Showing web page information for <b>", CompareMethod.Text) > 0 Then
                    Return 1
                End If

                If InStr(htmlPage, "<H1>Server Error</H1>", CompareMethod.Text) > 0 Then
                    Return -1
                End If

                Return 0

            End If

        End If

        ParsePos = InStr(htmlPage, " of about ", CompareMethod.Text)

        If ParsePos = 0 Then
            ParsePos = InStr(htmlPage, "</b> of <b>", CompareMethod.Text)
        End If

        htmlPage = Mid(htmlPage, ParsePos, 100)
        ParsePos = InStr(2, htmlPage, "</b>")
        htmlPage = Left(htmlPage, ParsePos)

        Return GetValue(htmlPage)

ErrorHandler:

        If MsgBox("There was an error that occured. Is it okay to submit this to SEO Position Plus?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If DebugHelpers.SubmitError(Err.Number, Err.Description, "GetGooglePageCount", "URL: " & strUrl & vbNewLine & "Line: " & Err.Erl) Then
                MsgBox("Submission was successful.")
            Else
                MsgBox("Submission failed.")
            End If
        End If

    End Function

    ''' <summary>
    ''' Prepares link HTML for fixed-offset parsing: control characters are removed, runs of spaces
    ''' are collapsed to one, and spaces around "=" are dropped, so &lt;a  href = "x"&gt; becomes
    ''' &lt;a href="x"&gt;. Because the parameter is ByRef, the caller's variable is left holding
    ''' the text with control characters removed but spaces not yet collapsed.
    ''' </summary>
    Public Function RemoveLinkWhiteSpaces(ByRef StringValue As String) As String

        Dim LastCharWasSpace As Boolean
        Dim strRetVal As String = ""
        Dim x As Integer
        Dim ch As Char
        LastCharWasSpace = False

        If StringValue = vbNullString Then
            Return ""
        End If

        If StringValue = "" Then
            Return ""
        End If

        StringValue = RemoveOtherChars(StringValue)

        For x = 0 To StringValue.Length - 1
            ch = StringValue.Chars(x)
            ' A space is copied only when the previous character was not a space, so each run
            ' keeps just its first space.
            If ch = " " And LastCharWasSpace = True Then
                ' Do nothing with it.

            Else

                If ch = " " Then
                    LastCharWasSpace = True
                    strRetVal = strRetVal & ch
                Else
                    LastCharWasSpace = False
                    strRetVal = strRetVal & ch
                End If

            End If
        Next

        strRetVal = strRetVal.Replace(" = ", "=")
        strRetVal = strRetVal.Replace("= ", "=")
        strRetVal = strRetVal.Replace(" =", "=")

        Return strRetVal

    End Function

    ''' <summary>
    ''' Builds HTML table rows, without the enclosing table tags, from the non-blank entries of
    ''' strArray, NumColumns cells per row. Each cell's width is 100 divided by NumColumns with one
    ''' decimal, "25.0%" for 4 columns and "33.3%" for 3. With IsUrls each entry becomes a link
    ''' whose bold title and italic description are fetched from that url, which costs two page
    ''' fetches per entry.
    ''' </summary>
    Public Function ConvertArrayToHtmlTable(ByVal strArray() As String, Optional ByVal NumColumns As Integer = 4, Optional ByVal LeadingIconFilename As String = "", Optional ByVal IsUrls As Boolean = False) As String

        Dim strData As String
        Dim x As Integer
        Dim strWidth, strCellData As String

        strData = vbNewLine & "<tr valign='top'>"
        x = 0
        strWidth = "width='" & Format(100 / NumColumns, "0.0") & "%'"

        For Each strCellData In strArray
            ' Blank entries, including the Nothing slots left at the end of arrays grown by
            ' GetBacklinks, are skipped and take no cell.
            If Trim(strCellData) <> "" Then
                If Not IsUrls Then
                    strData = strData & vbTab & "<td " & strWidth & ">" & strCellData & "<br></td>" & vbNewLine
                Else
                    If LCase(Left(strCellData, 4)) = "ttp:" Then
                        strCellData = "h" & strCellData
                    End If

                    ' Entries containing "google.com", compared case-sensitively, are skipped
                    ' before the column counter moves, so they take no cell.
                    If InStr(strCellData, "google.com", CompareMethod.Binary) > 0 Then
                        'don't add this link
                        Continue For
                    Else
                        ' The url is HTML-encoded for the href attribute, and the title and
                        ' description pass through EncodePageText before going into the cell.
                        strData = strData & vbTab & "<td " & strWidth & "><a href=""" & System.Net.WebUtility.HtmlEncode(strCellData) & """><strong>"
                        strData = strData & EncodePageText(GetPageTitle(strCellData)) & "</strong></a><br><i>"
                        strData = strData & EncodePageText(GetPageDescription(strCellData)) & "</i><br>&nbsp;</td>" & vbNewLine
                    End If
                End If

                x = x + 1
                ' After NumColumns cells the row is closed and a new one opened. When the number
                ' of cells is an exact multiple of NumColumns, the closing "</tr>" below ends an
                ' empty last row.
                If x = NumColumns Then
                    strData = strData & "</tr>" & vbNewLine & "<tr valign='top'>"
                    x = 0
                End If

            End If
        Next

        strData = strData & "</tr>"

        Return strData

    End Function

    Private Function EncodePageText(ByVal strText As String) As String

        ' Decoding before encoding keeps already-escaped text from being escaped twice. For
        ' example, "&amp;" stays "&amp;" and does not become "&amp;amp;".
        Return System.Net.WebUtility.HtmlEncode(System.Net.WebUtility.HtmlDecode(strText))

    End Function

    ''' <summary>
    ''' Returns the text between a page's "&lt;title&gt;" and "&lt;/title&gt;", matched without
    ''' regard to case, or the url itself when the page has no "&lt;title&gt;" tag. If the closing
    ''' tag is missing the title ends at the next "&lt;", and a title tag carrying attributes is not
    ''' matched.
    ''' </summary>
    Public Function GetPageTitle(ByVal strUrl As String) As String

        Dim Up As New clsUrlParser
        Dim strPage As String = Up.GetPageHTML2(strUrl, 5)
        Dim lngFirst As Integer
        Dim lngSecond As Integer

        lngFirst = InStr(strPage, "<title>", CompareMethod.Text)

        If lngFirst = 0 Then
            strPage = strUrl
        Else

            lngSecond = InStr(strPage, "</title>", CompareMethod.Text)

            If lngSecond = 0 Then
                lngSecond = InStr(lngFirst + 1, strPage, "<", CompareMethod.Binary)
            End If

            ' The title starts seven characters after "<title>" begins: for "<title>Home</title>"
            ' at position 1 the closing tag is at 12, so Mid(8, 4) gives "Home".
            strPage = Mid(strPage, lngFirst + 7, lngSecond - lngFirst - 7)

        End If

        Up = Nothing

        Return strPage

    End Function

    ''' <summary>
    ''' Returns the content of the page's description meta tag, or "" when there is none. Each
    ''' "&lt;meta" tag is cut up to its next "&gt;" and split by SplitMetaTag; the name is compared
    ''' without regard to case, and when several description tags exist the last one wins.
    ''' </summary>
    Public Function GetPageDescription(ByVal strUrl As String) As String

        Dim Up As New clsUrlParser
        Dim strPage As String = Up.GetPageHTML2(strUrl, 5)
        Dim lngFirst, lngSecond As Integer
        Dim strMetaName, strMetaValue, strPageData, strDescription As String

        strDescription = ""

        lngFirst = InStr(strPage, "<meta", CompareMethod.Text)

        While lngFirst > 0
            ' The chunk passed on excludes the ">", which lets SplitMetaTag read an unquoted value
            ' to the end of the chunk.
            lngSecond = InStr(lngFirst, strPage, ">", CompareMethod.Text)
            strPageData = Mid(strPage, lngFirst, lngSecond - lngFirst)
            SplitMetaTag(strPageData, strMetaName, strMetaValue)

            If UCase(strMetaName) = "DESCRIPTION" Then
                strDescription = strMetaValue
            End If

            ' The next search starts at the previous ">", so each meta tag is visited once.
            lngFirst = InStr(lngSecond, strPage, "<meta", CompareMethod.Text)
        End While

        Up = Nothing

        Return strDescription

    End Function

    Public Function CreatePurchaseLinks(ByVal strKeyword As String) As String

    End Function

    Private Function GenerateAmazonLink(ByVal strUrl As String) As String

    End Function

End Module
