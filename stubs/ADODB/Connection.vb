' Stand-in for ADODB (a COM library that NuGet does not serve and Mono cannot load).
' Only the members that modHelpers calls, handing the SQL to SQLite through Mono.Data.Sqlite.
' The connection string is SQLite's, for example "Data Source=helpers.db".
Imports System.Text.RegularExpressions

Public Class Connection

    Private dbCon As SqliteConnection

    Public Sub Open(ByVal ConString As String)
        dbCon = New SqliteConnection(ConString)
        dbCon.Open()
    End Sub

    ''' <summary>
    ''' Runs any statement. A query's rows are all read here and the statement released at once,
    ''' so a second connection to the same file can write while this Recordset is still open.
    ''' </summary>
    Public Function Execute(ByVal strSql As String) As Recordset
        Dim rs As New Recordset
        Dim i As Integer

        Using cmd As New SqliteCommand(ConvertJetDates(strSql), dbCon)
            Using rdr As SqliteDataReader = cmd.ExecuteReader()
                For i = 0 To rdr.FieldCount - 1
                    rs.Names.Add(rdr.GetName(i))
                Next
                While rdr.Read()
                    Dim objRow(rdr.FieldCount - 1) As Object
                    rdr.GetValues(objRow)
                    rs.Rows.Add(objRow)
                End While
            End Using
        End Using

        Return rs
    End Function

    Public Sub Close()
        If dbCon IsNot Nothing Then dbCon.Close()
        dbCon = Nothing
    End Sub

    ' Jet writes dates as #literal#; SQLite takes them as text, here 'yyyy-MM-dd HH:mm:ss'.
    ' A pair of # whose contents is no date, or that stands inside a quoted value, is left as it is.
    Private Function ConvertJetDates(ByVal strSql As String) As String
        Return Regex.Replace(strSql, "'[^']*'|#([^#']+)#", AddressOf ConvertJetDate)
    End Function

    Private Function ConvertJetDate(ByVal m As Match) As String
        Dim dtValue As Date
        If m.Groups(1).Success AndAlso Date.TryParse(m.Groups(1).Value, dtValue) Then
            Return "'" & Format(dtValue, "yyyy-MM-dd HH:mm:ss") & "'"
        End If
        Return m.Value
    End Function

End Class
