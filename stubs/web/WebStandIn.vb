' Stand-in for the web that the library reads (search, directory, traffic-rank, keyword and
' page-rank pages), for the helpers' error-report server and for the licensing server; none of
' them can be reached here. It listens on a loopback port and answers as an HTTP proxy would:
'   GET  any URL      -> the page file for that URL in the pages folder, or 404
'   POST .../report   -> the posted report is appended to the report file; 200 "OK"
'   POST .../license  -> 403 "REFUSED": every licence request is refused
' The page file for http://host/path?query is named PageFileName(url): Uri.EscapeDataString of
' host, path and query. It holds no answers of its own: a test or a run writes the page files.
' Start: mono web.exe PORT PAGES_FOLDER REPORT_FILE
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Module WebStandIn

    Private strPages As String
    Private strReports As String

    Public Sub Main(ByVal args() As String)
        Dim tlListener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        tlListener.Start()
        Serve(tlListener, args(1), args(2))
    End Sub

    ''' <summary>Starts answering on a background thread.</summary>
    Public Sub Start(ByVal lngPort As Integer, ByVal strPagesFolder As String, ByVal strReportFile As String)
        Dim tlListener As New TcpListener(IPAddress.Loopback, lngPort)
        tlListener.Start()
        Dim thServe As New Threading.Thread(Sub() Serve(tlListener, strPagesFolder, strReportFile))
        thServe.IsBackground = True
        thServe.Start()
    End Sub

    Public Function PageFileName(ByVal strUrl As String) As String
        Dim uriPage As New Uri(strUrl)
        Return Uri.EscapeDataString(uriPage.Host & uriPage.PathAndQuery)
    End Function

    Private Sub Serve(ByVal tlListener As TcpListener, ByVal strPagesFolder As String, ByVal strReportFile As String)
        strPages = strPagesFolder
        strReports = strReportFile
        Do
            Using tcClient As TcpClient = tlListener.AcceptTcpClient()
                Try
                    Answer(tcClient.GetStream())
                Catch ex As IOException
                End Try
            End Using
        Loop
    End Sub

    Private Sub Answer(ByVal nsClient As NetworkStream)
        Dim strRequest() As String = ReadLine(nsClient).Split(" "c)
        Dim strLine As String
        Dim lngLength As Integer = 0
        Dim strHost As String = "localhost"
        Dim strUrl, strPageFile As String

        Do
            strLine = ReadLine(nsClient)
            If strLine.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then lngLength = CInt(strLine.Substring(15).Trim())
            If strLine.StartsWith("Host:", StringComparison.OrdinalIgnoreCase) Then strHost = strLine.Substring(5).Trim()
            If strLine.Equals("Expect: 100-continue", StringComparison.OrdinalIgnoreCase) Then
                Dim bytContinue() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                nsClient.Write(bytContinue, 0, bytContinue.Length)
            End If
        Loop Until strLine = ""

        Dim bytBody(lngLength - 1) As Byte
        Dim lngRead As Integer = 0
        While lngRead < lngLength
            lngRead += nsClient.Read(bytBody, lngRead, lngLength - lngRead)
        End While

        ' A proxy gets the whole URL; a direct request only the path.
        strUrl = strRequest(1)
        If strUrl.StartsWith("/") Then strUrl = "http://" & strHost & strUrl
        strPageFile = Path.Combine(strPages, PageFileName(strUrl))

        If strRequest(0) = "POST" AndAlso strUrl.EndsWith("/license") Then
            Reply(nsClient, "403 Forbidden", Encoding.UTF8.GetBytes("REFUSED"))
        ElseIf strRequest(0) = "POST" AndAlso strUrl.EndsWith("/report") Then
            File.AppendAllText(strReports, Encoding.UTF8.GetString(bytBody) & vbLf)
            Reply(nsClient, "200 OK", Encoding.UTF8.GetBytes("OK"))
        ElseIf File.Exists(strPageFile) Then
            Reply(nsClient, "200 OK", File.ReadAllBytes(strPageFile))
        Else
            Reply(nsClient, "404 Not Found", Encoding.UTF8.GetBytes("Not Found"))
        End If
    End Sub

    Private Sub Reply(ByVal nsClient As NetworkStream, ByVal strStatus As String, ByVal bytBody() As Byte)
        Dim bytHead() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & strStatus & vbCrLf & "Content-Type: text/html" & vbCrLf & "Content-Length: " & bytBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        nsClient.Write(bytHead, 0, bytHead.Length)
        nsClient.Write(bytBody, 0, bytBody.Length)
    End Sub

    Private Function ReadLine(ByVal nsClient As NetworkStream) As String
        Dim sbLine As New StringBuilder
        Dim iByte As Integer = nsClient.ReadByte()
        While iByte <> -1 AndAlso iByte <> 10
            If iByte <> 13 Then sbLine.Append(ChrW(iByte))
            iByte = nsClient.ReadByte()
        End While
        Return sbLine.ToString()
    End Function

End Module
