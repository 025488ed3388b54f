Option Strict On
Option Explicit On 
Partial Class WizPagePrintGallery
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents textName As System.Windows.Forms.TextBox
    Friend WithEvents textDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents numNumPrintColumns As System.Windows.Forms.NumericUpDown
    Friend WithEvents radio1PrintOrientation As System.Windows.Forms.RadioButton
    Friend WithEvents radio0PrintOrientation As System.Windows.Forms.RadioButton
    Friend WithEvents checkPrintPreview As System.Windows.Forms.CheckBox
    Friend WithEvents panelSep1 As System.Windows.Forms.Panel
    Friend WithEvents panelSep2 As System.Windows.Forms.Panel
    Friend WithEvents checkPrintCaptions As System.Windows.Forms.CheckBox
    Friend WithEvents checkPrintDetails As System.Windows.Forms.CheckBox
    Friend WithEvents checkPrintBrighten As System.Windows.Forms.CheckBox
    Friend WithEvents checkPrintSharpen As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents panelSep3 As System.Windows.Forms.Panel
    Friend WithEvents helpPage As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WizPagePrintGallery))
        Me.textName = New System.Windows.Forms.TextBox
        Me.textDescription = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.numNumPrintColumns = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.radio1PrintOrientation = New System.Windows.Forms.RadioButton
        Me.radio0PrintOrientation = New System.Windows.Forms.RadioButton
        Me.panelSep1 = New System.Windows.Forms.Panel
        Me.checkPrintPreview = New System.Windows.Forms.CheckBox
        Me.panelSep2 = New System.Windows.Forms.Panel
        Me.checkPrintCaptions = New System.Windows.Forms.CheckBox
        Me.checkPrintDetails = New System.Windows.Forms.CheckBox
        Me.checkPrintBrighten = New System.Windows.Forms.CheckBox
        Me.checkPrintSharpen = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.panelSep3 = New System.Windows.Forms.Panel
        Me.helpPage = New System.Windows.Forms.HelpProvider
        CType(Me.numNumPrintColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'textName
        '
        Me.textName.Location = New System.Drawing.Point(144, 8)
        Me.textName.Name = "textName"
        Me.textName.Size = New System.Drawing.Size(296, 21)
        Me.textName.TabIndex = 0
        Me.textName.Text = "TextBox1"
        '
        'textDescription
        '
        Me.textDescription.Location = New System.Drawing.Point(144, 40)
        Me.textDescription.Multiline = True
        Me.textDescription.Name = "textDescription"
        Me.textDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.textDescription.Size = New System.Drawing.Size(296, 48)
        Me.textDescription.TabIndex = 1
        Me.textDescription.Text = "TextBox2"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(24, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 23)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Picture Gallery Title:"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(24, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 32)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Gallery Description:"
        '
        'numNumPrintColumns
        '
        Me.numNumPrintColumns.Location = New System.Drawing.Point(144, 128)
        Me.numNumPrintColumns.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numNumPrintColumns.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numNumPrintColumns.Name = "numNumPrintColumns"
        Me.numNumPrintColumns.Size = New System.Drawing.Size(48, 21)
        Me.numNumPrintColumns.TabIndex = 2
        Me.numNumPrintColumns.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numNumPrintColumns.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(24, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 24)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Columns of Pictures:"
        '
        'radio1PrintOrientation
        '
        Me.radio1PrintOrientation.Image = CType(resources.GetObject("radio1PrintOrientation.Image"), System.Drawing.Image)
        Me.radio1PrintOrientation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.radio1PrintOrientation.Location = New System.Drawing.Point(344, 128)
        Me.radio1PrintOrientation.Name = "radio1PrintOrientation"
        Me.radio1PrintOrientation.Size = New System.Drawing.Size(96, 24)
        Me.radio1PrintOrientation.TabIndex = 4
        Me.radio1PrintOrientation.Tag = "1"
        Me.radio1PrintOrientation.Text = "      Landscape"
        '
        'radio0PrintOrientation
        '
        Me.radio0PrintOrientation.Image = CType(resources.GetObject("radio0PrintOrientation.Image"), System.Drawing.Image)
        Me.radio0PrintOrientation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.radio0PrintOrientation.Location = New System.Drawing.Point(256, 128)
        Me.radio0PrintOrientation.Name = "radio0PrintOrientation"
        Me.radio0PrintOrientation.Size = New System.Drawing.Size(88, 24)
        Me.radio0PrintOrientation.TabIndex = 3
        Me.radio0PrintOrientation.Tag = "0"
        Me.radio0PrintOrientation.Text = "      Portrait"
        '
        'panelSep1
        '
        Me.panelSep1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep1.Location = New System.Drawing.Point(8, 96)
        Me.panelSep1.Name = "panelSep1"
        Me.panelSep1.Size = New System.Drawing.Size(192, 24)
        Me.panelSep1.TabIndex = 12
        Me.panelSep1.Tag = "Picture Layout"
        '
        'checkPrintPreview
        '
        Me.checkPrintPreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkPrintPreview.Location = New System.Drawing.Point(24, 312)
        Me.checkPrintPreview.Name = "checkPrintPreview"
        Me.checkPrintPreview.Size = New System.Drawing.Size(200, 24)
        Me.checkPrintPreview.TabIndex = 9
        Me.checkPrintPreview.Text = "Preview the results before printing"
        '
        'panelSep2
        '
        Me.panelSep2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep2.Location = New System.Drawing.Point(8, 164)
        Me.panelSep2.Name = "panelSep2"
        Me.panelSep2.Size = New System.Drawing.Size(432, 24)
        Me.panelSep2.TabIndex = 15
        Me.panelSep2.Tag = "Other Print Options"
        '
        'checkPrintCaptions
        '
        Me.checkPrintCaptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkPrintCaptions.Location = New System.Drawing.Point(144, 248)
        Me.checkPrintCaptions.Name = "checkPrintCaptions"
        Me.checkPrintCaptions.Size = New System.Drawing.Size(224, 24)
        Me.checkPrintCaptions.TabIndex = 7
        Me.checkPrintCaptions.Text = "Print page titles and picture captions"
        '
        'checkPrintDetails
        '
        Me.checkPrintDetails.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkPrintDetails.Location = New System.Drawing.Point(160, 272)
        Me.checkPrintDetails.Name = "checkPrintDetails"
        Me.checkPrintDetails.Size = New System.Drawing.Size(280, 24)
        Me.checkPrintDetails.TabIndex = 8
        Me.checkPrintDetails.Text = "Include picture details (filename, dimensions, etc.)"
        '
        'checkPrintBrighten
        '
        Me.checkPrintBrighten.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkPrintBrighten.Location = New System.Drawing.Point(144, 216)
        Me.checkPrintBrighten.Name = "checkPrintBrighten"
        Me.checkPrintBrighten.Size = New System.Drawing.Size(248, 24)
        Me.checkPrintBrighten.TabIndex = 6
        Me.checkPrintBrighten.Text = "Increase the brightness of the pictures"
        '
        'checkPrintSharpen
        '
        Me.checkPrintSharpen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkPrintSharpen.Location = New System.Drawing.Point(144, 192)
        Me.checkPrintSharpen.Name = "checkPrintSharpen"
        Me.checkPrintSharpen.Size = New System.Drawing.Size(296, 24)
        Me.checkPrintSharpen.TabIndex = 5
        Me.checkPrintSharpen.Text = "Increase the sharpness of the pictures"
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(24, 196)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 23)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Enhancements:"
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(24, 251)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 23)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Labels:"
        '
        'panelSep3
        '
        Me.panelSep3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelSep3.Location = New System.Drawing.Point(240, 96)
        Me.panelSep3.Name = "panelSep3"
        Me.panelSep3.Size = New System.Drawing.Size(200, 24)
        Me.panelSep3.TabIndex = 13
        Me.panelSep3.Tag = "Page Orientation"
        '
        'helpPage
        '
        Me.helpPage.HelpNamespace = "Galleria.chm"
        '
        'WizPagePrintGallery
        '
        Me.Controls.Add(Me.panelSep3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.checkPrintCaptions)
        Me.Controls.Add(Me.checkPrintDetails)
        Me.Controls.Add(Me.checkPrintBrighten)
        Me.Controls.Add(Me.checkPrintSharpen)
        Me.Controls.Add(Me.panelSep2)
        Me.Controls.Add(Me.checkPrintPreview)
        Me.Controls.Add(Me.panelSep1)
        Me.Controls.Add(Me.radio0PrintOrientation)
        Me.Controls.Add(Me.radio1PrintOrientation)
        Me.Controls.Add(Me.numNumPrintColumns)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.textDescription)
        Me.Controls.Add(Me.textName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.helpPage.SetHelpKeyword(Me, "pwizard.htm")
        Me.helpPage.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "WizPagePrintGallery"
        Me.helpPage.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(448, 344)
        CType(Me.numNumPrintColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
