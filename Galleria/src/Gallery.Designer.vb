<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gallery
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileClear As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpContents As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWebGalleria As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWebJALVETOR As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpFeedback As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWebPurchase As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpRegister As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents dlgOpenProject As System.Windows.Forms.OpenFileDialog
    Friend WithEvents groupSource As System.Windows.Forms.GroupBox
    Friend WithEvents buttonCopyAll As System.Windows.Forms.Button
    Friend WithEvents buttonCopy As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fileSource As IxvaNo.FileHistoryBox
    Friend WithEvents lvSource As System.Windows.Forms.ListView
    Friend WithEvents cmnuSource As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuSourceCopyAll As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuSourceCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuSourceSortByName As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuSourceSortByDate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuSourceView As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents groupSelected As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lComment As System.Windows.Forms.Label
    Friend WithEvents textFileComment As System.Windows.Forms.TextBox
    Friend WithEvents lvSelected As System.Windows.Forms.ListView
    Friend WithEvents cmnuPicture As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuPictureRename As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPictureDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPictureDeleteAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPictureRotateLeft As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPictureRotateRight As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPictureView As System.Windows.Forms.MenuItem
    Friend WithEvents imagesSourceLarge As System.Windows.Forms.ImageList
    Friend WithEvents imagesSelectedLarge As System.Windows.Forms.ImageList
    Friend WithEvents buttonExit As System.Windows.Forms.Button
    Friend WithEvents buttonPrint As System.Windows.Forms.Button
    Friend WithEvents buttonCreate As System.Windows.Forms.Button
    Friend WithEvents panelButtons As System.Windows.Forms.Panel
    Friend WithEvents helpMain As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Gallery))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuFileNew = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileSave = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuFileClear = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuHelpContents = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuWebGalleria = New System.Windows.Forms.MenuItem
        Me.mnuWebJALVETOR = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuHelpFeedback = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.mnuWebPurchase = New System.Windows.Forms.MenuItem
        Me.mnuHelpRegister = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.dlgOpenProject = New System.Windows.Forms.OpenFileDialog
        Me.groupSource = New System.Windows.Forms.GroupBox
        Me.buttonCopyAll = New System.Windows.Forms.Button
        Me.buttonCopy = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.fileSource = New IxvaNo.FileHistoryBox
        Me.lvSource = New System.Windows.Forms.ListView
        Me.cmnuSource = New System.Windows.Forms.ContextMenu
        Me.cmnuSourceCopyAll = New System.Windows.Forms.MenuItem
        Me.cmnuSourceCopy = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.cmnuSourceSortByName = New System.Windows.Forms.MenuItem
        Me.cmnuSourceSortByDate = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.cmnuSourceView = New System.Windows.Forms.MenuItem
        Me.Label2 = New System.Windows.Forms.Label
        Me.groupSelected = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lComment = New System.Windows.Forms.Label
        Me.textFileComment = New System.Windows.Forms.TextBox
        Me.lvSelected = New System.Windows.Forms.ListView
        Me.cmnuPicture = New System.Windows.Forms.ContextMenu
        Me.cmnuPictureRename = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.cmnuPictureDelete = New System.Windows.Forms.MenuItem
        Me.mnuPictureDeleteAll = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.cmnuPictureRotateLeft = New System.Windows.Forms.MenuItem
        Me.cmnuPictureRotateRight = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.cmnuPictureView = New System.Windows.Forms.MenuItem
        Me.imagesSourceLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.imagesSelectedLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.buttonExit = New System.Windows.Forms.Button
        Me.buttonPrint = New System.Windows.Forms.Button
        Me.buttonCreate = New System.Windows.Forms.Button
        Me.panelButtons = New System.Windows.Forms.Panel
        Me.helpMain = New System.Windows.Forms.HelpProvider
        Me.groupSource.SuspendLayout()
        Me.groupSelected.SuspendLayout()
        Me.panelButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem8})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.MenuItem12, Me.mnuFileOpen, Me.mnuFileSave, Me.mnuFileSaveAs, Me.MenuItem5, Me.mnuFileClear, Me.MenuItem6, Me.mnuFileExit})
        Me.MenuItem1.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Index = 0
        Me.mnuFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuFileNew.Text = "&New Project..."
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 1
        Me.MenuItem12.Text = "-"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = 2
        Me.mnuFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuFileOpen.Text = "&Open Project..."
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Index = 3
        Me.mnuFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuFileSave.Text = "&Save Project"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Index = 4
        Me.mnuFileSaveAs.Text = "Save Project &As..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 5
        Me.MenuItem5.Text = "-"
        '
        'mnuFileClear
        '
        Me.mnuFileClear.Index = 6
        Me.mnuFileClear.Text = "&Clear Thumbnail Cache"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 7
        Me.MenuItem6.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 8
        Me.mnuFileExit.Text = "E&xit"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpContents, Me.MenuItem4, Me.mnuWebGalleria, Me.mnuWebJALVETOR, Me.MenuItem3, Me.mnuHelpFeedback, Me.MenuItem13, Me.mnuWebPurchase, Me.mnuHelpRegister, Me.MenuItem10, Me.mnuHelpAbout})
        Me.MenuItem8.Text = "&Help"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Index = 0
        Me.mnuHelpContents.Text = "&Contents..." & ControlChars.Tab & "F1"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.Text = "-"
        '
        'mnuWebGalleria
        '
        Me.mnuWebGalleria.Index = 2
        Me.mnuWebGalleria.Text = "&Galleria Home Page..."
        '
        'mnuWebJALVETOR
        '
        Me.mnuWebJALVETOR.Index = 3
        Me.mnuWebJALVETOR.Text = "&JALVETOR Software Home Page..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.Text = "-"
        '
        'mnuHelpFeedback
        '
        Me.mnuHelpFeedback.Index = 5
        Me.mnuHelpFeedback.Text = "Submit &Feedback..."
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 6
        Me.MenuItem13.Text = "-"
        '
        'mnuWebPurchase
        '
        Me.mnuWebPurchase.Index = 7
        Me.mnuWebPurchase.Text = "&Purchase Galleria..."
        '
        'mnuHelpRegister
        '
        Me.mnuHelpRegister.Index = 8
        Me.mnuHelpRegister.Text = "Enter &Registration Code..."
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 9
        Me.MenuItem10.Text = "-"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 10
        Me.mnuHelpAbout.Text = "&About Galleria..."
        '
        'dlgOpenProject
        '
        Me.dlgOpenProject.Filter = "Galleria Project Files (*.gpr)|*.gpr"
        Me.dlgOpenProject.Multiselect = True
        Me.dlgOpenProject.Title = "Select Project File"
        '
        'groupSource
        '
        Me.groupSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.groupSource.Controls.AddRange(New System.Windows.Forms.Control() {Me.buttonCopyAll, Me.buttonCopy, Me.Label1, Me.fileSource, Me.lvSource, Me.Label2})
        Me.groupSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.groupSource.Location = New System.Drawing.Point(8, 0)
        Me.groupSource.Name = "groupSource"
        Me.groupSource.Size = New System.Drawing.Size(392, 440)
        Me.groupSource.TabIndex = 6
        Me.groupSource.TabStop = False
        Me.groupSource.Text = "Copy Pictures From"
        '
        'buttonCopyAll
        '
        Me.buttonCopyAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.buttonCopyAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.helpMain.SetHelpString(Me.buttonCopyAll, "Click here to copy all pictures in the source directory into your picture gallery" & _
                ".")
        Me.buttonCopyAll.Location = New System.Drawing.Point(200, 408)
        Me.buttonCopyAll.Name = "buttonCopyAll"
        Me.helpMain.SetShowHelp(Me.buttonCopyAll, True)
        Me.buttonCopyAll.Size = New System.Drawing.Size(184, 24)
        Me.buttonCopyAll.TabIndex = 12
        Me.buttonCopyAll.Text = "Copy All Pictures To Gallery"
        '
        'buttonCopy
        '
        Me.buttonCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.buttonCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.helpMain.SetHelpString(Me.buttonCopy, "Click here to copy selected pictures from the source directory into your picture g" & _
                "allery.")
        Me.buttonCopy.Location = New System.Drawing.Point(8, 408)
        Me.buttonCopy.Name = "buttonCopy"
        Me.helpMain.SetShowHelp(Me.buttonCopy, True)
        Me.buttonCopy.Size = New System.Drawing.Size(184, 24)
        Me.buttonCopy.TabIndex = 11
        Me.buttonCopy.Text = "Copy Selected Pictures To Gallery"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(376, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Select a directory from which to copy pictures into your picture gallery:"
        '
        'fileSource
        '
        Me.fileSource.AllowEmpty = False
        Me.fileSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fileSource.Filename = ""
        Me.helpMain.SetHelpString(Me.fileSource, "Select a directory where pictures are stored.")
        Me.fileSource.Location = New System.Drawing.Point(8, 47)
        Me.fileSource.MaxHistory = 10
        Me.fileSource.Name = "fileSource"
        Me.fileSource.PathOnly = True
        Me.fileSource.RegistryPath = "FENLATIX\Galleria"
        Me.helpMain.SetShowHelp(Me.fileSource, True)
        Me.fileSource.Size = New System.Drawing.Size(376, 22)
        Me.fileSource.TabIndex = 7
        '
        'lvSource
        '
        Me.lvSource.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSource.ContextMenu = Me.cmnuSource
        Me.helpMain.SetHelpString(Me.lvSource, "Copy pictures from here into your picture gallery by double-clicking them, or by c" & _
                "licking the right mouse button and choosing Copy All or Copy Selected.")
        Me.lvSource.Location = New System.Drawing.Point(8, 95)
        Me.lvSource.Name = "lvSource"
        Me.helpMain.SetShowHelp(Me.lvSource, True)
        Me.lvSource.Size = New System.Drawing.Size(376, 305)
        Me.lvSource.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvSource.TabIndex = 6
        '
        'cmnuSource
        '
        Me.cmnuSource.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuSourceCopyAll, Me.cmnuSourceCopy, Me.MenuItem2, Me.MenuItem14, Me.MenuItem17, Me.cmnuSourceView})
        '
        'cmnuSourceCopyAll
        '
        Me.cmnuSourceCopyAll.Index = 0
        Me.cmnuSourceCopyAll.Text = "Copy &All"
        '
        'cmnuSourceCopy
        '
        Me.cmnuSourceCopy.Index = 1
        Me.cmnuSourceCopy.Text = "&Copy Selected"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "-"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 3
        Me.MenuItem14.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuSourceSortByName, Me.cmnuSourceSortByDate})
        Me.MenuItem14.Text = "Sort By"
        '
        'cmnuSourceSortByName
        '
        Me.cmnuSourceSortByName.Index = 0
        Me.cmnuSourceSortByName.Text = "&Name"
        '
        'cmnuSourceSortByDate
        '
        Me.cmnuSourceSortByDate.Checked = True
        Me.cmnuSourceSortByDate.Index = 1
        Me.cmnuSourceSortByDate.Text = "&Date"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 4
        Me.MenuItem17.Text = "-"
        '
        'cmnuSourceView
        '
        Me.cmnuSourceView.Index = 5
        Me.cmnuSourceView.Text = "&View Picture..."
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(8, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(376, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Double-click a picture to copy it or right-click to view more options."
        '
        'groupSelected
        '
        Me.groupSelected.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupSelected.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.lComment, Me.textFileComment, Me.lvSelected})
        Me.groupSelected.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.groupSelected.Location = New System.Drawing.Point(408, 0)
        Me.groupSelected.Name = "groupSelected"
        Me.groupSelected.Size = New System.Drawing.Size(344, 400)
        Me.groupSelected.TabIndex = 7
        Me.groupSelected.TabStop = False
        Me.groupSelected.Text = "Selected Pictures for Gallery"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(8, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(328, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Double-click pictures to view or right-click for more options."
        '
        'lComment
        '
        Me.lComment.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.lComment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lComment.Location = New System.Drawing.Point(5, 355)
        Me.lComment.Name = "lComment"
        Me.lComment.Size = New System.Drawing.Size(56, 16)
        Me.lComment.TabIndex = 3
        Me.lComment.Text = "Comment:"
        Me.lComment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'textFileComment
        '
        Me.textFileComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textFileComment.Enabled = False
        Me.helpMain.SetHelpString(Me.textFileComment, "Enter a more detailed comment for the currently selected picture here.")
        Me.textFileComment.Location = New System.Drawing.Point(64, 352)
        Me.textFileComment.Multiline = True
        Me.textFileComment.Name = "textFileComment"
        Me.helpMain.SetShowHelp(Me.textFileComment, True)
        Me.textFileComment.Size = New System.Drawing.Size(272, 40)
        Me.textFileComment.TabIndex = 2
        Me.textFileComment.Text = ""
        '
        'lvSelected
        '
        Me.lvSelected.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSelected.ContextMenu = Me.cmnuPicture
        Me.helpMain.SetHelpString(Me.lvSelected, "The pictures displayed here will be included in your picture gallery.  Right-click" & _
                " on a picture for more options.")
        Me.lvSelected.HideSelection = False
        Me.lvSelected.LabelEdit = True
        Me.lvSelected.Location = New System.Drawing.Point(8, 47)
        Me.lvSelected.MultiSelect = False
        Me.lvSelected.Name = "lvSelected"
        Me.helpMain.SetShowHelp(Me.lvSelected, True)
        Me.lvSelected.Size = New System.Drawing.Size(328, 297)
        Me.lvSelected.TabIndex = 1
        '
        'cmnuPicture
        '
        Me.cmnuPicture.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuPictureRename, Me.MenuItem11, Me.cmnuPictureDelete, Me.mnuPictureDeleteAll, Me.MenuItem9, Me.cmnuPictureRotateLeft, Me.cmnuPictureRotateRight, Me.MenuItem7, Me.cmnuPictureView})
        '
        'cmnuPictureRename
        '
        Me.cmnuPictureRename.Index = 0
        Me.cmnuPictureRename.Text = "&Rename..."
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 1
        Me.MenuItem11.Text = "-"
        '
        'cmnuPictureDelete
        '
        Me.cmnuPictureDelete.Index = 2
        Me.cmnuPictureDelete.Text = "Remove Picture"
        '
        'mnuPictureDeleteAll
        '
        Me.mnuPictureDeleteAll.Index = 3
        Me.mnuPictureDeleteAll.Text = "Remove All Pictures"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 4
        Me.MenuItem9.Text = "-"
        '
        'cmnuPictureRotateLeft
        '
        Me.cmnuPictureRotateLeft.Index = 5
        Me.cmnuPictureRotateLeft.Text = "Rotate &Left"
        '
        'cmnuPictureRotateRight
        '
        Me.cmnuPictureRotateRight.Index = 6
        Me.cmnuPictureRotateRight.Text = "Rotate &Right"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 7
        Me.MenuItem7.Text = "-"
        '
        'cmnuPictureView
        '
        Me.cmnuPictureView.Index = 8
        Me.cmnuPictureView.Text = "&View Picture..."
        '
        'imagesSourceLarge
        '
        Me.imagesSourceLarge.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imagesSourceLarge.ImageSize = New System.Drawing.Size(64, 64)
        Me.imagesSourceLarge.TransparentColor = System.Drawing.Color.Transparent
        '
        'imagesSelectedLarge
        '
        Me.imagesSelectedLarge.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imagesSelectedLarge.ImageSize = New System.Drawing.Size(16, 16)
        Me.imagesSelectedLarge.TransparentColor = System.Drawing.Color.Transparent
        '
        'buttonExit
        '
        Me.buttonExit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.buttonExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.helpMain.SetHelpString(Me.buttonExit, "Exit Galleria and return to the Windows desktop.")
        Me.buttonExit.Location = New System.Drawing.Point(256, 0)
        Me.buttonExit.Name = "buttonExit"
        Me.helpMain.SetShowHelp(Me.buttonExit, True)
        Me.buttonExit.Size = New System.Drawing.Size(88, 32)
        Me.buttonExit.TabIndex = 9
        Me.buttonExit.Text = "Exit"
        '
        'buttonPrint
        '
        Me.buttonPrint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.buttonPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.helpMain.SetHelpString(Me.buttonPrint, "Opens the Print Picture Gallery Wizard for printing the current picture gallery t" & _
                "o a printer.")
        Me.buttonPrint.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.buttonPrint.Location = New System.Drawing.Point(0, 0)
        Me.buttonPrint.Name = "buttonPrint"
        Me.helpMain.SetShowHelp(Me.buttonPrint, True)
        Me.buttonPrint.Size = New System.Drawing.Size(120, 32)
        Me.buttonPrint.TabIndex = 13
        Me.buttonPrint.Text = "&Print Gallery..."
        '
        'buttonCreate
        '
        Me.buttonCreate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonCreate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.helpMain.SetHelpString(Me.buttonCreate, "Opens the Create Picture Gallery Wizard for saving a picture gallery to disk or t" & _
                "o an Ftp site.")
        Me.buttonCreate.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.buttonCreate.Location = New System.Drawing.Point(128, 0)
        Me.buttonCreate.Name = "buttonCreate"
        Me.helpMain.SetShowHelp(Me.buttonCreate, True)
        Me.buttonCreate.Size = New System.Drawing.Size(120, 32)
        Me.buttonCreate.TabIndex = 12
        Me.buttonCreate.Text = "&Web Gallery..."
        '
        'panelButtons
        '
        Me.panelButtons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.buttonExit, Me.buttonPrint, Me.buttonCreate})
        Me.panelButtons.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelButtons.Location = New System.Drawing.Point(408, 408)
        Me.panelButtons.Name = "panelButtons"
        Me.panelButtons.Size = New System.Drawing.Size(344, 32)
        Me.panelButtons.TabIndex = 14
        '
        'helpMain
        '
        Me.helpMain.HelpNamespace = "Galleria.chm"
        '
        'Gallery
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(760, 449)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.panelButtons, Me.groupSelected, Me.groupSource})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpButton = True
        Me.helpMain.SetHelpKeyword(Me, "")
        Me.helpMain.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.mnuMain
        Me.Name = "Gallery"
        Me.helpMain.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Galleria © 2003, 2004 Alex Sample"
        Me.groupSource.ResumeLayout(False)
        Me.groupSelected.ResumeLayout(False)
        Me.panelButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
