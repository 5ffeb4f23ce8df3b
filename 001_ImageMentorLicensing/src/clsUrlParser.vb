Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Fetches pages and collects the links (the href of each anchor) that a page holds.
''' </summary>
Public Class clsUrlParser

    Private colKnownUrls As New List(Of String)

    ''' <summary>The links found by the last ParseUrls, each URL once.</summary>
    Public ReadOnly Property KnownUrls() As List(Of String)
        Get
            Return colKnownUrls
        End Get
    End Property

    Public ReadOnly Property KnownUrlCount() As Integer
        Get
            Return colKnownUrls.Count
        End Get
    End Property

    Public Function GetPageHTML(ByVal strUrl As String) As String
        ' 100 seconds is the web request's own default wait.
        Return GetPageHTML2(strUrl, 100)
    End Function

    ''' <summary>
    ''' The page's HTML, giving up after lngSeconds. A fetch that fails returns "".
    ''' </summary>
    Public Function GetPageHTML2(ByVal strUrl As String, ByVal lngSeconds As Integer) As String
        Try
            Dim wrRequest As HttpWebRequest = WebRequest.Create(strUrl)
            wrRequest.Timeout = lngSeconds * 1000
            wrRequest.ReadWriteTimeout = lngSeconds * 1000
            Using wrResponse As WebResponse = wrRequest.GetResponse()
                Using srPage As New IO.StreamReader(wrResponse.GetResponseStream())
                    Return srPage.ReadToEnd()
                End Using
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Replaces KnownUrls with the links of strHtml. Relative links are made absolute against
    ''' strBaseUrl; query strings stay. The callers pass the trailing Integer and Booleans, which
    ''' nothing here reads.
    ''' </summary>
    Public Sub ParseUrls(ByVal strBaseUrl As String, ByVal strHtml As String, ByVal iLevel As Integer, ByVal bOption1 As Boolean, ByVal bOption2 As Boolean, ByVal bOption3 As Boolean)
        Dim mLink As Match
        Dim strLink As String

        colKnownUrls = New List(Of String)
        If strHtml = "" Then Exit Sub

        For Each mLink In Regex.Matches(strHtml, "<a\s[^>]*?href\s*=\s*(""[^""]*""|'[^']*'|[^\s>]+)", RegexOptions.IgnoreCase)
            strLink = WebUtility.HtmlDecode(mLink.Groups(1).Value.Trim(""""c, "'"c).Trim())
            If strLink = "" Then Continue For

            If Not Regex.IsMatch(strLink, "^[a-z][a-z0-9+.-]*:", RegexOptions.IgnoreCase) Then
                Try
                    strLink = New Uri(New Uri(strBaseUrl), strLink).AbsoluteUri
                Catch ex As UriFormatException
                    Continue For
                End Try
            End If

            If Not colKnownUrls.Contains(strLink) Then colKnownUrls.Add(strLink)
        Next
    End Sub

End Class
