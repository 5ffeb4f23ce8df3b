Imports System.Collections.Specialized
Imports System.Configuration
Imports System.Net

''' <summary>
''' Error reports from the helpers, posted to the report address of the calling program's
''' .config (appSettings key "ErrorReportUrl").
''' </summary>
Public Module DebugHelpers

    ''' <summary>
    ''' True when the report server took the report; False when no address is set or the post
    ''' fails.
    ''' </summary>
    Public Function SubmitError(ByVal lngNumber As Long, ByVal strDescription As String, ByVal strFunction As String, ByVal strDetail As String) As Boolean
        Dim strUrl As String = ConfigurationManager.AppSettings("ErrorReportUrl")
        Dim nvcReport As New NameValueCollection

        If strUrl = "" Then Return False

        nvcReport.Add("number", lngNumber)
        nvcReport.Add("description", strDescription)
        nvcReport.Add("function", strFunction)
        nvcReport.Add("detail", strDetail)

        Try
            Using wcPost As New WebClient
                wcPost.UploadValues(strUrl, nvcReport)
            End Using
            Return True
        Catch ex As WebException
            Return False
        End Try
    End Function

End Module
