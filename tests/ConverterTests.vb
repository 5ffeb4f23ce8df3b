Imports System.IO
Imports Text_to_Image_Converter

''' <summary>The Text to Image Converter, driven through its form as a user drives it.</summary>
Public Class ConverterTests

    Private Const strProduct As String = "TextToImageConverter-ImageMentor"
    ''' <summary>
    ''' Each test instance gets its own folder under strWork, named by a fresh GUID in "N" form (32
    ''' hex digits, no hyphens), so the files of one test never collide with another's.
    ''' </summary>
    Private ReadOnly strDir As String = Path.Combine(strWork, Guid.NewGuid().ToString("N"))
    Private ui As UiDriver

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test; the folder must
    ''' exist before any test writes its source or output files into it.
    ''' </summary>
    Public Sub New()
        StartWeb()
        Directory.CreateDirectory(strDir)
    End Sub

    ''' <summary>
    ''' The test body runs on the UI thread with a fresh UiDriver, so dialog actions queued by an
    ''' earlier test cannot reach this one.
    ''' </summary>
    Private Sub RunUi(ByVal aTest As Action)
        UiDriver.OnUiThread(Sub()
                                ui = New UiDriver
                                aTest()
                            End Sub)
    End Sub

    ''' <summary>A first start: the licence dialog (closed), then the form.</summary>
    Private Function StartForm(Optional ByVal strFirstRun As String = Nothing, Optional ByVal aDialog As Action(Of Form) = Nothing) As Form1
        ' DeleteSetting throws ArgumentException when the product has no saved section yet.
        ' Clearing the section removes both FirstRun and Key, so the licensing client starts
        ' unregistered with a new evaluation.
        Try
            DeleteSetting(strProduct)
        Catch ex As ArgumentException
        End Try
        ' A given first-run date is written before the form exists, so the evaluation counts from
        ' that date instead of from today.
        If strFirstRun IsNot Nothing Then SaveSetting(strProduct, "License", "FirstRun", strFirstRun)
        Dim f As New Form1
        ' The dialog action is handed to ui before Show, because the licence dialog comes up as
        ' the form is shown; by default it only clicks Close.
        ui.ThenDo(If(aDialog, Sub(frm) UiDriver.ClickButton(frm, "Close")))
        f.Show()
        Return f
    End Function

    Private Sub PickFile(ByVal frm As Form, ByVal strFile As String, ByVal strButton As String)
        Dim ctl As Control
        For Each ctl In frm.Controls
            ' Only an editable combo box (DropDown style) receives the path, which leaves
            ' drop-down lists such as a file-type box unchanged.
            If TypeOf ctl Is ComboBox AndAlso CType(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then ctl.Text = strFile
        Next
        UiDriver.ClickButton(frm, strButton)
    End Sub

    ''' <summary>Writes the lines as the source file and runs Process; returns the page files.</summary>
    Private Function ProcessLines(ByVal f As Form1, ByVal strLines As String, Optional ByVal iDpi As Integer = 72) As String()
        ' A new output folder for every run means GetFiles returns only the pages that this run
        ' wrote.
        Dim strOut As String = Path.Combine(strDir, "out" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strOut)
        File.WriteAllText(Path.Combine(strDir, "source.txt"), strLines)
        f.txtSourceFile.Text = Path.Combine(strDir, "source.txt")
        f.txtOutputFolder.Text = strOut
        f.txtDpi.Value = iDpi
        ' The OK click is handed to ui before Process is clicked, for the message box that
        ' processing opens.
        ui.ThenClick("OK")
        f.cmdProcess.PerformClick()
        Dim strFiles() As String = Directory.GetFiles(strOut)
        ' Directory.GetFiles promises no order; sorting by name lets callers take element 0 as the
        ' first page.
        Array.Sort(strFiles)
        Return strFiles
    End Function

    ''' <summary>The rows of the page's top left corner, "#" where a row holds text, "." where it is blank.</summary>
    Private Shared Function InkRows(ByVal bmpPage As Image) As String
        ' A row counts as ink when any pixel in its first 120 columns has a red value under 250. A
        ' page with two separate text lines therefore gives a string such as "..###...###..",
        ' which the tests match with ^\.*#+\.+#+\.*$.
        Dim strRows As String = ""
        Using bmp As New Bitmap(bmpPage)
            For y As Integer = 0 To 119
                Dim bInk As Boolean = False
                For x As Integer = 0 To 119
                    If bmp.GetPixel(x, y).R < 250 Then bInk = True
                Next
                strRows &= If(bInk, "#", ".")
            Next
        End Using
        Return strRows
    End Function

    ''' <summary>A button that a user can reach: wholly inside the client area of its page or form.</summary>
    Private Shared Sub AssertOnItsPage(ByVal cmdButton As Button)
        ' Bounds are in the parent's client coordinates, so a button that is even partly clipped
        ' fails, and the failure message names the button and its bounds.
        Assert.True(cmdButton.Parent.ClientRectangle.Contains(cmdButton.Bounds), cmdButton.Name & " at " & cmdButton.Bounds.ToString())
    End Sub

    <Fact>
    Public Sub FirstStartShowsTheLicenceDialogThenTheForm()
        RunUi(Sub()
        Dim strStatus As String = ""
        ' With no first-run date given, the evaluation starts today. The status is read inside the
        ' dialog action because the label is gone once Close is clicked.
        Dim f As Form1 = StartForm(, Sub(frm)
                                         strStatus = frm.Controls("lblStatus").Text
                                         UiDriver.ClickButton(frm, "Close")
                                     End Sub)
        ' On the first day DateDiff gives 0, so the days remaining equal the evaluation's full 30
        ' days.
        Assert.Equal("Evaluation: 30 days left", strStatus)
        Assert.True(f.Visible)
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub AnExpiredEvaluationEndsTheProgram()
        ' In an application domain of its own, as the program's exit ends that domain's windows.
        Dim adsSetup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile}
        ' The new domain gets the same base directory and .config as the test, so the program
        ' reads the same appSettings there.
        Dim adExpired As AppDomain = AppDomain.CreateDomain("Expired", Nothing, adsSetup)
        UiDriver.OnUiThread(Sub() adExpired.DoCallBack(AddressOf StartExpired))
        ' The expired run's results come back as plain values through the domain's data slots,
        ' which StartExpired fills.
        Assert.Equal("Your evaluation license has expired.  This application will now exit.", adExpired.GetData("Message"))
        Assert.False(CBool(adExpired.GetData("Visible")))
        AppDomain.Unload(adExpired)
    End Sub

    ''' <summary>
    ''' This method is Shared, so the callback does not need the test instance in the other domain.
    ''' </summary>
    Private Shared Sub StartExpired()
        Dim ui As New UiDriver
        Dim f As New Form1
        Try
            DeleteSetting(strProduct)
        Catch ex As ArgumentException
        End Try
        ' A first run 31 days back leaves 30 - 31 = -1 days, which is not above 0, so the
        ' evaluation counts as expired.
        SaveSetting(strProduct, "License", "FirstRun", Format(Now.AddDays(-31), "yyyy-MM-dd"))
        ' Close dismisses the licence dialog; OK then dismisses the expiry message, whose text
        ' becomes Messages(0).
        ui.ThenClick("Close").ThenClick("OK")
        Application.Run(f)
        AppDomain.CurrentDomain.SetData("Message", ui.Messages(0))
        AppDomain.CurrentDomain.SetData("Visible", f.Visible)
    End Sub

    <Fact>
    Public Sub ViewLicensingSendsTheKeyAndShowsTheRefusal()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        ui.ThenClick("Register").ThenClick("OK")
        ui.ThenDo(Sub(frm)
                      frm.Controls("txtKey").Text = "ABCD-1234"
                      UiDriver.ClickButton(frm, "Register")
                  End Sub).ThenClick("OK").ThenClick("Close")
        f.MenuItem7.PerformClick()
        Assert.Equal({"Please enter a license key.", "The license key was not accepted. This copy is not registered."}, ui.Messages.ToArray())
        ' A refused key is never saved, so the Key setting stays empty.
        Assert.Equal("", GetSetting(strProduct, "License", "Key", ""))
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub BrowsePicksTheSourceTheOverlayAndTheOutputFolder()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        Dim strFile As String = Path.Combine(strDir, "pick.txt")
        File.WriteAllText(strFile, "x")

        Dim strOverlay As String = Path.Combine(strDir, "form.PNG")
        Using bmp As New Bitmap(10, 10)
            bmp.Save(strOverlay, Imaging.ImageFormat.Png)
        End Using
        f.TabControl1.SelectedTab = f.TabPage5
        ui.ThenDo(Sub(frm) PickFile(frm, strOverlay, "Open"))
        AssertOnItsPage(f.cmdBrowse_FormOverlay)
        f.cmdBrowse_FormOverlay.PerformClick()
        Assert.Equal(strOverlay, f.txtFormOverlay.Text)

        ui.ThenDo(Sub(frm) PickFile(frm, strFile, "Open"))
        AssertOnItsPage(f.cmdBrowse_Source)
        f.cmdBrowse_Source.PerformClick()
        Assert.Equal(strFile, f.txtSourceFile.Text)

        ' Cancel keeps the overlay, not the file the shared dialog picked last.
        f.TabControl1.SelectedTab = f.TabPage5
        ' Cancelling the overlay dialog must keep the earlier overlay, even though the same dialog
        ' last picked the source file.
        ui.ThenClick("Cancel")
        f.cmdBrowse_FormOverlay.PerformClick()
        Assert.Equal(strOverlay, f.txtFormOverlay.Text)

        f.TabControl1.SelectedTab = f.TabPage3
        ' The folder browser is only confirmed with OK, so the path it returns is set here
        ' beforehand.
        f.FolderBrowserDialog1.SelectedPath = strDir
        ui.ThenClick("OK")
        AssertOnItsPage(f.cmdBrowseOutputFolder)
        f.cmdBrowseOutputFolder.PerformClick()
        Assert.Equal(strDir, f.txtOutputFolder.Text)
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub FontSampleTextAndBackgroundColourChange()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        f.TabControl1.SelectedTab = f.TabPage2
        ui.ThenDo(Sub(frm)
                      For Each ctl As Control In frm.Controls
                          If TypeOf ctl Is ListBox AndAlso CType(ctl, ListBox).FindStringExact("20") >= 0 Then CType(ctl, ListBox).SelectedIndex = CType(ctl, ListBox).FindStringExact("20")
                      Next
                      UiDriver.ClickButton(frm, "OK")
                  End Sub)
        AssertOnItsPage(f.cmdChangeFont)
        f.cmdChangeFont.PerformClick()
        Assert.Equal(20.0F, f.txtPreview.Font.Size)

        ui.ThenDo(Sub(frm)
                      UiDriver.FindControl(Of TextBox)(frm).Text = "Hello pages"
                      UiDriver.ClickButton(frm, "OK")
                  End Sub)
        ' OnDoubleClick is protected, so it is called through reflection; this raises the
        ' preview's double-click handler without a real mouse event.
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtPreview, {EventArgs.Empty})
        Assert.Equal("Hello pages", f.txtPreview.Text)

        ui.ThenDo(Sub(frm)
                      ' The colour is set inside the dialog action, just before OK, so the form
                      ' reads red from ColorDialog1 after the dialog closes.
                      f.ColorDialog1.Color = Color.Red
                      UiDriver.ClickButton(frm, "OK")
                  End Sub)
        f.TabControl1.SelectedTab = f.TabPage5
        AssertOnItsPage(f.cmdBackColor)
        f.cmdBackColor.PerformClick()
        Assert.Equal(Color.Red.ToArgb(), f.picBackColor.BackColor.ToArgb())
        Assert.Equal(Color.Red.ToArgb(), f.txtPreview.BackColor.ToArgb())
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub PageSeparationModesShowTheirBoxesAndSplitPages()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        ' The seven lines hold "END" twice. The test expects the lower-case "end" set below to
        ' split at those lines: after them gives a1 a2 END | b1 b2 END | c1, and before them gives
        ' a1 a2 | END b1 b2 | END c1, three pages either way.
        Dim strText As String = "a1" & vbCrLf & "a2" & vbCrLf & "END" & vbCrLf & "b1" & vbCrLf & "b2" & vbCrLf & "END" & vbCrLf & "c1" & vbCrLf

        ' The form feed, Chr(12), at the start of "b1" opens page 2.
        Dim strPages() As String = ProcessLines(f, "a1" & vbCrLf & Chr(12) & "b1" & vbCrLf & "b2" & vbCrLf)
        Assert.Equal(2, strPages.Length)
        ' Page 2 starts with the held line, drawn without its form feed.
        Assert.Equal(File.ReadAllBytes(ProcessLines(f, "b1" & vbCrLf & "b2" & vbCrLf)(0)), File.ReadAllBytes(strPages(1)))

        f.optPageSeperation_AfterString.Checked = True
        Assert.True(f.txtSeperationString.Visible)
        f.txtSeperationString.Text = "end"
        Assert.Equal(3, ProcessLines(f, strText).Length)

        f.optPageSeperation_BeforeString.Checked = True
        Assert.True(f.txtSeperationString.Visible)
        Assert.Equal(3, ProcessLines(f, strText).Length)

        f.optPageSeperation_NumLines.Checked = True
        Assert.True(f.txtNumLines.Visible)
        f.txtNumLines.Value = 3
        ' 7 lines at 3 a page: 3 pages, the last with one line.
        Assert.Equal(3, ProcessLines(f, strText).Length)

        f.optPageSeperation_FF.Checked = True
        ' Form-feed mode needs neither a separation string nor a line count, so both boxes are
        ' hidden.
        Assert.False(f.txtSeperationString.Visible)
        Assert.False(f.txtNumLines.Visible)
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub PreviewShowsTheFirstPage()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        ' The third line starts with a form feed, so page 1 holds only the first two lines. "W|g"
        ' reaches from the cap height down to the descender, so each line shows as one full band
        ' of ink.
        File.WriteAllText(Path.Combine(strDir, "source.txt"), "W|g" & vbCrLf & "W|g" & vbCrLf & Chr(12) & "W|g" & vbCrLf)
        f.txtSourceFile.Text = Path.Combine(strDir, "source.txt")
        ' At 100 DPI the 11 by 8.5 inch page is 1100 by 850 pixels.
        f.txtDpi.Value = 100
        f.txtLineSpacing.Value = 3
        f.cmdPreview.PerformClick()
        Dim frm As frmPreview = Application.OpenForms.OfType(Of frmPreview)().Last()
        Assert.True(frm.Visible)
        Assert.Equal(New Size(1100, 850), frm.PictureBox1.Image.Size)
        ' Two lines that do not overlap; the form-feed line opens the next page.
        Assert.Matches("^\.*#+\.+#+\.*$", InkRows(frm.PictureBox1.Image))
        frm.Close()
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub ProcessWritesNumberedPagesInEveryFormat()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        Dim strFormat As String
        ' Prefix "pg", suffix "_x" and a page number padded to 3 digits give names such as
        ' PG001_X.PNG; upper-casing makes the check independent of the case the program writes.
        f.txtFilename_Prefix.Text = "pg"
        f.txtFilename_Suffix.Text = "_x"
        f.txtPageCountLength.Value = 3
        For Each strFormat In {"BMP", "EMF", "EXIF", "GIF", "JPG", "PNG", "TIF", "WMF"}
            f.txtImageFormat.Text = strFormat
            Dim strFiles() As String = ProcessLines(f, "one" & vbCrLf & Chr(12) & "two" & vbCrLf & "three" & vbCrLf)
            Assert.Equal({"PG001_X." & strFormat, "PG002_X." & strFormat}, strFiles.Select(Function(s) Path.GetFileName(s).ToUpper()).ToArray())
        Next
        ' The status panel must be hidden again once processing has finished.
        Assert.False(f.pnlStatus.Visible)
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub PagesCarryTheTextColourOffsetsAndDpi()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        f.txtImageFormat.Text = "PNG"
        f.txtPreview.ForeColor = Color.Blue
        f.picBackColor.BackColor = Color.Yellow
        ' At 72 DPI the text is expected to start near pixel (300, 200), so the check scans x from
        ' 300 to 360 and y from 200 to 215 for blue.
        f.txtLeftOffset.Value = 300
        f.txtTopOffset.Value = 200
        Using bmpPage As New Bitmap(ProcessLines(f, "WWWWWWWW" & vbCrLf)(0))
            Assert.Equal(72 * 11, bmpPage.Width)
            ' Point (100, 100) lies above and to the left of the text, so it must show the yellow
            ' background.
            Assert.Equal(Color.Yellow.ToArgb(), bmpPage.GetPixel(100, 100).ToArgb())
            Dim bFound As Boolean = False
            For x As Integer = 300 To 360
                For y As Integer = 200 To 215
                    ' High blue with low red picks out the blue text; yellow fails this test
                    ' because its red is 255.
                    If bmpPage.GetPixel(x, y).B > 200 AndAlso bmpPage.GetPixel(x, y).R < 100 Then bFound = True
                Next
            Next
            Assert.True(bFound)
        End Using

        ' At the default 200 DPI the lines step by their height in pixels and do not overlap.
        f.txtLeftOffset.Value = 10
        f.txtTopOffset.Value = 10
        f.txtLineSpacing.Value = 3
        Using bmpPage As New Bitmap(ProcessLines(f, "W|g" & vbCrLf & "W|g" & vbCrLf, 200)(0))
            Assert.Matches("^\.*#+\.+#+\.*$", InkRows(bmpPage))
        End Using
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub SavedDefinitionLoadsBackEverySetting()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        Dim strDef As String = Path.Combine(strDir, "page.imdef")
        f.optPageSeperation_NumLines.Checked = True
        f.txtNumLines.Value = 12
        f.txtPreview.ForeColor = Color.FromArgb(255, 10, 20, 30)
        f.txtPreview.Font = New Font("DejaVu Sans", 14, FontStyle.Bold)
        f.picBackColor.BackColor = Color.Yellow
        f.txtDpi.Value = 150
        f.txtTopOffset.Value = 33
        f.txtFilename_Prefix.Text = "p"
        f.txtImageFormat.Text = "PNG"
        ui.ThenDo(Sub(frm) PickFile(frm, strDef, "Save")).ThenClick("OK")
        f.MenuItem3.PerformClick()
        f.Close()

        ' A new form is started with the settings cleared, so every value checked below can only
        ' have come from the definition file.
        f = StartForm()
        ui.ThenDo(Sub(frm) PickFile(frm, strDef, "Open")).ThenClick("OK")
        f.MenuItem2.PerformClick()
        Assert.True(f.optPageSeperation_NumLines.Checked)
        ' NumericUpDown.Value is a Decimal, hence the D literals.
        Assert.Equal(12D, f.txtNumLines.Value)
        Assert.Equal(Color.FromArgb(255, 10, 20, 30).ToArgb(), f.txtPreview.ForeColor.ToArgb())
        Assert.Equal(Color.Yellow.ToArgb(), f.picBackColor.BackColor.ToArgb())
        Assert.Equal(14.0F, f.txtPreview.Font.Size)
        Assert.True(f.txtPreview.Font.Bold)
        Assert.Equal(150D, f.txtDpi.Value)
        Assert.Equal(33D, f.txtTopOffset.Value)
        Assert.Equal("p", f.txtFilename_Prefix.Text)
        Assert.Equal("PNG", f.txtImageFormat.Text)
        f.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub ExitClosesTheForm()
        RunUi(Sub()
        Dim f As Form1 = StartForm()
        f.MenuItem5.PerformClick()
        Assert.False(f.Visible)
              End Sub)
    End Sub

End Class
