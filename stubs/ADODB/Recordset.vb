' Stand-in for ADODB's Recordset: the rows of one query, read in full (see Connection.vb).
Public Class Recordset

    Friend Names As New List(Of String)
    Friend Rows As New List(Of Object())
    Private lngRow As Integer = 0

    ''' <summary>True when no row is left.</summary>
    Public ReadOnly Property EOF() As Boolean
        Get
            Return lngRow >= Rows.Count
        End Get
    End Property

    ''' <summary>A column of the current row, by position or by name in any case.</summary>
    Public ReadOnly Property Fields(ByVal Index As Object) As Field
        Get
            Dim i As Integer
            If TypeOf Index Is String Then
                i = Names.FindIndex(Function(strName) String.Equals(strName, Index, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException("No column named " & Index)
            Else
                i = CInt(Index)
            End If
            Return New Field(Rows(lngRow)(i))
        End Get
    End Property

    Public Sub MoveNext()
        lngRow += 1
    End Sub

    Public Sub Close()
        Rows.Clear()
    End Sub

End Class

Public Class Field

    Private objValue As Object

    Friend Sub New(ByVal Value As Object)
        objValue = Value
    End Sub

    ''' <summary>NULL comes back as DBNull.</summary>
    Public ReadOnly Property Value() As Object
        Get
            Return objValue
        End Get
    End Property

End Class
