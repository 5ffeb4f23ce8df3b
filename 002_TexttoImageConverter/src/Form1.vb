Imports System.Drawing.Imaging

Imports ImageMentorLicensing

Public Class Form1

    Dim myLicensing As LicensingClient
    Private bIsDone As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The dialog result is not checked. On cancel, .Font and .Color still hold the values set
    ''' here, so the preview keeps its current font.
    ''' </summary>
    Private Sub cmdChangeFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeFont.Click
        With Me.FontDialog1
            .ShowApply = False
            .Font = Me.txtPreview.Font
            .Color = Me.txtPreview.ForeColor
            .FontMustExist = True
            .ShowColor = True
            .ShowDialog()

            ' txtPreview's font and color are the settings used for rendering and saved in
            ' definitions.
            Me.txtPreview.Font = .Font
            Me.txtPreview.ForeColor = .Color
            Me.txtPreview.Refresh()
        End With
    End Sub

    Private Sub txtPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPreview.Click

    End Sub

    Private Sub txtPreview_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPreview.DoubleClick
        Dim strNewStr As String
        strNewStr = InputBox("What do you want the sample text to say?", "Sample Text", Me.txtPreview.Text)
        ' InputBox returns "" on Cancel, so an empty answer keeps the current text.
        If strNewStr <> "" Then
            Me.txtPreview.Text = strNewStr
            Me.txtPreview.Refresh()
        End If
    End Sub

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        Dim bGoodToWrite As Boolean
        Dim f As Integer

        Dim g As Graphics
        Dim b As Bitmap
        Dim bgBru As SolidBrush
        Dim txBru As SolidBrush
        Dim txColor As System.Drawing.Color
        Dim txFont As System.Drawing.Font
        Dim pt As System.Drawing.PointF


        Dim nPageWidth, nPageHeight As Int32

        ' Page size in pixels is DPI times inches. With the defaults, 200 × 11 = 2200 wide and 200
        ' × 8.5 = 1700 tall. Val gives 0 for text that is not numeric.
        nPageWidth = CInt(Me.txtDpi.Value * Val(Me.txtPageWidth.Text))
        nPageHeight = CInt(Me.txtDpi.Value * Val(Me.txtPageHeight.Text))

        '******************************************************************
        'Grab the background color 
        'and fill the bitmap with the appropriate back ground
        bgBru = New SolidBrush(Me.picBackColor.BackColor)
        b = New Bitmap(nPageWidth, nPageHeight)
        ' This stores the DPI in the bitmap so saved images carry the resolution.
        b.SetResolution(Me.txtDpi.Value, Me.txtDpi.Value)
        g = Graphics.FromImage(b)

        'Overlay or not?
        If Me.txtFormOverlay.Text <> "" Then
            Dim imgOver As New Bitmap(Me.txtFormOverlay.Text)

            ' The overlay is stretched to the full page and replaces the background fill. The
            ' background color applies only when no overlay is set.
            g.DrawImage(imgOver, 0, 0, nPageWidth, nPageHeight)
            imgOver.Dispose()
        Else
            g.FillRectangle(bgBru, 0, 0, nPageWidth, nPageHeight)
        End If

        'Get the text color and point offset
        txColor = Me.txtPreview.ForeColor
        pt = New PointF(Me.txtLeftOffset.Value, Me.txtTopOffset.Value)

        'Set up the text brush and font
        txBru = New SolidBrush(txColor)
        txFont = Me.txtPreview.Font

        bGoodToWrite = True

        'Open source file
        f = FreeFile()
        ' bIsDone is shared with Process and Cancel, so it must be cleared before each loop
        ' starts.
        bIsDone = False
        Dim strBuf As String
        Dim strOldBuf As String
        Dim iLineCount As Int32 = 0

        FileOpen(f, Me.txtSourceFile.Text, OpenMode.Input, OpenAccess.Read, OpenShare.LockWrite)
        ' Preview renders only the first page. The loop stops at the first separator or at end of
        ' file.
        While bIsDone = False
            ' An empty file gives one empty line.
            If EOF(f) = True Then strBuf = "" Else strBuf = LineInput(f)
            iLineCount += 1
            If Me.optPageSeperation_FF.Checked = True Then
                If InStr(strBuf, vbFormFeed) <> 0 Then
                    'Page seperator found, check to see if we already have things ready to go
                    bIsDone = True
                    ' As in Process, the form-feed line opens the next page, so the preview ends
                    ' above it.
                    bGoodToWrite = False
                End If
            ElseIf Me.optPageSeperation_AfterString.Checked = True Then
                ' CompareMethod.Text makes the match case-insensitive. An empty separator string
                ' matches every line.
                If InStr(strBuf, Me.txtSeperationString.Text, CompareMethod.Text) <> 0 Then
                    'Page seperator found, check to see if we already have things ready to go
                    bIsDone = True
                    bGoodToWrite = True
                End If
            ElseIf Me.optPageSeperation_BeforeString.Checked = True Then
                'Might be empty string - will cause us to save on every line
                If InStr(strBuf, Me.txtSeperationString.Text, CompareMethod.Text) <> 0 Then
                    'Page seperator found, check to see if we already have things ready to go
                    bIsDone = True
                    ' In Before mode the matching line is only stored and the loop then ends, so
                    ' the preview shows just the lines above it.
                    bGoodToWrite = False
                End If
            ElseIf Me.optPageSeperation_NumLines.Checked = True Then
                'Seperate using max lines
                If iLineCount = Me.txtNumLines.Value Then
                    'Page seperator found, check to see if we already have things ready to go
                    bIsDone = True
                    bGoodToWrite = True
                End If
            End If

            If bGoodToWrite = True Then
                'We have a line we need to right but we 
                'anxiously wrote it on the last line this could
                'be a blank line on this line becauase of the 
                'logic we go might have to write out two lines.
                If strOldBuf <> "" Then
                    'Then we need to look at this buffer line
                    'and write it to the page
                    g.DrawString(strOldBuf, txFont, txBru, pt)
                    ' Each line moves down by the font's line height on this page, in pixels at
                    ' its DPI, plus the spacing in pixels.
                    pt.Y = pt.Y + (txFont.GetHeight(g) + Me.txtLineSpacing.Value)
                End If

                'We have a good line to write, so write the old line.
                g.DrawString(strBuf, txFont, txBru, pt)
                pt.Y = pt.Y + (txFont.GetHeight(g) + Me.txtLineSpacing.Value)
                strOldBuf = ""
            Else
                'We are have a page seperator seperator but not necessarilly the page break (text before)
                'so lets keep it as back up
                strOldBuf = strBuf
            End If

            If EOF(f) = True Then
                bIsDone = True
            End If
        End While

        FileClose(f)

        'Show the preview
        Dim frm As New frmPreview()
        frm.Show()
        ' The preview form displays this bitmap; it is not drawn to again here.
        frm.PictureBox1.Image = b
    End Sub

    Private Sub cmdBrowse_Source_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse_Source.Click
        With Me.OpenFileDialog1
            .Title = "Source Text File"
            .Filter = "Text Files|*.txt;*.dat;*.cold;*.tx|All Files|*.*"
            ' On Cancel the dialog keeps the file name of its last use, so only OK takes it.
            If .ShowDialog() = DialogResult.OK And .FileName <> "" Then
                Me.txtSourceFile.Text = .FileName
            End If
        End With
    End Sub

    Private Sub cmdBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBackColor.Click
        With Me.ColorDialog1
            .Color = Me.picBackColor.BackColor
            ' On cancel .Color keeps the value set above, so the colors stay the same.
            .ShowDialog()
            Me.picBackColor.BackColor = .Color

            ' The preview label mirrors the page background so the sample text shows as it will
            ' render.
            Me.txtPreview.BackColor = .Color
            Me.picBackColor.Refresh()
        End With
    End Sub


    Private Sub cmdProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcess.Click
        Dim bGoodToWrite, bPageDone As Boolean
        Dim nPageWidth, nPageHeight As Int32
        Dim g As Graphics
        Dim b As Bitmap
        Dim bgBru As SolidBrush
        Dim txBru As SolidBrush
        Dim txColor As System.Drawing.Color
        Dim txFont As System.Drawing.Font
        Dim pt As System.Drawing.PointF
        Dim f As Integer
        Dim nPageCount As Int32


        Me.lblSourceFile.Text = Me.txtSourceFile.Text
        Me.lblOutputFormat.Text = Me.txtImageFormat.Text
        Me.lblOutputFolder.Text = Me.txtOutputFolder.Text

        Me.ProgressBar1.Value = 0
        ' The maximum is the file size in bytes plus headroom, so the end position (length + 1)
        ' still fits. For example, a 1000-byte file gives a maximum of 1005.
        Me.ProgressBar1.Maximum = FileLen(Me.txtSourceFile.Text) + 5
        Me.pnlStatus.BringToFront()
        Me.pnlStatus.Show()
        'Do the work

        '******************************************************************
        'Create the first bitmap page for writing
        nPageWidth = CInt(Me.txtDpi.Value * Val(Me.txtPageWidth.Text))
        nPageHeight = CInt(Me.txtDpi.Value * Val(Me.txtPageHeight.Text))
        b = New Bitmap(nPageWidth, nPageHeight)
        b.SetResolution(Me.txtDpi.Value, Me.txtDpi.Value)
        g = Graphics.FromImage(b)


        '******************************************************************
        'Grab the background color 
        'and fill the bitmap with the appropriate back ground
        bgBru = New SolidBrush(Me.picBackColor.BackColor)

        'Overlay or not?
        If Me.txtFormOverlay.Text <> "" Then
            Dim imgOver As New Bitmap(Me.txtFormOverlay.Text)

            g.DrawImage(imgOver, 0, 0, nPageWidth, nPageHeight)
            imgOver.Dispose()
        Else
            g.FillRectangle(bgBru, 0, 0, nPageWidth, nPageHeight)
        End If

        'Get the text color and point offset
        txColor = Me.txtPreview.ForeColor
        pt = New PointF(Me.txtLeftOffset.Value, Me.txtTopOffset.Value)

        'Set up the text brush and font
        txBru = New SolidBrush(txColor)
        txFont = Me.txtPreview.Font

        '******************************************************************
        'Open source file
        f = FreeFile()
        bGoodToWrite = False
        bPageDone = True
        nPageCount = 1

        bIsDone = False
        Dim strBuf As String
        Dim strOldBuf As String
        Dim iLineCount As Int32
        ' LockWrite lets other programs read the source but not write to it during conversion.
        FileOpen(f, Me.txtSourceFile.Text, OpenMode.Input, OpenAccess.Read, OpenShare.LockWrite)
        iLineCount = 0
        While bIsDone = False
            Try
                ' Seek returns the 1-based byte position of the next read. Any value outside the
                ' bar's range is discarded by the empty Catch.
                Me.ProgressBar1.Value = Seek(f)
            Catch ex As Exception

            End Try

            ' At end of file the pass reads an empty line: for an empty file, or to draw a line held
            ' back for the next page.
            If EOF(f) = True Then strBuf = "" Else strBuf = LineInput(f)
            iLineCount += 1

            ' Every line is drawn unless a separator marks it as the start of the next page.
            ' Resetting this on each pass means a held line affects only its own iteration.
            bPageDone = True

            '------------------------------------------------------
            'Check how we are seperating pages
            If optPageSeperation_FF.Checked = True Then
                ' A line containing a form feed is held back rather than drawn. The current page
                ' is saved without it, and it is drawn first on the next page.
                If InStr(strBuf, vbFormFeed) <> 0 Then
                    'Page seperator found, check to see if we already have things ready to go
                    bGoodToWrite = True
                    bPageDone = False

                    strBuf = strBuf.Replace(vbFormFeed, "")
                End If
            ElseIf optPageSeperation_AfterString.Checked = True Then
                If InStr(strBuf, Me.txtSeperationString.Text, CompareMethod.Text) <> 0 Then
                    'Page seperator found, check to see if we already have things ready to go
                    bGoodToWrite = True
                    ' In After mode the matching line is drawn first and then the page is saved,
                    ' so it ends the current page.
                    bPageDone = True
                End If
            ElseIf optPageSeperation_BeforeString.Checked = True Then
                'Might be empty string - will cause us to save on every line
                If InStr(strBuf, Me.txtSeperationString.Text, CompareMethod.Text) <> 0 Then
                    'Page seperator found, check to see if we already have things ready to go
                    bGoodToWrite = True
                    ' Before mode works like form feed: the matching line opens the next page.
                    bPageDone = False
                End If
            ElseIf optPageSeperation_NumLines.Checked = True Then
                'Seperate using max lines
                If iLineCount = Me.txtNumLines.Value Then
                    'Page seperator found, check to see if we already have things ready to go
                    bGoodToWrite = True
                    bPageDone = True
                End If
            End If

            '------------------------------------------------------
            'If we should write this line out 
            'then deal with it
            If bPageDone = True Then
                'We have a line we need to right but we 
                'anxiously wrote it on the last line this could
                'be a blank line on this line becauase of the 
                'logic we go might have to write out two lines.
                If strOldBuf <> "" Then
                    'Then we need to look at this buffer line
                    'and write it to the page
                    g.DrawString(strOldBuf, txFont, txBru, pt)
                    pt.Y = pt.Y + (txFont.GetHeight(g) + Me.txtLineSpacing.Value)
                End If

                'We have a good line to write, so write the old line.
                g.DrawString(strBuf, txFont, txBru, pt)
                pt.Y = pt.Y + (txFont.GetHeight(g) + Me.txtLineSpacing.Value)
                strOldBuf = ""
            Else
                'We are have a page seperator seperator but not necessarilly the page break (text before)
                'so lets keep it as back up
                strOldBuf = strBuf
            End If

            '------------------------------------------------------
            '-- Check for EOF Breaks
            If EOF(f) = True Then
                ' Reaching end of file forces a save, so the last page is written even without a
                ' trailing separator. A line held back for the next page takes one more pass,
                ' which draws it on that page and saves it.
                bIsDone = (strOldBuf = "")
                bGoodToWrite = True
            End If


            '------------------------------------------------------
            '-- Page Seperator Handling
            If bGoodToWrite = True Then
                Dim strFilename As String

                'We need to write out the current page.
                'First construct the output filename.
                strFilename = Me.txtOutputFolder.Text
                ' Either slash is accepted as an existing separator; otherwise the platform's
                ' separator is added.
                If strFilename.EndsWith("\") = False And strFilename.EndsWith("/") = False Then
                    'Doesn't end with a slash, lets make sure for next iteration we add it
                    strFilename = strFilename & IO.Path.DirectorySeparatorChar
                End If

                strFilename = strFilename & Me.txtFilename_Prefix.Text
                ' The page number is zero-padded to the chosen width. With width 6, page 12
                ' becomes "000012"; a longer number is not cut. Example name: folder, separator, prefix,
                ' "000012", suffix, then the extension.
                strFilename = strFilename & Format(nPageCount, New String("0", Me.txtPageCountLength.Value))
                strFilename = strFilename & Me.txtFilename_Suffix.Text

                'Now convert the image and cleanup
                Dim EncoderParams As EncoderParameters
                Dim iciInfo As ImageCodecInfo
                Dim strExt As String
                Dim strType As String

                EncoderParams = New EncoderParameters(2)

                ' Upper-casing makes the match independent of case. The names match the combo box
                ' items.
                strType = Me.txtImageFormat.Text.ToUpper()

                Select Case strType
                    Case "JPG"
                        iciInfo = GetEncoderInfo("image/jpeg")
                        strExt = ".JPG"
                        b.Save(strFilename + strExt, ImageFormat.Jpeg)

                    Case "TIF"
                        iciInfo = GetEncoderInfo("image/tiff")
                        strExt = ".TIF"

                        b.Save(strFilename + strExt, ImageFormat.Tiff)

                    Case "BMP"
                        b.Save(strFilename & ".BMP", ImageFormat.Bmp)

                    Case "EMF"
                        b.Save(strFilename & ".EMF", ImageFormat.Emf)

                    Case "EXIF"
                        b.Save(strFilename & ".exif", ImageFormat.Exif)

                    Case "GIF"
                        b.Save(strFilename & ".GIF", ImageFormat.Gif)

                    Case "PNG"
                        b.Save(strFilename & ".PNG", ImageFormat.Png)

                    Case "WMF"
                        b.Save(strFilename & ".WMF", ImageFormat.Wmf)

                End Select

                'Create a new page
                If Me.txtFormOverlay.Text <> "" Then
                    ' The same bitmap is reused for every page, so redrawing the overlay or
                    ' background here erases the page just saved before new lines are drawn on it.
                    Dim imgOver As New Bitmap(Me.txtFormOverlay.Text)
                    g.DrawImage(imgOver, 0, 0, nPageWidth, nPageHeight)
                    imgOver.Dispose()
                Else
                    g.FillRectangle(bgBru, 0, 0, nPageWidth, nPageHeight)
                End If


                'Increment filename count
                nPageCount = nPageCount + 1

                'Set back the line count
                iLineCount = 0

                'Increment output location
                pt = New PointF(Me.txtLeftOffset.Value, Me.txtTopOffset.Value)

                ' Shows the number of the page now being filled, after the increment.
                Me.lblCurrentPage.Text = Format(nPageCount, "#,##0")

                'Make sure we keep it reset
                bGoodToWrite = False
            End If

            ' The loop runs on the UI thread. DoEvents lets the progress bar repaint and the
            ' Cancel click run. Cancel sets bIsDone, which ends the loop after this pass.
            System.Windows.Forms.Application.DoEvents()
        End While


        FileClose(f)

        ' The page's bitmap, its graphics and the brushes are released once every page is saved.
        g.Dispose()
        b.Dispose()
        bgBru.Dispose()
        txBru.Dispose()

        MsgBox("Conversion is done")

        Me.pnlStatus.Visible = False
    End Sub

    ''' <summary>
    ''' Returns the first installed encoder whose MIME type matches exactly (case-sensitive). Throws
    ''' if none is found.
    ''' </summary>
    Public Function GetEncoderInfo(ByRef mimeType As String) As ImageCodecInfo
        Dim j As Integer
        Dim encoders As ImageCodecInfo()
        encoders = ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length - 1
            If encoders(j).MimeType.Equals(mimeType) Then Return encoders(j)
        Next j
        Throw New Exception(mimeType + " mime type not found in ImageCodecInfo")
    End Function

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The license check runs before any settings are applied.
        myLicensing = New ImageMentorLicensing.LicensingClient("TextToImageConverter-ImageMentor", 30)

        If myLicensing.IsRegistered = False Then
            'We aren't registered, so display the dialog
            myLicensing.ShowLicenseDialog()
        End If

        'Check for an eval license, if it's expired then make the user exit.
        If myLicensing.IsEvalLicense = True And myLicensing.EvalDaysRemaining <= 0 Then
            MsgBox("Your evaluation license has expired.  This application will now exit.")

            Me.Menu = Nothing
            Me.Close()
            Me.Dispose()
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If

        ' The list is sorted, so index 0 is "BMP".
        Me.txtImageFormat.SelectedIndex = 0
        Me.txtColorFormat.Text = "Binary"
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'End the conversion process
        bIsDone = True
    End Sub

    Private Sub cmdBrowseOutputFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseOutputFolder.Click
        With Me.FolderBrowserDialog1
            .Description = "Select output location"
            ' On Cancel the dialog keeps the folder of its last use, so only OK takes it.
            If .ShowDialog() = DialogResult.OK And .SelectedPath <> "" Then
                Me.txtOutputFolder.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub optPageSeperation_String_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPageSeperation_AfterString.CheckedChanged
        ' sender is Object, so Checked and Top are resolved at run time. After and Before share
        ' one separator box, which is moved beside whichever option is selected.
        If sender.checked = True Then
            Me.txtSeperationString.Visible = sender.checked
            Me.txtSeperationString.Top = sender.top
        End If

    End Sub

    Private Sub optPageSeperation_BeforeString_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPageSeperation_BeforeString.CheckedChanged
        If sender.checked = True Then
            Me.txtSeperationString.Visible = sender.checked
            Me.txtSeperationString.Top = sender.top
        End If

    End Sub

    Private Sub optPageSeperation_FF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPageSeperation_FF.CheckedChanged
        Me.txtSeperationString.Visible = False
    End Sub

    Private Sub cmdBrowse_FormOverlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse_FormOverlay.Click
        With Me.OpenFileDialog1
            .Title = "Select Form Overlay"
            .Filter = "Image Files|*.GIF;*.PNG;*.BMP;*.TIF"
            ' On Cancel the dialog keeps the file name of its last use, so only OK takes it.
            If .ShowDialog() = DialogResult.OK And .FileName <> "" Then
                Me.txtFormOverlay.Text = .FileName
            End If
        End With
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Me.Close()
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        With Me.SaveFileDialog1
            .Title = "Save Definition As"
            .Filter = "Definition Files|*.imdef"
            .DefaultExt = "imdef"
            ' On Cancel the dialog keeps the file name of its last use, so only OK takes it.
            If .ShowDialog() = DialogResult.OK And .FileName <> "" Then
                'Save definition
                SaveDefinition(.FileName)

                MsgBox("Definition has been saved to '" & .FileName & "'.")
            End If
        End With
    End Sub

    ''' <summary>
    ''' LoadDefinition rejects any file whose first line is not exactly this text. Changing it makes
    ''' previously saved definitions unreadable.
    ''' </summary>
    Const strFileHeader As String = "*~*Image Mentor-Text2Image-Definition File v1.0*~*"

    Private Sub SaveDefinition(ByVal strFilename As String)
        Dim iDef As Integer
        iDef = FreeFile()
        FileOpen(iDef, strFilename, OpenMode.Output, OpenAccess.Write, OpenShare.LockReadWrite)

        ' Print adds no line ending, so each entry ends with vbCrLf. Every line has the form
        ' "Key:Value", which LoadDefinition splits.
        Print(iDef, strFileHeader & vbCrLf)
        Print(iDef, "Source File:" & txtSourceFile.Text & vbCrLf)
        If optPageSeperation_AfterString.Checked = True Then
            Print(iDef, "Page Seperation:After" & vbCrLf)
            Print(iDef, "Page Seperater:" & txtSeperationString.Text & vbCrLf)
        ElseIf optPageSeperation_BeforeString.Checked = True Then
            Print(iDef, "Page Seperation:Before" & vbCrLf)
            Print(iDef, "Page Seperater:" & txtSeperationString.Text & vbCrLf)
        ElseIf optPageSeperation_NumLines.Checked = True Then
            Print(iDef, "Page Seperation:Lines" & vbCrLf)
            Print(iDef, "Page Lines:" & txtNumLines.Value & vbCrLf)
        Else
            Print(iDef, "Page Seperation:FF" & vbCrLf)
        End If

        Print(iDef, "Page Width:" & txtPageWidth.Text & vbCrLf)
        Print(iDef, "Page Height:" & txtPageHeight.Text & vbCrLf)
        Print(iDef, "DPI:" & txtDpi.Text & vbCrLf)
        Print(iDef, "Line Spacing:" & txtLineSpacing.Text & vbCrLf)

        Print(iDef, "Font Name:" & txtPreview.Font.Name & vbCrLf)
        Print(iDef, "Font Size:" & txtPreview.Font.Size & vbCrLf)
        ' The style is written as its numeric value, which LoadDefinition reads back with Val.
        Print(iDef, "Font Style:" & txtPreview.Font.Style & vbCrLf)
        Print(iDef, "Font Color:" & txtPreview.ForeColor.ToArgb() & vbCrLf)

        Print(iDef, "Overlay:" & txtFormOverlay.Text & vbCrLf)
        Print(iDef, "Top Offset:" & txtTopOffset.Value & vbCrLf)
        Print(iDef, "Left Offset:" & txtLeftOffset.Value & vbCrLf)
        Print(iDef, "Background Color:" & picBackColor.BackColor.ToArgb() & vbCrLf)

        Print(iDef, "Output Folder:" & txtOutputFolder.Text & vbCrLf)

        Print(iDef, "Image Format:" & txtImageFormat.Text & vbCrLf)

        Print(iDef, "Filename Prefix:" & txtFilename_Prefix.Text & vbCrLf)
        Print(iDef, "Filename Suffix:" & txtFilename_Suffix.Text & vbCrLf)
        Print(iDef, "Page Count Length:" & txtPageCountLength.Value & vbCrLf)


        FileClose(iDef)
    End Sub

    Private Sub LoadDefinition(ByVal strFilename As String)
        Dim iDef As Integer
        iDef = FreeFile()
        FileOpen(iDef, strFilename, OpenMode.Input, OpenAccess.Read, OpenShare.LockWrite)

        Dim strBuf As String
        Dim strContainer() As String
        Dim dFontSize As Single
        Dim strFontName As String
        Dim iFontStyle As Integer
        Dim cFontColor As System.Drawing.Color

        ' Black is kept if the file has no Font Color entry.
        cFontColor = Color.Black

        strBuf = LineInput(iDef)
        If strBuf <> strFileHeader Then
            MsgBox("The file you selected is not a proper definition file.")
            FileClose(iDef)
            Exit Sub
        End If

        While Not EOF(iDef)
            Try

                strBuf = LineInput(iDef)

                'Since we control the write, we control the read-
                'namely that no colons can exist in our specified data
                'So we only need to break at the first :
                strContainer = Split(strBuf, ":", 2)

                ' Keys are compared in upper case. Keys that are not listed are ignored.
                Select Case strContainer(0).ToUpper()

                    Case "SOURCE FILE"
                        txtSourceFile.Text = strContainer(1)


                    Case "PAGE SEPERATION"
                        Select Case strContainer(1).ToUpper()
                            Case "AFTER"
                                optPageSeperation_AfterString.Checked = True
                            Case "BEFORE"
                                optPageSeperation_BeforeString.Checked = True
                            Case "FF"
                                optPageSeperation_FF.Checked = True
                            Case "LINES"
                                optPageSeperation_NumLines.Checked = True
                        End Select

                    Case "PAGE LINES"
                        txtNumLines.Text = strContainer(1)

                    Case "PAGE SEPERATER"
                        txtSeperationString.Text = strContainer(1)

                    Case "PAGE WIDTH"
                        txtPageWidth.Text = strContainer(1)

                    Case "PAGE HEIGHT"
                        txtPageHeight.Text = strContainer(1)

                    Case "DPI"
                        txtDpi.Text = strContainer(1)

                    Case "LINE SPACING"
                        txtLineSpacing.Text = strContainer(1)


                    Case "FONT NAME"
                        strFontName = strContainer(1)

                    Case "FONT SIZE"
                        dFontSize = Val(strContainer(1))

                    Case "FONT STYLE"
                        iFontStyle = Val(strContainer(1))

                    Case "FONT COLOR"
                        cFontColor = Color.FromArgb(Val(strContainer(1)))


                    Case "OVERLAY"
                        txtFormOverlay.Text = strContainer(1)

                    Case "TOP OFFSET"
                        txtTopOffset.Text = strContainer(1)

                    Case "LEFT OFFSET"
                        txtLeftOffset.Text = strContainer(1)

                    Case "BACKGROUND COLOR"
                        picBackColor.BackColor = Color.FromArgb(Val(strContainer(1)))

                    Case "OUTPUT FOLDER"
                        txtOutputFolder.Text = strContainer(1)

                    Case "IMAGE FORMAT"
                        txtImageFormat.Text = strContainer(1)

                    Case "FILENAME PREFIX"
                        txtFilename_Prefix.Text = strContainer(1)
                    Case "FILENAME SUFFIX"
                        txtFilename_Suffix.Text = strContainer(1)
                    Case "PAGE COUNT LENGTH"
                        txtPageCountLength.Text = strContainer(1)

                End Select


            Catch ex As Exception
                MsgBox("There was an exception that occured while reading the definition file. Error: " & ex.Message)
            End Try
        End While

        Try
            ' The font is built after the loop because name, size and style arrive on separate
            ' lines. A missing size leaves 0, and the Font constructor then throws, which is
            ' reported below.
            txtPreview.Font = New Drawing.Font(strFontName, dFontSize, CType(iFontStyle, Drawing.FontStyle))
            txtPreview.ForeColor = cFontColor
            txtPreview.BackColor = picBackColor.BackColor
            txtPreview.Refresh()
        Catch ex As Exception
            MsgBox("There was an exception that occured while setting output font. Error: " & ex.Message)
        End Try

        ' The file is closed here and in the header check above; both paths must close it.
        FileClose(iDef)
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        With Me.OpenFileDialog1
            .Title = "Load Definition"
            .Filter = "Definition Files|*.imdef"
            ' On Cancel the dialog keeps the file name of its last use, so only OK takes it.
            If .ShowDialog() = DialogResult.OK And .FileName <> "" Then
                'Load definition
                LoadDefinition(.FileName)

                MsgBox("Definition has been loaded from '" & .FileName & "'.")
            End If
        End With
    End Sub

    Private Sub txtImageFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImageFormat.SelectedIndexChanged

    End Sub

    Private Sub pnlStatus_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlStatus.Paint

    End Sub

    Private Sub txtImageFormat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImageFormat.TextChanged

    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        myLicensing.ShowLicenseDialog()
    End Sub

    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Releases the licensing client when the form closes.
        myLicensing.Dispose()
    End Sub

    Private Sub optPageSeperation_NumLines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPageSeperation_NumLines.CheckedChanged
        ' The line count box is shown only while its option is selected.
        Me.txtNumLines.Visible = Me.optPageSeperation_NumLines.Checked
    End Sub
End Class
