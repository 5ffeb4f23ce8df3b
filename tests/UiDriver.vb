''' <summary>
''' Answers the windows that the code under test waits on (MsgBox, InputBox, dialogs), as a user
''' would: each handler runs on the next modal window that opens, in order.
''' </summary>
Friend Class UiDriver

    Private colHandlers As New Queue(Of Action(Of Form))
    Private WithEvents tmrPoll As New Timer With {.Interval = 50}
    Private frmLast As Form
    ''' <summary>The texts of the message boxes answered, in order.</summary>
    Friend Messages As New List(Of String)

    Friend Function ThenDo(ByVal aHandler As Action(Of Form)) As UiDriver
        colHandlers.Enqueue(aHandler)
        tmrPoll.Start()
        Return Me
    End Function

    ''' <summary>Clicks the button of that text on the next modal window.</summary>
    Friend Function ThenClick(ByVal strButton As String) As UiDriver
        Return ThenDo(Sub(frm) ClickButton(frm, strButton))
    End Function

    Private Sub tmrPoll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPoll.Tick
        Dim frm As Form
        If colHandlers.Count = 0 Then tmrPoll.Stop() : Exit Sub
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            frm = Application.OpenForms(i)
            If frm.Modal AndAlso frm IsNot frmLast AndAlso frm.Visible Then
                frmLast = frm
                Dim fldText = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                If fldText IsNot Nothing Then Messages.Add(fldText.GetValue(frm))
                colHandlers.Dequeue()(frm)
                Exit Sub
            End If
        Next
    End Sub

    Friend Shared Function FindControl(Of T As Control)(ByVal ctlParent As Control, Optional ByVal strText As String = Nothing) As T
        Dim ctl As Control
        For Each ctl In ctlParent.Controls
            If TypeOf ctl Is T AndAlso (strText Is Nothing OrElse ctl.Text.Replace("&", "") = strText) Then Return ctl
            Dim ctlFound As T = FindControl(Of T)(ctl, strText)
            If ctlFound IsNot Nothing Then Return ctlFound
        Next
        Return Nothing
    End Function

    Friend Shared Sub ClickButton(ByVal frm As Form, ByVal strButton As String)
        FindControl(Of Button)(frm, strButton).PerformClick()
    End Sub

End Class
