''' <summary>
''' Answers the windows that the code under test waits on (MsgBox, InputBox, dialogs), as a user
''' would: each handler runs on the next modal window that opens, in order.
''' </summary>
Friend Class UiDriver

    Private colHandlers As New Queue(Of Action(Of Form))
    Private WithEvents tmrPoll As New Timer With {.Interval = 250}
    Private frmLast As Form
    Private frmSeen As Form
    ''' <summary>The texts of the message boxes answered, in order.</summary>
    Friend Messages As New List(Of String)

    Friend Function ThenDo(ByVal aHandler As Action(Of Form)) As UiDriver
        If colHandlers.Count = 0 Then frmLast = Nothing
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
        ' A window answered and since closed may open again (a dialog component is reused).
        If frmLast IsNot Nothing AndAlso (frmLast.IsDisposed OrElse Not frmLast.Visible) Then frmLast = Nothing
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            frm = Application.OpenForms(i)
            If frm.Modal AndAlso frm IsNot frmLast AndAlso frm.Visible Then
                ' A window is answered once it has stood for a whole tick, as a user sees it.
                If frm IsNot frmSeen Then frmSeen = frm : Exit Sub
                frmLast = frm
                frmSeen = Nothing
                Dim fldText = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                If fldText IsNot Nothing Then Messages.Add(fldText.GetValue(frm))
                ' Run after this tick, so that a window the handler opens is answered too.
                Dim aHandler As Action(Of Form) = colHandlers.Dequeue()
                Dim tmrOnce As New Timer With {.Interval = 1}
                AddHandler tmrOnce.Tick, Sub()
                                             tmrOnce.Dispose()
                                             aHandler(frm)
                                         End Sub
                tmrOnce.Start()
                Exit Sub
            End If
        Next
    End Sub

    Private Shared colWork As New Concurrent.BlockingCollection(Of Action)
    Private Shared thUi As Threading.Thread

    ''' <summary>
    ''' Runs a test's window work on the one thread that holds all the windows (Mono's forms keep
    ''' to the thread that made them), and hands its failure back.
    ''' </summary>
    Friend Shared Sub OnUiThread(ByVal aWork As Action)
        Dim exFailure As Exception = Nothing
        Dim evDone As New Threading.ManualResetEvent(False)
        If thUi Is Nothing Then
            thUi = New Threading.Thread(Sub()
                                            For Each aNext As Action In colWork.GetConsumingEnumerable()
                                                aNext()
                                            Next
                                        End Sub)
            thUi.IsBackground = True
            thUi.SetApartmentState(Threading.ApartmentState.STA)
            thUi.Start()
        End If
        colWork.Add(Sub()
                        Try
                            aWork()
                        Catch ex As Exception
                            exFailure = ex
                        End Try
                        evDone.Set()
                    End Sub)
        evDone.WaitOne()
        If exFailure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(exFailure).Throw()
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
