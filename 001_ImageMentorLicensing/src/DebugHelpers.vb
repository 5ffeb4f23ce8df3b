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
        Dim nvcReport As New NameValueCollection

        nvcReport.Add("number", lngNumber)
        nvcReport.Add("description", strDescription)
        nvcReport.Add("function", strFunction)
        nvcReport.Add("detail", strDetail)

        Return PostToSetting("ErrorReportUrl", nvcReport) IsNot Nothing
    End Function

    ''' <summary>
    ''' Posts the values to the address of an appSettings key of the program's .config; returns the
    ''' server's answer, or Nothing when no address is set or the post fails.
    ''' </summary>
    Friend Function PostToSetting(ByVal strSettingKey As String, ByVal nvcValues As NameValueCollection) As String
        Dim strUrl As String = ConfigurationManager.AppSettings(strSettingKey)

        If strUrl = "" Then Return Nothing

        Try
            Using wcPost As New WebClient
                Return Text.Encoding.UTF8.GetString(wcPost.UploadValues(strUrl, nvcValues))
            End Using
        Catch ex As WebException
            Return Nothing
        End Try
    End Function

End Module
