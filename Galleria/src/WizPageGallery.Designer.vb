Partial Class WizPageGallery
    Inherits System.Windows.Forms.UserControl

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.textName = New System.Windows.Forms.TextBox
        Me.textDescription = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.numNumColumns = New System.Windows.Forms.NumericUpDown
        Me.comboThumbnailSize = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.checkBrighten = New System.Windows.Forms.CheckBox
        Me.checkSharpen = New System.Windows.Forms.CheckBox
        Me.checkFancyBorders = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.panelImageQuality = New System.Windows.Forms.Panel
        Me.radio2ImageQuality = New System.Windows.Forms.RadioButton
        Me.radio1ImageQuality = New System.Windows.Forms.RadioButton
        Me.radio0ImageQuality = New System.Windows.Forms.RadioButton
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.panelSep1 = New System.Windows.Forms.Panel
        Me.panelSep2 = New System.Windows.Forms.Panel
        Me.helpPage = New System.Windows.Forms.HelpProvider
        Me.textImageSize = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        CType(Me.numNumColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelImageQuality.SuspendLayout()
        Me.SuspendLayout()
        '
        'textName
        '
        Me.textName.Location = New System.Drawing.Point(152, 8)
        Me.textName.Name = "textName"
        Me.textName.Size = New System.Drawing.Size(264, 21)
        Me.textName.TabIndex = 0
        Me.textName.Text = ""
        '
        'textDescription
        '
        Me.textDescription.Location = New System.Drawing.Point(152, 80)
        Me.textDescription.Multiline = True
        Me.textDescription.Name = "textDescription"
        Me.textDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textDescription.Size = New System.Drawing.Size(264, 48)
        Me.textDescription.TabIndex = 1
        Me.textDescription.Text = "..........................................................................................................................................................."
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(24, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 21)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Picture Gallery Title:"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(24, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 40)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Gallery Description:"
        '
        'numNumColumns
        '
        Me.numNumColumns.Location = New System.Drawing.Point(152, 144)
        Me.numNumColumns.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numNumColumns.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numNumColumns.Name = "numNumColumns"
        Me.numNumColumns.Size = New System.Drawing.Size(48, 21)
        Me.numNumColumns.TabIndex = 2
        Me.numNumColumns.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numNumColumns.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'comboThumbnailSize
        '
        Me.comboThumbnailSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboThumbnailSize.Items.AddRange(New Object() {"Small", "Medium", "Large", "Huge"})
        Me.comboThumbnailSize.Location = New System.Drawing.Point(336, 144)
        Me.comboThumbnailSize.Name = "comboThumbnailSize"
        Me.comboThumbnailSize.Size = New System.Drawing.Size(80, 21)
        Me.comboThumbnailSize.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(24, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Index Thumbnails:"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(24, 280)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 32)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Enhancements:"
        '
        'checkBrighten
        '
        Me.checkBrighten.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkBrighten.Location = New System.Drawing.Point(152, 304)
        Me.checkBrighten.Name = "checkBrighten"
        Me.checkBrighten.Size = New System.Drawing.Size(264, 16)
        Me.checkBrighten.TabIndex = 6
        Me.checkBrighten.Text = "Increase the brightness of the pictures"
        '
        'checkSharpen
        '
        Me.checkSharpen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkSharpen.Location = New System.Drawing.Point(152, 280)
        Me.checkSharpen.Name = "checkSharpen"
        Me.checkSharpen.Size = New System.Drawing.Size(264, 16)
        Me.checkSharpen.TabIndex = 5
        Me.checkSharpen.Text = "Increase the sharpness of the pictures"
        '
        'checkFancyBorders
        '
        Me.checkFancyBorders.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkFancyBorders.Location = New System.Drawing.Point(152, 328)
        Me.checkFancyBorders.Name = "checkFancyBorders"
        Me.checkFancyBorders.Size = New System.Drawing.Size(264, 16)
        Me.checkFancyBorders.TabIndex = 7
        Me.checkFancyBorders.Text = "Decorate pictures with a 3D border effect"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(24, 219)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Picture Quality:"
        '
        'panelImageQuality
        '
        Me.panelImageQuality.Controls.Add(Me.radio2ImageQuality)
        Me.panelImageQuality.Controls.Add(Me.radio1ImageQuality)
        Me.panelImageQuality.Controls.Add(Me.radio0ImageQuality)
        Me.panelImageQuality.Location = New System.Drawing.Point(152, 216)
        Me.panelImageQuality.Name = "panelImageQuality"
        Me.panelImageQuality.Size = New System.Drawing.Size(208, 27)
        Me.panelImageQuality.TabIndex = 4
        '
        'radio2ImageQuality
        '
        Me.radio2ImageQuality.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radio2ImageQuality.Location = New System.Drawing.Point(128, 0)
        Me.radio2ImageQuality.Name = "radio2ImageQuality"
        Me.radio2ImageQuality.Size = New System.Drawing.Size(64, 24)
        Me.radio2ImageQuality.TabIndex = 2
        Me.radio2ImageQuality.Tag = "2"
        Me.radio2ImageQuality.Text = "Best"
        '
        'radio1ImageQuality
        '
        Me.radio1ImageQuality.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radio1ImageQuality.Location = New System.Drawing.Point(64, 0)
        Me.radio1ImageQuality.Name = "radio1ImageQuality"
        Me.radio1ImageQuality.Size = New System.Drawing.Size(64, 24)
        Me.radio1ImageQuality.TabIndex = 1
        Me.radio1ImageQuality.Tag = "1"
        Me.radio1ImageQuality.Text = "Better"
        '
        'radio0ImageQuality
        '
        Me.radio0ImageQuality.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radio0ImageQuality.Location = New System.Drawing.Point(0, 0)
        Me.radio0ImageQuality.Name = "radio0ImageQuality"
        Me.radio0ImageQuality.Size = New System.Drawing.Size(64, 24)
        Me.radio0ImageQuality.TabIndex = 0
        Me.radio0ImageQuality.Tag = "0"
        Me.radio0ImageQuality.Text = "Good"
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(208, 147)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 16)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "columns"
        '
        'Label11
        '
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Location = New System.Drawing.Point(296, 148)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 16)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Size:"
        '
        'panelSep1
        '
        Me.panelSep1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep1.Location = New System.Drawing.Point(8, 48)
        Me.panelSep1.Name = "panelSep1"
        Me.panelSep1.Size = New System.Drawing.Size(408, 24)
        Me.panelSep1.TabIndex = 9
        Me.panelSep1.Tag = "Index Page"
        '
        'panelSep2
        '
        Me.panelSep2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep2.Location = New System.Drawing.Point(8, 184)
        Me.panelSep2.Name = "panelSep2"
        Me.panelSep2.Size = New System.Drawing.Size(408, 24)
        Me.panelSep2.TabIndex = 14
        Me.panelSep2.Tag = "Picture Options"
        '
        'helpPage
        '
        Me.helpPage.HelpNamespace = "Galleria.chm"
        '
        'textImageSize
        '
        Me.textImageSize.Location = New System.Drawing.Point(152, 248)
        Me.textImageSize.Name = "textImageSize"
        Me.textImageSize.Size = New System.Drawing.Size(56, 21)
        Me.textImageSize.TabIndex = 17
        Me.textImageSize.Text = ""
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(24, 251)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Maximum Image Size:"
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(216, 251)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "pixels"
        '
        'WizPageGallery
        '
        Me.Controls.Add(Me.textImageSize)
        Me.Controls.Add(Me.panelSep2)
        Me.Controls.Add(Me.panelSep1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.panelImageQuality)
        Me.Controls.Add(Me.checkFancyBorders)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.checkBrighten)
        Me.Controls.Add(Me.checkSharpen)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.comboThumbnailSize)
        Me.Controls.Add(Me.numNumColumns)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.textDescription)
        Me.Controls.Add(Me.textName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.helpPage.SetHelpKeyword(Me, "wizard.htm#Wizard1")
        Me.helpPage.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "WizPageGallery"
        Me.helpPage.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(424, 352)
        CType(Me.numNumColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelImageQuality.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents textName As System.Windows.Forms.TextBox
    Friend WithEvents textDescription As System.Windows.Forms.TextBox
    Friend WithEvents numNumColumns As System.Windows.Forms.NumericUpDown
    Friend WithEvents comboThumbnailSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents checkBrighten As System.Windows.Forms.CheckBox
    Friend WithEvents checkSharpen As System.Windows.Forms.CheckBox
    Friend WithEvents checkFancyBorders As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents panelImageQuality As System.Windows.Forms.Panel
    Public WithEvents radio2ImageQuality As System.Windows.Forms.RadioButton
    Public WithEvents radio1ImageQuality As System.Windows.Forms.RadioButton
    Public WithEvents radio0ImageQuality As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents panelSep1 As System.Windows.Forms.Panel
    Friend WithEvents panelSep2 As System.Windows.Forms.Panel
    Friend WithEvents helpPage As System.Windows.Forms.HelpProvider
    Friend WithEvents textImageSize As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
