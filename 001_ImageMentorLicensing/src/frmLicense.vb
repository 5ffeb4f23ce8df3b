''' <summary>
''' Shows the licensing client's product name and state, and lets a user send a key. The status text
''' checks registration first, then shows the days left while they are above 0, and otherwise shows
''' the evaluation as expired. A Register click passes the trimmed key to LicensingClient.Register,
''' reports the result in a message box and then refreshes the status.
''' </summary>
Public Class frmLicense

    Private myLicensing As LicensingClient

    Public Sub New(ByVal objLicensing As LicensingClient)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        myLicensing = objLicensing
        Me.lblProduct.Text = myLicensing.ProductName
        ShowStatus()
    End Sub

    Private Sub ShowStatus()
        If myLicensing.IsRegistered = True Then
            Me.lblStatus.Text = "Registered"
        ElseIf myLicensing.EvalDaysRemaining > 0 Then
            Me.lblStatus.Text = "Evaluation: " & myLicensing.EvalDaysRemaining & " days left"
        Else
            Me.lblStatus.Text = "Evaluation expired"
        End If
    End Sub

    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click
        ' An empty or blank key never reaches the licensing server; the user gets a prompt
        ' instead.
        If Trim(Me.txtKey.Text) = "" Then
            MsgBox("Please enter a license key.")
            Exit Sub
        End If

        If myLicensing.Register(Trim(Me.txtKey.Text)) Then
            MsgBox("Thank you, this copy is now registered.")
        Else
            MsgBox("The license key was not accepted. This copy is not registered.")
        End If
        ' The status is refreshed whatever the result, since an accepted key changes IsRegistered.
        ShowStatus()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

End Class
