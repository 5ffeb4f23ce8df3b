Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSourceFile As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdBrowse_Source As System.Windows.Forms.Button
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents cmdProcess As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPageWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtPageHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents txtPreview As System.Windows.Forms.Label
    Friend WithEvents cmdChangeFont As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDpi As System.Windows.Forms.NumericUpDown
    Friend WithEvents optPageSeperation_FF As System.Windows.Forms.RadioButton
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblSourceFile As System.Windows.Forms.Label
    Friend WithEvents lblOutputFormat As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentPage As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents txtFilename_Prefix As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtFilename_Suffix As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtPageCountLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtSeperationString As System.Windows.Forms.TextBox
    Friend WithEvents optPageSeperation_AfterString As System.Windows.Forms.RadioButton
    Friend WithEvents optPageSeperation_BeforeString As System.Windows.Forms.RadioButton
    Friend WithEvents lblOutputFolder As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtImageFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseOutputFolder As System.Windows.Forms.Button
    Friend WithEvents txtOutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowse_FormOverlay As System.Windows.Forms.Button
    Friend WithEvents txtFormOverlay As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtTopOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtLeftOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents picBackColor As System.Windows.Forms.PictureBox
    Friend WithEvents cmdBackColor As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtLineSpacing As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txtColorFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents txtNumLines As System.Windows.Forms.NumericUpDown
    Friend WithEvents optPageSeperation_NumLines As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSourceFile = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.cmdBrowse_Source = New System.Windows.Forms.Button
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.cmdProcess = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtNumLines = New System.Windows.Forms.NumericUpDown
        Me.optPageSeperation_NumLines = New System.Windows.Forms.RadioButton
        Me.optPageSeperation_BeforeString = New System.Windows.Forms.RadioButton
        Me.txtSeperationString = New System.Windows.Forms.TextBox
        Me.optPageSeperation_AfterString = New System.Windows.Forms.RadioButton
        Me.optPageSeperation_FF = New System.Windows.Forms.RadioButton
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.picBackColor = New System.Windows.Forms.PictureBox
        Me.cmdBackColor = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtLeftOffset = New System.Windows.Forms.NumericUpDown
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtTopOffset = New System.Windows.Forms.NumericUpDown
        Me.Label18 = New System.Windows.Forms.Label
        Me.cmdBrowse_FormOverlay = New System.Windows.Forms.Button
        Me.txtFormOverlay = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.txtLineSpacing = New System.Windows.Forms.NumericUpDown
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtDpi = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdChangeFont = New System.Windows.Forms.Button
        Me.txtPreview = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPageHeight = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPageWidth = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.txtColorFormat = New System.Windows.Forms.ComboBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtImageFormat = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmdBrowseOutputFolder = New System.Windows.Forms.Button
        Me.txtOutputFolder = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.txtPageCountLength = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtFilename_Suffix = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtFilename_Prefix = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.pnlStatus = New System.Windows.Forms.Panel
        Me.lblOutputFolder = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblCurrentPage = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblOutputFormat = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblSourceFile = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label9 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.txtNumLines, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.picBackColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLeftOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTopOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.txtLineSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDpi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.txtPageCountLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Source File:"
        '
        'txtSourceFile
        '
        Me.txtSourceFile.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtSourceFile.Location = New System.Drawing.Point(100, 4)
        Me.txtSourceFile.Name = "txtSourceFile"
        Me.txtSourceFile.Size = New System.Drawing.Size(332, 20)
        Me.txtSourceFile.TabIndex = 1
        '
        'cmdBrowse_Source
        '
        Me.cmdBrowse_Source.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdBrowse_Source.Location = New System.Drawing.Point(436, 4)
        Me.cmdBrowse_Source.Name = "cmdBrowse_Source"
        Me.cmdBrowse_Source.Size = New System.Drawing.Size(64, 22)
        Me.cmdBrowse_Source.TabIndex = 2
        Me.cmdBrowse_Source.Text = "Browse"
        '
        'cmdPreview
        '
        Me.cmdPreview.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.cmdPreview.Location = New System.Drawing.Point(8, 178)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(116, 28)
        Me.cmdPreview.TabIndex = 3
        Me.cmdPreview.Text = "Preview"
        '
        'cmdProcess
        '
        Me.cmdProcess.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdProcess.Location = New System.Drawing.Point(380, 178)
        Me.cmdProcess.Name = "cmdProcess"
        Me.cmdProcess.Size = New System.Drawing.Size(116, 28)
        Me.cmdProcess.TabIndex = 4
        Me.cmdProcess.Text = "Process"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(8, 32)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(488, 134)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtNumLines)
        Me.TabPage1.Controls.Add(Me.optPageSeperation_NumLines)
        Me.TabPage1.Controls.Add(Me.optPageSeperation_BeforeString)
        Me.TabPage1.Controls.Add(Me.txtSeperationString)
        Me.TabPage1.Controls.Add(Me.optPageSeperation_AfterString)
        Me.TabPage1.Controls.Add(Me.optPageSeperation_FF)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(480, 108)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Page Seperation"
        '
        'txtNumLines
        '
        Me.txtNumLines.Location = New System.Drawing.Point(158, 77)
        Me.txtNumLines.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.txtNumLines.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtNumLines.Name = "txtNumLines"
        Me.txtNumLines.Size = New System.Drawing.Size(84, 20)
        Me.txtNumLines.TabIndex = 5
        Me.txtNumLines.Value = New Decimal(New Integer() {80, 0, 0, 0})
        Me.txtNumLines.Visible = False
        '
        'optPageSeperation_NumLines
        '
        Me.optPageSeperation_NumLines.Location = New System.Drawing.Point(8, 77)
        Me.optPageSeperation_NumLines.Name = "optPageSeperation_NumLines"
        Me.optPageSeperation_NumLines.Size = New System.Drawing.Size(128, 20)
        Me.optPageSeperation_NumLines.TabIndex = 4
        Me.optPageSeperation_NumLines.Text = "Seperate on # lines"
        '
        'optPageSeperation_BeforeString
        '
        Me.optPageSeperation_BeforeString.Location = New System.Drawing.Point(8, 51)
        Me.optPageSeperation_BeforeString.Name = "optPageSeperation_BeforeString"
        Me.optPageSeperation_BeforeString.Size = New System.Drawing.Size(144, 26)
        Me.optPageSeperation_BeforeString.TabIndex = 3
        Me.optPageSeperation_BeforeString.Text = "Seperate before string"
        '
        'txtSeperationString
        '
        Me.txtSeperationString.Location = New System.Drawing.Point(158, 31)
        Me.txtSeperationString.Name = "txtSeperationString"
        Me.txtSeperationString.Size = New System.Drawing.Size(192, 20)
        Me.txtSeperationString.TabIndex = 2
        Me.txtSeperationString.Visible = False
        '
        'optPageSeperation_AfterString
        '
        Me.optPageSeperation_AfterString.Location = New System.Drawing.Point(8, 29)
        Me.optPageSeperation_AfterString.Name = "optPageSeperation_AfterString"
        Me.optPageSeperation_AfterString.Size = New System.Drawing.Size(144, 22)
        Me.optPageSeperation_AfterString.TabIndex = 1
        Me.optPageSeperation_AfterString.Text = "Seperate after string"
        '
        'optPageSeperation_FF
        '
        Me.optPageSeperation_FF.Checked = True
        Me.optPageSeperation_FF.Location = New System.Drawing.Point(8, 8)
        Me.optPageSeperation_FF.Name = "optPageSeperation_FF"
        Me.optPageSeperation_FF.Size = New System.Drawing.Size(128, 16)
        Me.optPageSeperation_FF.TabIndex = 0
        Me.optPageSeperation_FF.TabStop = True
        Me.optPageSeperation_FF.Text = "Seperate on FF"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.picBackColor)
        Me.TabPage5.Controls.Add(Me.cmdBackColor)
        Me.TabPage5.Controls.Add(Me.Label6)
        Me.TabPage5.Controls.Add(Me.txtLeftOffset)
        Me.TabPage5.Controls.Add(Me.Label19)
        Me.TabPage5.Controls.Add(Me.txtTopOffset)
        Me.TabPage5.Controls.Add(Me.Label18)
        Me.TabPage5.Controls.Add(Me.cmdBrowse_FormOverlay)
        Me.TabPage5.Controls.Add(Me.txtFormOverlay)
        Me.TabPage5.Controls.Add(Me.Label16)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(480, 108)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Image Form Overlay"
        '
        'picBackColor
        '
        Me.picBackColor.BackColor = System.Drawing.Color.White
        Me.picBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBackColor.Location = New System.Drawing.Point(360, 44)
        Me.picBackColor.Name = "picBackColor"
        Me.picBackColor.Size = New System.Drawing.Size(44, 44)
        Me.picBackColor.TabIndex = 20
        Me.picBackColor.TabStop = False
        '
        'cmdBackColor
        '
        Me.cmdBackColor.Location = New System.Drawing.Point(412, 44)
        Me.cmdBackColor.Name = "cmdBackColor"
        Me.cmdBackColor.Size = New System.Drawing.Size(60, 22)
        Me.cmdBackColor.TabIndex = 19
        Me.cmdBackColor.Text = "Change"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(240, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(116, 16)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Background Color:"
        '
        'txtLeftOffset
        '
        Me.txtLeftOffset.Location = New System.Drawing.Point(104, 60)
        Me.txtLeftOffset.Maximum = New Decimal(New Integer() {1200, 0, 0, 0})
        Me.txtLeftOffset.Name = "txtLeftOffset"
        Me.txtLeftOffset.Size = New System.Drawing.Size(64, 20)
        Me.txtLeftOffset.TabIndex = 17
        Me.txtLeftOffset.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 64)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(92, 16)
        Me.Label19.TabIndex = 16
        Me.Label19.Text = "Left Offset:"
        '
        'txtTopOffset
        '
        Me.txtTopOffset.Location = New System.Drawing.Point(104, 36)
        Me.txtTopOffset.Maximum = New Decimal(New Integer() {1200, 0, 0, 0})
        Me.txtTopOffset.Name = "txtTopOffset"
        Me.txtTopOffset.Size = New System.Drawing.Size(64, 20)
        Me.txtTopOffset.TabIndex = 15
        Me.txtTopOffset.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 40)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(92, 16)
        Me.Label18.TabIndex = 14
        Me.Label18.Text = "Top Offset:"
        '
        'cmdBrowse_FormOverlay
        '
        Me.cmdBrowse_FormOverlay.Location = New System.Drawing.Point(412, 8)
        Me.cmdBrowse_FormOverlay.Name = "cmdBrowse_FormOverlay"
        Me.cmdBrowse_FormOverlay.Size = New System.Drawing.Size(64, 22)
        Me.cmdBrowse_FormOverlay.TabIndex = 13
        Me.cmdBrowse_FormOverlay.Text = "Browse"
        '
        'txtFormOverlay
        '
        Me.txtFormOverlay.Location = New System.Drawing.Point(104, 8)
        Me.txtFormOverlay.Name = "txtFormOverlay"
        Me.txtFormOverlay.Size = New System.Drawing.Size(304, 20)
        Me.txtFormOverlay.TabIndex = 12
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 12)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(92, 16)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "Form Overlay"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtLineSpacing)
        Me.TabPage2.Controls.Add(Me.Label20)
        Me.TabPage2.Controls.Add(Me.txtDpi)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.cmdChangeFont)
        Me.TabPage2.Controls.Add(Me.txtPreview)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.txtPageHeight)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.txtPageWidth)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(480, 108)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Page Size and Font"
        '
        'txtLineSpacing
        '
        Me.txtLineSpacing.Location = New System.Drawing.Point(327, 60)
        Me.txtLineSpacing.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.txtLineSpacing.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLineSpacing.Name = "txtLineSpacing"
        Me.txtLineSpacing.Size = New System.Drawing.Size(64, 20)
        Me.txtLineSpacing.TabIndex = 10
        Me.txtLineSpacing.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(231, 64)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(92, 16)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Line Spacing:"
        '
        'txtDpi
        '
        Me.txtDpi.Location = New System.Drawing.Point(104, 56)
        Me.txtDpi.Maximum = New Decimal(New Integer() {1200, 0, 0, 0})
        Me.txtDpi.Minimum = New Decimal(New Integer() {72, 0, 0, 0})
        Me.txtDpi.Name = "txtDpi"
        Me.txtDpi.Size = New System.Drawing.Size(64, 20)
        Me.txtDpi.TabIndex = 8
        Me.txtDpi.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 60)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 16)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "DPI:"
        '
        'cmdChangeFont
        '
        Me.cmdChangeFont.Location = New System.Drawing.Point(379, 6)
        Me.cmdChangeFont.Name = "cmdChangeFont"
        Me.cmdChangeFont.Size = New System.Drawing.Size(77, 22)
        Me.cmdChangeFont.TabIndex = 6
        Me.cmdChangeFont.Text = "Change"
        '
        'txtPreview
        '
        Me.txtPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPreview.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPreview.Location = New System.Drawing.Point(232, 32)
        Me.txtPreview.Name = "txtPreview"
        Me.txtPreview.Size = New System.Drawing.Size(224, 20)
        Me.txtPreview.TabIndex = 5
        Me.txtPreview.Text = "Sample Text"
        Me.txtPreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(232, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Font Preview:"
        '
        'txtPageHeight
        '
        Me.txtPageHeight.Location = New System.Drawing.Point(104, 32)
        Me.txtPageHeight.Name = "txtPageHeight"
        Me.txtPageHeight.Size = New System.Drawing.Size(60, 20)
        Me.txtPageHeight.TabIndex = 3
        Me.txtPageHeight.Text = "8.5"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Page Height:"
        '
        'txtPageWidth
        '
        Me.txtPageWidth.Location = New System.Drawing.Point(104, 8)
        Me.txtPageWidth.Name = "txtPageWidth"
        Me.txtPageWidth.Size = New System.Drawing.Size(60, 20)
        Me.txtPageWidth.TabIndex = 1
        Me.txtPageWidth.Text = "11"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Page Width:"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.txtColorFormat)
        Me.TabPage3.Controls.Add(Me.Label22)
        Me.TabPage3.Controls.Add(Me.txtImageFormat)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.cmdBrowseOutputFolder)
        Me.TabPage3.Controls.Add(Me.txtOutputFolder)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(480, 108)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Output Format"
        '
        'txtColorFormat
        '
        Me.txtColorFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtColorFormat.Items.AddRange(New Object() {"16 Bit", "24 Bit", "32 Bit", "4 Bit", "48 Bit", "8 Bit", "Binary", "Grayscale (16 bit)"})
        Me.txtColorFormat.Location = New System.Drawing.Point(104, 59)
        Me.txtColorFormat.Name = "txtColorFormat"
        Me.txtColorFormat.Size = New System.Drawing.Size(172, 21)
        Me.txtColorFormat.Sorted = True
        Me.txtColorFormat.TabIndex = 11
        Me.txtColorFormat.Visible = False
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 63)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(92, 16)
        Me.Label22.TabIndex = 10
        Me.Label22.Text = "Color Format:"
        Me.Label22.Visible = False
        '
        'txtImageFormat
        '
        Me.txtImageFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtImageFormat.Items.AddRange(New Object() {"BMP", "EMF", "EXIF", "GIF", "JPG", "PNG", "TIF", "WMF"})
        Me.txtImageFormat.Location = New System.Drawing.Point(104, 32)
        Me.txtImageFormat.Name = "txtImageFormat"
        Me.txtImageFormat.Size = New System.Drawing.Size(172, 21)
        Me.txtImageFormat.Sorted = True
        Me.txtImageFormat.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(92, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Image Format:"
        '
        'cmdBrowseOutputFolder
        '
        Me.cmdBrowseOutputFolder.Location = New System.Drawing.Point(412, 8)
        Me.cmdBrowseOutputFolder.Name = "cmdBrowseOutputFolder"
        Me.cmdBrowseOutputFolder.Size = New System.Drawing.Size(64, 22)
        Me.cmdBrowseOutputFolder.TabIndex = 5
        Me.cmdBrowseOutputFolder.Text = "Browse"
        '
        'txtOutputFolder
        '
        Me.txtOutputFolder.Location = New System.Drawing.Point(104, 8)
        Me.txtOutputFolder.Name = "txtOutputFolder"
        Me.txtOutputFolder.Size = New System.Drawing.Size(304, 20)
        Me.txtOutputFolder.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Output Folder:"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.txtPageCountLength)
        Me.TabPage4.Controls.Add(Me.Label14)
        Me.TabPage4.Controls.Add(Me.txtFilename_Suffix)
        Me.TabPage4.Controls.Add(Me.Label12)
        Me.TabPage4.Controls.Add(Me.txtFilename_Prefix)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(480, 108)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "File Naming"
        '
        'txtPageCountLength
        '
        Me.txtPageCountLength.Location = New System.Drawing.Point(136, 56)
        Me.txtPageCountLength.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.txtPageCountLength.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtPageCountLength.Name = "txtPageCountLength"
        Me.txtPageCountLength.Size = New System.Drawing.Size(80, 20)
        Me.txtPageCountLength.TabIndex = 15
        Me.txtPageCountLength.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 60)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(124, 16)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Page Count Length:"
        '
        'txtFilename_Suffix
        '
        Me.txtFilename_Suffix.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtFilename_Suffix.Location = New System.Drawing.Point(136, 32)
        Me.txtFilename_Suffix.Name = "txtFilename_Suffix"
        Me.txtFilename_Suffix.Size = New System.Drawing.Size(300, 20)
        Me.txtFilename_Suffix.TabIndex = 13
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 36)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(124, 16)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Filename Suffix:"
        '
        'txtFilename_Prefix
        '
        Me.txtFilename_Prefix.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtFilename_Prefix.Location = New System.Drawing.Point(136, 8)
        Me.txtFilename_Prefix.Name = "txtFilename_Prefix"
        Me.txtFilename_Prefix.Size = New System.Drawing.Size(300, 20)
        Me.txtFilename_Prefix.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 12)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(124, 16)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Filename Prefix:"
        '
        'pnlStatus
        '
        Me.pnlStatus.Controls.Add(Me.lblOutputFolder)
        Me.pnlStatus.Controls.Add(Me.Label17)
        Me.pnlStatus.Controls.Add(Me.lblCurrentPage)
        Me.pnlStatus.Controls.Add(Me.Label15)
        Me.pnlStatus.Controls.Add(Me.lblOutputFormat)
        Me.pnlStatus.Controls.Add(Me.Label13)
        Me.pnlStatus.Controls.Add(Me.lblSourceFile)
        Me.pnlStatus.Controls.Add(Me.Label10)
        Me.pnlStatus.Controls.Add(Me.cmdCancel)
        Me.pnlStatus.Controls.Add(Me.ProgressBar1)
        Me.pnlStatus.Controls.Add(Me.Label9)
        Me.pnlStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStatus.Location = New System.Drawing.Point(0, 0)
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Size = New System.Drawing.Size(504, 212)
        Me.pnlStatus.TabIndex = 6
        Me.pnlStatus.Visible = False
        '
        'lblOutputFolder
        '
        Me.lblOutputFolder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOutputFolder.Location = New System.Drawing.Point(120, 84)
        Me.lblOutputFolder.Name = "lblOutputFolder"
        Me.lblOutputFolder.Size = New System.Drawing.Size(372, 20)
        Me.lblOutputFolder.TabIndex = 10
        Me.lblOutputFolder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 84)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(108, 20)
        Me.Label17.TabIndex = 9
        Me.Label17.Text = "Output Folder:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentPage
        '
        Me.lblCurrentPage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurrentPage.Location = New System.Drawing.Point(120, 108)
        Me.lblCurrentPage.Name = "lblCurrentPage"
        Me.lblCurrentPage.Size = New System.Drawing.Size(372, 20)
        Me.lblCurrentPage.TabIndex = 8
        Me.lblCurrentPage.Text = "1"
        Me.lblCurrentPage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(6, 108)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(108, 20)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Current Page:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOutputFormat
        '
        Me.lblOutputFormat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOutputFormat.Location = New System.Drawing.Point(120, 60)
        Me.lblOutputFormat.Name = "lblOutputFormat"
        Me.lblOutputFormat.Size = New System.Drawing.Size(372, 20)
        Me.lblOutputFormat.TabIndex = 6
        Me.lblOutputFormat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(6, 60)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(108, 20)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "Output Format:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSourceFile
        '
        Me.lblSourceFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSourceFile.Location = New System.Drawing.Point(120, 36)
        Me.lblSourceFile.Name = "lblSourceFile"
        Me.lblSourceFile.Size = New System.Drawing.Size(372, 20)
        Me.lblSourceFile.TabIndex = 4
        Me.lblSourceFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(108, 20)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Source File:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(156, 184)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(188, 20)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 148)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(488, 20)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(484, 20)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Please wait while the selected text file is converted."
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3, Me.MenuItem6, Me.MenuItem7, Me.MenuItem4, Me.MenuItem5})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&Load Definition"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "&Save Definition"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "-"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 3
        Me.MenuItem7.Text = "&View Licensing"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 5
        Me.MenuItem5.Text = "E&xit"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(504, 212)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdProcess)
        Me.Controls.Add(Me.cmdPreview)
        Me.Controls.Add(Me.cmdBrowse_Source)
        Me.Controls.Add(Me.txtSourceFile)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "Text to Image Converter"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.txtNumLines, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.picBackColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLeftOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTopOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.txtLineSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDpi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.txtPageCountLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStatus.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
