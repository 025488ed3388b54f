' Implements the main window, which has a source list of picture thumbnails from one folder and a
' gallery list of pictures copied from it, plus a project object that stores the gallery and its
' settings. At load it restores the last project from defaults.xml under the startup path and
' rebuilds both lists, using cached thumbnail bitmaps where they exist. The create, print and
' new-project commands each copy the project, show a wizard bound to it, and restore the copy if
' the wizard is cancelled. Before the project is saved or handed to a builder,
' UpdateProjectPictures copies the gallery list's item tags into Project.Pictures. Closing the
' window writes the project defaults and both thumbnail caches.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports JALVETOR.Indolence
Imports JALVETOR.Dispensation

Public Class Gallery

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AppSettings.Current = New AppSettings("Galleria")
        ' The license object is created here but only started in Load, after the EULA has been
        ' accepted.
        License = New AppLicenses
        FormHelper.Add(Me)
        SetupHelp()
    End Sub

    ''' <summary>
    ''' Main application entry point.
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> Public Shared Sub Main()
        ' Runs the form's message loop until the window closes; the constructor has already set
        ' the shared settings object that Load reads.
        Dim app As New Gallery()
        Application.Run(app)
    End Sub

#Region "Class Variables"
    ''' <summary>
    ''' Both dialogs are created in Load and start from the last project filename stored in
    ''' settings.
    ''' </summary>
    Private OpenFileDlg As OpenFileDialog
    Private SaveFileDlg As SaveFileDialog
    ''' <summary>
    ''' Replaced by a new builder on each create or print run, built from the Project as it stands
    ''' then.
    ''' </summary>
    Private WithEvents Builder As GalleryBuilder
    Private License As AppLicenses
    Private Bar As ProgressDialog
    ''' <summary>
    ''' Set first by RestoreDefaults in Load, then replaced by Open, by a cancelled wizard's copy,
    ''' or edited in place by the wizards.
    ''' </summary>
    Private Project As GalleryProject
    ''' <summary>
    ''' True while code sets the folder box or rebuilds lists itself, so the box's FileChanged event
    ''' does not start a second rebuild of the source list.
    ''' </summary>
    Private SuppressFileChangeHandler As Boolean = False
    ''' <summary>
    ''' The wizard and its three page fields are replaced on each create run; SetPathname reaches
    ''' the publishing page through SendToPage.
    ''' </summary>
    Private WizardDlg As WizardDialog
    Private GalleryPage As WizPageGallery
    Private HtmlPage As WizPageOutput
    Private SendToPage As WizPageSendTo
#End Region
    Private Sub SetupHelp()
    End Sub
    ''' <summary>
    ''' The order matters: EULA, then license start, restored window position, default project
    ''' folder, file dialogs and caption, and only then the slow thumbnail work.
    ''' </summary>
    Private Sub Gallery_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If SystemInformation.WorkingArea.Width < 800 Then
            MessageBox.Show("Galleria functions best with a desktop resolution of 800x600 or higher." + ControlChars.NewLine + _
                            "Please adjust your Display Properties Screen Area setting.")
        End If
        ' The EULA is shown until it has been accepted once; the flag is stored only on OK.
        If Not (AppSettings.Current.GetBool("ShownEULA", False)) Then
            Dim d As New EulaDialog
            d.LicenseFilename = "EULA.txt"
            If d.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                ' Closed once Load is over: Mono fails on a window closed while it is still being created.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
                Return
            Else
                AppSettings.Current.SetValue("ShownEULA", True)
            End If
        End If
        ' Runs only after the EULA is accepted, because a declined EULA returns before this line.
        License.StartupApp()
        ' Source and gallery thumbnails are both 80 by 80 pixels, so a picture copied from the
        ' source list can reuse its image as is.
        imagesSelectedLarge.Images.Clear()
        imagesSelectedLarge.ImageSize = New Drawing.Size(80, 80)
        AppSettings.Current.RestoreFormPos(Me)

        ' The default folder is created under the user's documents folder if missing, so the
        ' dialogs always start in a folder that exists.
        Dim DefaultPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        DefaultPath = System.IO.Path.Combine(DefaultPath, "Galleria Projects")
        If Not (IO.Directory.Exists(DefaultPath)) Then IO.Directory.CreateDirectory(DefaultPath)

        OpenFileDlg = New OpenFileDialog()
        ' With no saved project filename, the open dialog starts at the folder path itself.
        OpenFileDlg.FileName = AppSettings.Current.GetString("ProjectFilename", DefaultPath)
        SaveFileDlg = New SaveFileDialog()
        SaveFileDlg.FileName = AppSettings.Current.GetString("ProjectFilename", IO.Path.Combine(DefaultPath, "My Gallery.galleria"))
        SetCaption()

        ' The window is shown and given one round of event processing before the lists are filled,
        ' so it paints before thumbnails are generated.
        Busy()
        Show()
        Application.DoEvents()
        PopulateFromDefaults()
        Busy(False)
    End Sub
    Private Sub Gallery_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
    End Sub
    ''' <summary>
    ''' Saves the gallery into the project, then writes defaults.xml and both thumbnail caches, then
    ''' the folder box's history.
    ''' </summary>
    Private Sub Gallery_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' Declining the EULA closes the window before any project is loaded, so there is nothing to save.
        If (Project Is Nothing) Then Return
        ' Must come before SaveDefaults so defaults.xml holds the gallery as currently shown.
        UpdateProjectPictures()
        SaveDefaults()
        fileSource.SaveHistory()
    End Sub
    ''' <summary>
    ''' Ctrl+P runs print and Ctrl+W runs create, through the same handlers as the buttons.
    ''' </summary>
    Private Sub Gallery_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.P And e.Control = True Then
            buttonPrint_Click(sender, New EventArgs)
            e.Handled = True
        ElseIf e.KeyCode = Keys.W And e.Control = True Then
            buttonCreate_Click(sender, New EventArgs)
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the source list when the user picks another folder; ignored while code sets the
    ''' folder itself.
    ''' </summary>
    Private Sub HandleFileChanged(ByVal sender As Object, ByVal e As EventArgs) Handles fileSource.FileChanged
        If SuppressFileChangeHandler Then Return
        PopulateSourceList(fileSource.Filename)
    End Sub
    ''' <summary>
    ''' Shows the wait cursor and disables the folder box and the command buttons while busy;
    ''' DoEvents lets the change paint before long work starts.
    ''' </summary>
    Private Sub Busy(Optional ByVal IsBusy As Boolean = True)
        If IsBusy Then
            Me.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
        End If
        fileSource.Enabled = Not (IsBusy)
        buttonExit.Enabled = Not (IsBusy)
        buttonPrint.Enabled = Not (IsBusy)
        buttonCreate.Enabled = Not (IsBusy)
        buttonCopy.Enabled = Not (IsBusy)
        buttonCopyAll.Enabled = Not (IsBusy)
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' The exit button is pinned to the right, and print and create share the rest with an 8 pixel
    ''' gap. Example: panel width 400, exit width 80 gives 320, so print is 152 wide at 0, create is
    ''' 152 wide at 160, and exit sits at 320.
    ''' </summary>
    Private Sub panelButtons_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles panelButtons.Resize
        Dim btnWidth As Integer = panelButtons.Width - buttonExit.Width
        buttonExit.Left = panelButtons.Width - buttonExit.Width
        buttonPrint.Width = CInt(btnWidth / 2 - 8)
        buttonPrint.Left = 0
        buttonCreate.Width = CInt(btnWidth / 2 - 8)
        buttonCreate.Left = buttonPrint.Left + buttonPrint.Width + 8
    End Sub
    ''' <summary>
    ''' Loads the file into the given bitmap object, scales it to the list's thumbnail size, turns
    ''' and sharpens it, pads it to full size, then copies it into a managed Bitmap. The caller's
    ''' bitmap object is disposed on success.
    ''' </summary>
    Private Function CreateThumbnailImage(ByVal Filename As String, ByRef NXBM As NIPX.NXBitmap, _
                                          Optional ByVal Rotation As Integer = 0) As Bitmap
        ' A file that cannot be loaded gets a blank bitmap of thumbnail size, 80 by 80, so the
        ' list still gets one image per item.
        Try
            NXBM.Load(Filename, Nothing)
        Catch e As Exception
            Return New Bitmap(imagesSourceLarge.ImageSize.Width, imagesSourceLarge.ImageSize.Height)
        End Try
        NXBM.Resize(imagesSourceLarge.ImageSize.Width, imagesSourceLarge.ImageSize.Height, True, False)
        ' Rotation counts quarter turns: -1 turns by -90 degrees, 1 by 90, and 0 skips the turn.
        If Not (Rotation = 0) Then NXBM.Rotate(90 * Rotation, 0)
        NXBM.Sharpen(100)
        ' A side left shorter after scaling is padded out to the full thumbnail size. Example: a
        ' wide picture scaled to 80 by 60 becomes 80 by 80.
        If NXBM.Width < imagesSourceLarge.ImageSize.Width Or _
            NXBM.Height < imagesSourceLarge.ImageSize.Height Then
            NXBM.Expand(imagesSourceLarge.ImageSize.Width, imagesSourceLarge.ImageSize.Height, 8421504, 0, 0)
        End If
        ' The managed Bitmap is made from the bitmap handle before Dispose, so the returned image
        ' stays usable afterwards.
        Dim hbm As New IntPtr(NXBM.hBitmap)
        Dim bmNew As Bitmap = Bitmap.FromHbitmap(hbm)
        NXBM.Dispose()
        Return bmNew
    End Function
    ''' <summary>
    ''' Writes each list thumbnail into a cache folder under the startup path. An existing cache
    ''' file is never overwritten, so the picture's rotation is part of its name.
    ''' </summary>
    Private Sub SaveThumbnails(ByVal Pathname As String, ByRef LV As ListView)
        ' The cache folder is relative to the application's startup path, not to the project or
        ' picture folders.
        Dim CachePath As String = System.IO.Path.Combine(Application.StartupPath, Pathname)
        If Not (IO.Directory.Exists(CachePath)) Then IO.Directory.CreateDirectory(CachePath)
        Dim LI As ListViewItem
        Dim GPI As GalleryPictureInfo
        Dim im As Image
        Dim ThumbFile As String
        ' Each item's image is found through its ImageIndex, and its file and rotation through the
        ' picture info in its Tag.
        For i As Integer = 0 To LV.Items.Count - 1
            Application.DoEvents()
            LI = LV.Items(i)
            GPI = CType(LI.Tag, GalleryPictureInfo)
            im = LV.LargeImageList.Images(LI.ImageIndex)
            ThumbFile = ThumbnailFilename(CachePath, GPI.Filename, GPI.Rotation)
            ' Existing files are left alone, so a cached thumbnail is only replaced after
            ' ClearThumbnailCache deletes the folders.
            If Not (IO.File.Exists(ThumbFile)) Then im.Save(ThumbFile, Imaging.ImageFormat.Bmp)
        Next
    End Sub
    ''' <summary>
    ''' Key is the name without extension plus the full path's hash and the rotation. Example:
    ''' C:\Pics\beach.jpg unrotated becomes "beach-&lt;hash&gt;-0.bmp", so same-named files in other
    ''' folders get separate entries.
    ''' </summary>
    Private Shared Function ThumbnailFilename(ByVal CachePath As String, ByVal Target As String, ByVal Rotation As Integer) As String
        ' Only the base name passes through Path.Combine; the hash, the rotation and ".bmp" are
        ' added as plain text.
        Return System.IO.Path.Combine(CachePath, System.IO.Path.GetFileNameWithoutExtension(Target)) + "-" + Target.GetHashCode().ToString + "-" + Rotation.ToString + ".bmp"
    End Function
    ''' <summary>
    ''' Reads the file that SaveThumbnails wrote. Returns Nothing when there is no cache folder or
    ''' no file.
    ''' </summary>
    Private Function FindThumbnail(ByVal Pathname As String, ByVal Target As String, Optional ByVal Rotation As Integer = 0) As Bitmap
        ' Uses the same naming as SaveThumbnails, so a lookup only succeeds with the same full
        ' path and rotation.
        Dim result As Bitmap = Nothing
        Dim CachePath As String = System.IO.Path.Combine(Application.StartupPath, Pathname)
        If IO.Directory.Exists(CachePath) Then
            Dim ThumbFile As String = ThumbnailFilename(CachePath, Target, Rotation)
            Dim im As Image
            If IO.File.Exists(ThumbFile) Then
                im = Image.FromFile(ThumbFile)
                ' The loaded image is copied and then disposed, so the cache file is not held open
                ' and the cache folders can be deleted later.
                result = New Bitmap(im)
                im.Dispose()
            End If
        End If
        Return (result)
    End Function
    Private Sub ClearThumbnailCache()
        ' Two progress steps, one for each cache folder.
        Dim Progress As New ProgressDialog("Clearing stored thumbnails", 2, False)
        Try
            Application.DoEvents()
            Progress.Show(Me, True)
            If IO.Directory.Exists(System.IO.Path.Combine(Application.StartupPath, "SourceCache")) Then
                IO.Directory.Delete(System.IO.Path.Combine(Application.StartupPath, "SourceCache"), True)
            End If
            Progress.Increment()
            If IO.Directory.Exists(System.IO.Path.Combine(Application.StartupPath, "SelectedCache")) Then
                IO.Directory.Delete(System.IO.Path.Combine(Application.StartupPath, "SelectedCache"), True)
            End If
            Progress.Close()
        Catch e As IO.IOException
            Progress.Close()
            MessageBox.Show(e.Message)
            Return
        End Try
        ' Rebuild the lists from the folder and gallery shown now
        SuppressFileChangeHandler = True
        ' The gallery must be saved into the project before the lists are rebuilt, because the
        ' gallery list is refilled from Project.Pictures.
        UpdateProjectPictures()
        PopulateSourceList(Project.SourcePath)
        PopulateSelectedFromProject()
        SuppressFileChangeHandler = False
    End Sub
    ''' <summary>
    ''' Adds one item per file to the source list, reading a cached thumbnail when one exists and
    ''' making a new one otherwise, and advances the progress bar once per file.
    ''' </summary>
    Private Sub PopulateSourceListFrom(ByRef Files() As IO.FileInfo, ByRef NXBM As NIPX.NXBitmap, _
                                       ByRef Progress As ProgressDialog)
        ' UBound of an empty array is -1, so no files means no work.
        If UBound(Files) < 0 Then Return
        For Each fi As IO.FileInfo In Files
            Application.DoEvents()
            ' Source thumbnails are always looked up unrotated, since source items carry no
            ' rotation here.
            Dim bm As Bitmap = FindThumbnail("SourceCache", fi.FullName)
            If (bm Is Nothing) Then bm = CreateThumbnailImage(fi.FullName, NXBM)
            imagesSourceLarge.Images.Add(bm)
            Dim GPI As New GalleryPictureInfo(fi.FullName)
            ' The item carries the file's creation time in its picture info.
            GPI.Modified = fi.CreationTime
            ' The new item points at the image just added, whose index is the image count minus
            ' one, which keeps items and images in step.
            Dim LI As New ListViewItem(System.IO.Path.GetFileName(GPI.Filename), imagesSourceLarge.Images.Count - 1)
            LI.Tag = GPI
            lvSource.Items.Add(LI)
            Progress.Increment()
        Next
    End Sub
    ''' <summary>
    ''' Clears and refills the source list from one folder, then sorts it by the checked sort menu
    ''' entry.
    ''' </summary>
    Private Sub PopulateSourceList(ByVal Pathname As String)
        ' In Visual Basic an empty string also equals Nothing, so an empty path returns here too.
        If Pathname = Nothing Then Return
        Busy()
        Dim Dir As New IO.DirectoryInfo(Pathname)
        Dim NXBM As New NIPX.NXBitmap
        imagesSourceLarge.Images.Clear()
        imagesSourceLarge.ImageSize = New Drawing.Size(80, 80)
        lvSource.Items.Clear()
        lvSource.View = View.LargeIcon
        lvSource.LargeImageList = imagesSourceLarge
        Dim FileList As New ArrayList
        ' Only .jpg, .gif and .bmp files are listed. A folder that is gone lists none.
        If Dir.Exists Then
            FileList.AddRange(Dir.GetFiles("*.jpg"))
            FileList.AddRange(Dir.GetFiles("*.gif"))
            FileList.AddRange(Dir.GetFiles("*.bmp"))
        End If
        ' The progress dialog is sized to the number of files found, zero when the folder is
        ' missing.
        Dim FileCount As Integer = FileList.Count
        Dim Progress As New ProgressDialog("Generating Source Thumbnails", FileCount, False)
        Progress.Show(Me, False)
        lvSource.BeginUpdate()
        ' When neither sort entry is checked, the list keeps whatever sorter it had before.
        If (cmnuSourceSortByDate.Checked = True) Then
            lvSource.ListViewItemSorter = New ListViewCompareDates()
        ElseIf (cmnuSourceSortByName.Checked = True) Then
            lvSource.ListViewItemSorter = New ListViewCompareNames()
        End If
        PopulateSourceListFrom(CType(FileList.ToArray(GetType(IO.FileInfo)), IO.FileInfo()), NXBM, Progress)
        lvSource.Sort()
        lvSource.EndUpdate()
        Progress.Close()
        ' The gallery list gets its view and image list here because both lists are filled in the
        ' same steps at load and open.
        lvSelected.View = View.LargeIcon
        lvSelected.LargeImageList = imagesSelectedLarge
        ' The bitmap object is released explicitly only when it is a COM object.
        If System.Runtime.InteropServices.Marshal.IsComObject(NXBM) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(NXBM)
        Busy(False)
    End Sub
    ''' <summary>
    ''' Clears the selection and re-sorts the source list by the checked sort entry, without
    ''' regenerating thumbnails.
    ''' </summary>
    Private Sub SortSourceList()
        lvSource.BeginUpdate()
        lvSource.SelectedItems.Clear()
        If (cmnuSourceSortByDate.Checked = True) Then
            lvSource.ListViewItemSorter = New ListViewCompareDates()
        ElseIf (cmnuSourceSortByName.Checked = True) Then
            lvSource.ListViewItemSorter = New ListViewCompareNames()
        End If
        lvSource.Sort()
        lvSource.EndUpdate()
    End Sub
    ''' <summary>
    ''' Sets every item's Selected flag to Value; the list is not redrawn until all items are set.
    ''' </summary>
    Private Sub SelectAllItems(ByRef LV As ListView, Optional ByVal Value As Boolean = True)
        LV.BeginUpdate()
        Dim LI As ListViewItem
        For Each LI In LV.Items
            LI.Selected = Value
        Next
        LV.EndUpdate()
    End Sub
    ''' <summary>
    ''' Appends each selected source item to the gallery, with a copy of its image in the gallery's
    ''' image list and the same picture info as its Tag. The source item is deselected, so another
    ''' press copies nothing until a new selection is made, though the same picture may be added
    ''' more than once.
    ''' </summary>
    Private Sub CopySelected()
        Dim LI As ListViewItem
        lvSource.BeginUpdate()
        For Each LI In lvSource.SelectedItems
            Dim GPI As GalleryPictureInfo = CType(LI.Tag, GalleryPictureInfo)
            imagesSelectedLarge.Images.Add(imagesSourceLarge.Images(LI.ImageIndex))
            Dim NewItem As New ListViewItem(System.IO.Path.GetFileName(GPI.Filename), imagesSelectedLarge.Images.Count - 1)
            NewItem.Tag = GPI
            lvSelected.Items.Add(NewItem)
            LI.Selected = False
        Next
        lvSource.EndUpdate()
    End Sub
    Private Sub lvSource_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvSource.DoubleClick
        CopySelected()
    End Sub
    Private Sub lvSource_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lvSource.KeyDown
        If (e.Control = True) And (e.KeyCode = Keys.A) Then
            SelectAllItems(lvSource)
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Also handles the Copy All button: selects everything, then copies.
    ''' </summary>
    Private Sub cmnuSourceCopyAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuSourceCopyAll.Click, buttonCopyAll.Click
        SelectAllItems(lvSource)
        CopySelected()
    End Sub
    Private Sub cmnuSourceCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuSourceCopy.Click, buttonCopy.Click
        CopySelected()
    End Sub
    Private Sub cmnuSourceView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuSourceView.Click
        ViewSelectedPicture(lvSource)
    End Sub
    Private Sub cmnuSourceSortByName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuSourceSortByName.Click
        cmnuSourceSortByName.Checked = True
        cmnuSourceSortByDate.Checked = False
        SortSourceList()
    End Sub
    Private Sub cmnuSourceSortByDate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuSourceSortByDate.Click
        cmnuSourceSortByDate.Checked = True
        cmnuSourceSortByName.Checked = False
        SortSourceList()
    End Sub
    ''' <summary>
    ''' Rebuilds the gallery list from Project.Pictures. It does nothing when there is no project,
    ''' and only empties the list when there are no pictures.
    ''' </summary>
    Private Sub PopulateSelectedFromProject()
        ' Only the empty case clears without showing a progress dialog.
        If (Project Is Nothing) Then Return
        If (Project.Pictures Is Nothing) OrElse (Project.Pictures.Length = 0) Then
            lvSelected.Items.Clear()
            imagesSelectedLarge.Images.Clear()
            Return
        End If
        lvSelected.BeginUpdate()
        Busy()
        Dim Progress As New ProgressDialog("Generating Selected Thumbnails", Project.Pictures.Length, False)
        Progress.Show(Me, False)
        imagesSelectedLarge.Images.Clear()
        lvSelected.Items.Clear()
        Dim NXBM As New NIPX.NXBitmap
        Dim bm As Bitmap
        For Each GPI As GalleryPictureInfo In Project.Pictures
            Application.DoEvents()
            ' The gallery cache key includes rotation, so a turned picture finds its own turned
            ' thumbnail.
            bm = FindThumbnail("SelectedCache", GPI.Filename, GPI.Rotation)
            If (bm Is Nothing) Then bm = CreateThumbnailImage(GPI.Filename, NXBM, GPI.Rotation)
            imagesSelectedLarge.Images.Add(bm)
            ' Gallery items are labelled with the picture's target name, which renaming changes,
            ' not with the source file's name.
            Dim NewItem As New ListViewItem(GPI.TargetFilename, imagesSelectedLarge.Images.Count - 1)
            NewItem.Tag = GPI
            lvSelected.Items.Add(NewItem)
            Progress.Increment()
        Next
        Progress.Close()
        Busy(False)
        lvSelected.EndUpdate()
    End Sub
    ''' <summary>
    ''' The comment box is emptied and disabled because no gallery item stays selected after
    ''' removal.
    ''' </summary>
    Private Sub RemoveSelectedPicture()
        Dim LI As ListViewItem
        lvSelected.BeginUpdate()
        For Each LI In lvSelected.SelectedItems
            LI.Remove()
        Next
        lvSelected.EndUpdate()
        textFileComment.Text = ""
        textFileComment.Enabled = False
        Project.IsModified = True
    End Sub
    ''' <summary>
    ''' Empties both the list and its image list and marks the project changed; the project's
    ''' picture array is only updated by UpdateProjectPictures.
    ''' </summary>
    Private Sub RemoveAllSelected()
        lvSelected.Items.Clear()
        imagesSelectedLarge.Images.Clear()
        textFileComment.Text = ""
        textFileComment.Enabled = False
        Project.IsModified = True
    End Sub
    ''' <summary>
    ''' Works on the first selected gallery item and keeps its rotation between -1 and 1. Example:
    ''' at 1, a right turn gives 2, which is refused; a left turn gives 0 and a new unrotated
    ''' thumbnail.
    ''' </summary>
    Private Sub RotateSelectedPicture(ByVal Direction As Integer)
        If (lvSelected.SelectedItems.Count = 0) Then Return
        Dim LI As ListViewItem = lvSelected.SelectedItems(0)
        Dim GPI As GalleryPictureInfo = CType(LI.Tag, GalleryPictureInfo)
        If (GPI.Rotation + Direction) < -1 Then Return
        If (GPI.Rotation + Direction) > 1 Then Return
        GPI.Rotation += Direction
        Dim NXBM As New NIPX.NXBitmap
        ' The thumbnail is always regenerated from the file, not looked up in the cache.
        Dim bm As Bitmap = CreateThumbnailImage(GPI.Filename, NXBM, GPI.Rotation)
        ' The new image replaces the old one at the same index, so the item keeps pointing at the
        ' right image.
        imagesSelectedLarge.Images(LI.ImageIndex) = bm
        If System.Runtime.InteropServices.Marshal.IsComObject(NXBM) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(NXBM)
        Project.IsModified = True
        lvSelected.Refresh()
    End Sub
    ''' <summary>
    ''' Shows the first selected item's file with its stored rotation in a modal viewer; does
    ''' nothing without a selection.
    ''' </summary>
    Private Sub ViewSelectedPicture(ByRef LV As ListView)
        If (LV.SelectedItems.Count = 0) Then Return
        Dim LI As ListViewItem = LV.SelectedItems(0)
        Dim GPI As GalleryPictureInfo = CType(LI.Tag, GalleryPictureInfo)
        Dim vp As New ViewPicture(GPI.Filename, GPI.Rotation)
        vp.Icon = Me.Icon
        vp.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' A Nothing label means the edit was abandoned, so nothing changes.
    ''' </summary>
    Private Sub lvSelected_AfterLabelEdit(ByVal sender As Object, ByVal e As LabelEditEventArgs) Handles lvSelected.AfterLabelEdit
        If (e.Label Is Nothing) Then Return
        Dim GPI As GalleryPictureInfo = CType(lvSelected.Items(e.Item).Tag, GalleryPictureInfo)
        Dim OldExt As String = IO.Path.GetExtension(GPI.Filename)
        ' The typed name keeps the source file's extension. Example: typing "sunset.png" for
        ' beach.jpg stores "sunset.jpg".
        Dim NewName As String = IO.Path.ChangeExtension(e.Label, OldExt)
        GPI.TargetFilename = NewName
        Project.IsModified = True
        ' The edit is cancelled and the text set by hand, so the list shows the name with the
        ' corrected extension rather than what was typed.
        e.CancelEdit = True
        lvSelected.Items(e.Item).Text = NewName
    End Sub
    ''' <summary>
    ''' The comment box is enabled and filled only while a gallery item is selected.
    ''' </summary>
    Private Sub lvSelected_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvSelected.SelectedIndexChanged
        If lvSelected.SelectedItems.Count > 0 Then
            textFileComment.Enabled = True
            Dim LI As ListViewItem = lvSelected.SelectedItems(0)
            Dim GPI As GalleryPictureInfo = CType(LI.Tag, GalleryPictureInfo)
            textFileComment.Text = GPI.Comment
        Else
            textFileComment.Enabled = False
            textFileComment.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' F2 starts renaming the first selected gallery item and Delete removes every selected one.
    ''' </summary>
    Private Sub lvSelected_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lvSelected.KeyDown
        If e.KeyCode = Keys.F2 Then ' Rename
            If lvSelected.SelectedItems.Count > 0 Then
                lvSelected.SelectedItems(0).BeginEdit()
            End If
            e.Handled = True
        ElseIf e.KeyCode = Keys.Delete Then ' Delete
            RemoveSelectedPicture()
            e.Handled = True
        End If
    End Sub
    Private Sub lvSelected_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvSelected.DoubleClick
        ViewSelectedPicture(lvSelected)
    End Sub
    Private Sub textFileComment_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textFileComment.TextChanged
        ' The comment is stored in the picture on every keystroke. Showing a picture's own comment
        ' is no change.
        If (lvSelected.SelectedItems.Count = 0) Then Return
        Dim LI As ListViewItem = lvSelected.SelectedItems(0)
        Dim GPI As GalleryPictureInfo = CType(LI.Tag, GalleryPictureInfo)
        ' The modified flag is set only when the text differs, so filling the box on selection
        ' does not mark the project changed.
        If (GPI.Comment <> textFileComment.Text) Then Project.IsModified = True
        GPI.Comment = textFileComment.Text
    End Sub
    Private Sub cmnuPictureRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuPictureRename.Click
        If lvSelected.SelectedItems.Count > 0 Then
            lvSelected.SelectedItems(0).BeginEdit()
        End If
    End Sub
    Private Sub cmnuPictureDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuPictureDelete.Click
        RemoveSelectedPicture()
    End Sub
    Private Sub mnuPictureDeleteAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPictureDeleteAll.Click
        RemoveAllSelected()
    End Sub
    Private Sub cmnuPictureRotateLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuPictureRotateLeft.Click
        RotateSelectedPicture(-1)
    End Sub
    Private Sub cmnuPictureRotateRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuPictureRotateRight.Click
        RotateSelectedPicture(1)
    End Sub
    Private Sub cmnuPictureView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuPictureView.Click
        ViewSelectedPicture(lvSelected)
    End Sub

    ''' <summary>
    ''' Returns False only when the user picks Cancel; OK lets the caller go on.
    ''' </summary>
    Private Function NagTrialExpired() As Boolean
        Dim result As DialogResult = MessageBox.Show(Me, "The trial period for this software has expired.  FTP capabilities" + ControlChars.NewLine + _
                                                     "have been disabled until a software license is purchased." + ControlChars.NewLine + ControlChars.NewLine + _
                                                     "Please visit http://vendor.example for purchase information." + ControlChars.NewLine + ControlChars.NewLine + _
                                                     "Thank you for your support.", Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
        Return (Not (result = Windows.Forms.DialogResult.Cancel))
    End Function

    ''' <summary>
    ''' The caption is the product name and version, plus the project name when there is a project
    ''' with a non-empty name.
    ''' </summary>
    Private Sub SetCaption()
        Me.Text = Application.ProductName & " " & AppSettings.Current.Version
        If (Project Is Nothing) Then Return
        If (Project.Name <> "") Then Me.Text &= " - " & Project.Name
    End Sub

    ''' <summary>
    ''' Loads the project from defaults.xml, falling back to a new project, and replaces a source or
    ''' output folder that no longer exists with the new project's default.
    ''' </summary>
    Private Sub RestoreDefaults()
        Dim dp As New GalleryProject
        Project = CType(AppSettings.XmlRead(System.IO.Path.Combine(Application.StartupPath, "defaults.xml"), GetType(GalleryProject)), GalleryProject)
        If (Project Is Nothing) Then Project = dp
        If Not (IO.Directory.Exists(Project.SourcePath)) Then Project.SourcePath = dp.SourcePath
        If Not (IO.Directory.Exists(Project.OutputPath)) Then Project.OutputPath = dp.OutputPath
    End Sub

    ''' <summary>
    ''' Rebuilds Project.Pictures from the gallery items' tags in list order and takes the source
    ''' folder from the folder box. With no items the array is declared with upper bound -1, which
    ''' makes it empty.
    ''' </summary>
    Private Sub UpdateProjectPictures()
        Dim gpia(lvSelected.Items.Count - 1) As GalleryPictureInfo
        For i As Integer = 0 To gpia.Length - 1
            gpia(i) = CType(lvSelected.Items(i).Tag, GalleryPictureInfo)
        Next
        Project.Pictures = gpia
        Project.SourcePath = fileSource.Filename
    End Sub

    ''' <summary>
    ''' Sets the folder box and fills both lists with file-change handling switched off, so the
    ''' folder is only scanned once.
    ''' </summary>
    Private Sub PopulateFromDefaults()
        RestoreDefaults()
        If (Project Is Nothing) Then Return
        SuppressFileChangeHandler = True
        fileSource.Filename = Project.SourcePath
        PopulateSourceList(Project.SourcePath)
        PopulateSelectedFromProject()
        SuppressFileChangeHandler = False
        SetCaption()
    End Sub

    ''' <summary>
    ''' Writes the project to defaults.xml, then stores any thumbnails that are not yet cached for
    ''' both lists.
    ''' </summary>
    Private Sub SaveDefaults()
        AppSettings.XmlWrite(Project, System.IO.Path.Combine(Application.StartupPath, "defaults.xml"))
        SaveThumbnails("SourceCache", lvSource)
        SaveThumbnails("SelectedCache", lvSelected)
    End Sub

    ''' <summary>
    ''' Points at the gallery wizard page's name box; it is reassigned on each create run so its
    ''' TextChanged reaches SetPathname.
    ''' </summary>
    Private WithEvents textName As TextBox

    Private Sub textName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textName.TextChanged
        SetPathname(textName.Text)
    End Sub

    ''' <summary>
    ''' While the project has no output pathname, the publishing page's pathname box follows the
    ''' name typed on the gallery page, passed through FixFilename.
    ''' </summary>
    Private Sub SetPathname(ByVal Title As String)
        If ((Project.Pathname Is Nothing) Or (Project.Pathname = "")) Then
            SendToPage.textPathname.Text = StringUtilities.FixFilename(textName.Text, Project)
        End If
    End Sub

    ''' <summary>
    ''' Runs the three-page web gallery wizard on the live project, restores the copy if it is
    ''' cancelled, offers to save, then builds the gallery to disk or a temporary folder and sends
    ''' it by FTP when that is allowed.
    ''' </summary>
    Private Sub buttonCreate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonCreate.Click
        If (lvSelected.Items.Count < 1) Then
            MessageBox.Show(Me, "There are no pictures in the gallery yet.  Copy pictures from the" + ControlChars.NewLine + _
                            "lefthand side to the righthand side to create your picture gallery.", _
                            Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Busy()
        UpdateProjectPictures()

        ' Make a backup copy of the Project in case the user cancels out
        Dim ProjectClone As New GalleryProject(Project)
        ' Four slots are declared but only three are filled; the loop that adds pages stops at the
        ' third.
        Dim pages(3) As UserControl
        pages(0) = New WizPageGallery
        pages(1) = New WizPageOutput
        pages(2) = New WizPageSendTo

        ' Every page carries the same live Project, so edits on any page go straight into it.
        pages(0).Tag = Project
        pages(1).Tag = Project
        pages(2).Tag = Project

        GalleryPage = CType(pages(0), WizPageGallery)
        HtmlPage = CType(pages(1), WizPageOutput)
        SendToPage = CType(pages(2), WizPageSendTo)

        textName = GalleryPage.textName

        Dim pagetext(3) As String
        pagetext(0) = "Gallery Information"
        pagetext(1) = "HTML Customization"
        pagetext(2) = "Publishing Options"

        Dim pagehelp(3) As HelpProvider
        pagehelp(0) = GalleryPage.helpPage
        pagehelp(1) = HtmlPage.helpPage
        pagehelp(2) = SendToPage.helpPage

        ' Registers the file-history box type with its Filename property before the pages are
        ' linked to the project.
        ComponentHelper.RegisterUserComponent(GetType(IxvaNo.FileHistoryBox).FullName, "Filename")
        ' A helper per page links that page's controls to the project's properties.
        Dim aph As New GuiHelper(pages(0))
        aph.PropertyObject = Project
        aph.AutoLinkProperties()
        aph = New GuiHelper(pages(1))
        aph.PropertyObject = Project
        aph.AutoLinkProperties()
        aph = New GuiHelper(pages(2))
        aph.PropertyObject = Project
        aph.AutoLinkProperties()
        ' Each check box is paired with the controls listed after it on the publishing page.
        aph.LinkChecked(SendToPage.checkSendToDisk, SendToPage.fileOutputPath)
        aph.LinkChecked(SendToPage.checkSendToDisk, SendToPage.checkViewIndex)
        aph.LinkChecked(SendToPage.checkSendToFtp, SendToPage.textFtpHost)
        aph.LinkChecked(SendToPage.checkSendToFtp, SendToPage.textFtpRemotePath)
        aph.LinkChecked(SendToPage.checkSendToFtp, SendToPage.textFtpUser)
        aph.LinkChecked(SendToPage.checkSendToFtp, SendToPage.textFtpPassword)

        ' Specific to this page
        With HtmlPage
            ' Alpha is forced to 255, so the stored colors always show as fully opaque.
            Dim BColor As Color = Color.FromArgb(255, Color.FromArgb(Project.BackColor))
            Dim FColor As Color = Color.FromArgb(255, Color.FromArgb(Project.ForeColor))
            .buttonBackColor.BackColor = BColor
            ' Each color button shows the other color as its text, so its label stays readable
            ' against its own background.
            .buttonBackColor.ForeColor = FColor
            .colorDlg.Color = BColor
            .buttonForeColor.BackColor = FColor
            .buttonForeColor.ForeColor = BColor
            .colorForeDlg.Color = FColor
            .buttonFont.Text = Project.FontName
            ' The font button always shows the project's font at 11 points, regular style.
            .buttonFont.Font = New Font(Project.FontName, 11, System.Drawing.FontStyle.Regular, GraphicsUnit.Point)
            .fontDlg.Font = .buttonFont.Font
            .labelSample.ForeColor = FColor
            .labelSample.BackColor = BColor
            .labelSample.Font = .fontDlg.Font
        End With

        ' Now build the wizard
        WizardDlg = New WizardDialog("Create Web Gallery Wizard")
        WizardDlg.Icon = Icon
        WizardDlg.SidebarImage = New Bitmap(AppSettings.Current.GetResourceStream("Galleria.GalleryWizard.gif"))

        ' UBound(pages) is 3, so the loop adds pages 0 to 2.
        For i As Integer = 0 To UBound(pages) - 1
            WizardDlg.Pages.Add(New WizardPage(pages(i), pagetext(i), pagehelp(i)))
        Next

        ' Cancel swaps in a fresh copy of the saved copy, which drops any edits made in the
        ' wizard.
        If WizardDlg.ShowDialog(Me) = DialogResult.Cancel Then
            Project = New GalleryProject(ProjectClone)
            Busy(False)
            Return
        End If

        ' Retrieve the final pathname for the gallery
        Project.OutputPath = SendToPage.fileOutputPath.Filename
        ' Colors are read back from the buttons, so they hold whatever the color dialogs last set.
        Project.BackColor = HtmlPage.buttonBackColor.BackColor.ToArgb
        Project.ForeColor = HtmlPage.buttonForeColor.BackColor.ToArgb
        Project.FontName = HtmlPage.fontDlg.Font.Name
        SetCaption()

        ' Prompt to save the Project
        If (Project.IsModified = True) Or (Project.Equals(ProjectClone) = False) Then
            ' The question is asked when the flag is set or the settings differ from the copy
            ' taken before the wizard.
            If (MessageBox.Show("Do you want to save your changes to this project?", "Save Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                mnuFileSave_Click(Me, New EventArgs)
            End If
        End If
        ' Defaults are written whatever the save answer was.
        SaveDefaults()
        ' If caught in trial expiration nag and a Cancel is returned, don't
        ' save without FTP capabilities. (version 1.1+)
        If (Not (License.IsRegistered)) And (License.IsTrialExpired) And (Project.SendToFtp = True) Then
            ' Cancelling the trial notice stops the build; OK builds the gallery without FTP.
            If (NagTrialExpired() = False) Then
                Busy(False)
                Return
            End If
        End If
        Dim OutPathname As String
        ' With disk output the gallery goes to OutputPath plus the project's pathname; otherwise
        ' to a Temp folder under the startup path, which is deleted after the build.
        If Project.SendToDisk Then

            If Not (IO.Directory.Exists(Project.OutputPath)) Then IO.Directory.CreateDirectory(Project.OutputPath)
            OutPathname = System.IO.Path.Combine(Project.OutputPath, Project.Pathname)
        Else
            If Not (IO.Directory.Exists(IO.Path.Combine(Application.StartupPath, "Temp"))) Then IO.Directory.CreateDirectory(System.IO.Path.Combine(Application.StartupPath, "Temp"))
            OutPathname = System.IO.Path.Combine(System.IO.Path.Combine(Application.StartupPath, "Temp"), Project.Pathname)
        End If

        Dim ftp As JALVETOR.Amalgamate.FtpClient = Nothing
        Try
            ' A client is made only for FTP output with a registration or a trial still running. A
            ' failed connection is reported and the build goes on with no client.
            If (Project.SendToFtp = True) And ((License.IsRegistered) Or (Not (License.IsTrialExpired))) Then
                ftp = New JALVETOR.Amalgamate.FtpClient(Project.FtpHost, Project.FtpUser, Project.FtpPassword)
            End If
        Catch ex As JALVETOR.Amalgamate.FtpException
            MessageBox.Show("An error occurred while establishing an FTP connection." + ControlChars.NewLine + ControlChars.NewLine + _
                            ex.Message, "FTP Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Builder = New GalleryBuilder(Project)
        Builder.Ftp = ftp
        Builder.OutputPath = OutPathname
        ' The builder receives the gallery list's items; the project's picture array was refreshed
        ' at the start.
        Builder.Generate(Me, lvSelected.Items)
        Application.DoEvents()
        If Not (ftp Is Nothing) Then ftp.Close()
        ' Only the temporary output is deleted; disk output stays.
        If Not (Project.SendToDisk) Then
            IO.Directory.Delete(OutPathname, True)
        End If
        Busy(False)
        ' The index page is opened only for disk output when the builder reports success.
        If Project.ViewIndex And Project.SendToDisk And Builder.Succeeded Then
            Diagnostics.Process.Start(Builder.HtmlIndexFilename)
        End If

    End Sub

    ''' <summary>
    ''' Runs the one-page print wizard on the live project, restores the copy on cancel, offers to
    ''' save, then prints the gallery items with or without preview.
    ''' </summary>
    Private Sub buttonPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonPrint.Click
        If (lvSelected.Items.Count < 1) Then
            MessageBox.Show(Me, "There are no pictures in the gallery yet.  Copy pictures from the" + ControlChars.NewLine + _
                            "lefthand side to the righthand side to create your picture gallery.", _
                            Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Busy()
        UpdateProjectPictures()
        ' Make a backup copy of the Project in case the user cancels out
        Dim ProjectClone As New GalleryProject(Project)
        Dim PrintPage As New WizPagePrintGallery
        Dim PrintHelper As New GuiHelper(PrintPage)
        PrintHelper.PropertyObject = Project
        PrintHelper.AutoLinkProperties()
        PrintHelper.LinkChecked(PrintPage.checkPrintCaptions, PrintPage.checkPrintDetails)

        WizardDlg = New WizardDialog("Print Picture Gallery Wizard")
        WizardDlg.Icon = Icon
        ' The finish button reads Print instead of the wizard's default text.
        WizardDlg.FinishText = "&Print"
        WizardDlg.SidebarImage = New Bitmap(AppSettings.Current.GetResourceStream("Galleria.GalleryWizard.gif"))
        WizardDlg.Pages.Add(New WizardPage(PrintPage, "Print Settings", PrintPage.helpPage))

        If WizardDlg.ShowDialog(Me) = DialogResult.Cancel Then
            Project = New GalleryProject(ProjectClone)
            Busy(False)
            Return
        End If

        SetCaption()

        ' Prompt to save the Gallery
        If (Project.IsModified = True) Or (Project.Equals(ProjectClone) = False) Then
            If (MessageBox.Show("Do you want to save your changes to this project?", "Save Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                mnuFileSave_Click(Me, New EventArgs)
            End If
        End If
        ' Defaults are written before printing, so the print settings survive even if printing
        ' fails.
        SaveDefaults()
        Builder = New GalleryBuilder(Project)
        Builder.Print(lvSelected.Items, Project.PrintPreview)
        Busy(False)
    End Sub

    Private Sub buttonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonExit.Click
        Me.Close()
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor
        ' Help opens at the main help provider's namespace with the keyword and navigator set for
        ' this form.
        Help.ShowHelp(Me, helpMain.HelpNamespace, helpMain.GetHelpNavigator(Me), _
                      helpMain.GetHelpKeyword(Me))
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuWebGalleria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebGalleria.Click
        Application.DoEvents()
        Process.Start("http://www.vendor.example/galleria")
    End Sub

    Private Sub mnuWebJALVETOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebJALVETOR.Click
        Application.DoEvents()
        Process.Start("http://www.vendor.example")
    End Sub

    Private Sub mnuHelpFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpFeedback.Click
        Application.DoEvents()
        ' Adds the long version, the OS version and the runtime version to the feedback page's
        ' query string.
        Dim param As String = String.Format("software=Galleria&version={0}&osver={1}&frameworkver={2}", _
                                                 AppSettings.Current.VersionLong, Environment.OSVersion.ToString(), Environment.Version.ToString)
        Process.Start("http://www.vendor.example/feedback.php?" & param)
    End Sub

    Private Sub mnuWebPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebPurchase.Click
        Application.DoEvents()
        Process.Start("http://www.vendor.example/order.html#galleria")
    End Sub

    Private Sub mnuHelpRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpRegister.Click
        Application.DoEvents()
        ' The registration dialog receives the license object used for later registration checks.
        Dim d As New RegistrationDialog(License)
        d.ShowDialog()
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Application.DoEvents()
        Dim d As New AboutDialog()
        d.URL = "http://www.vendor.example"
        If License.IsRegistered Then
            Dim LicType As String = Nothing
            ' A registered license that is neither personal nor corporate leaves the type empty in
            ' the message.
            If License.Is("PersonalLicense") Then
                LicType = "Personal"
            ElseIf License.Is("CorporateLicense") Then
                LicType = "Corporate"
            End If
            d.Registration = "This software has a " & LicType & " license registered to " & License.UserName & ".  Thank you for your support!"
        ElseIf License.IsTrialExpired Then
            d.Registration = "The trial period for this software has expired.  If you find it useful, please consider supporting the developer so that future versions will be possible.  Select Purchase Galleria from the Help menu for ordering information.  Thank you."
        Else
            Dim Days As String
            ' Exactly one day left uses the singular wording.
            If License.GetInt("TrialPeriod") = 1 Then
                Days = "There is 1 day remaining in the trial period."
            Else
                Days = "There are " & License.GetInt("TrialPeriod").ToString & " days remaining in the trial period."
            End If
            d.Registration = "This software is not registered.  If you find it useful, please consider supporting the developer." + ControlChars.NewLine + Days
        End If
        d.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Starts a new project from the current one, empties the gallery, and shows the new-project
    ''' wizard. Cancel restores the old project and refills the gallery from its saved pictures.
    ''' </summary>
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        Application.DoEvents()
        ' Make a backup copy of the Project, with its gallery, in case the user cancels out
        UpdateProjectPictures()
        Dim ProjectClone As New GalleryProject(Project)
        Project.Name = "New Project"
        Project.Pathname = StringUtilities.FixFilename("New Project", Project)
        ' The new project's file goes in the folder of the save dialog's current filename.
        Project.Filename = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(SaveFileDlg.FileName), "New Project")
        Project.Description = ""
        Project.SourcePath = fileSource.Filename
        SaveFileDlg.FileName = Project.Filename
        RemoveAllSelected()
        ' The emptied gallery goes into the project before it is compared below.
        UpdateProjectPictures()
        SetCaption()

        Dim NewPage As New WizPageNew
        NewPage.Tag = Project
        Dim ProjectHelper As New GuiHelper(NewPage)
        ProjectHelper.PropertyObject = Project
        ProjectHelper.AutoLinkProperties()
        WizardDlg = New WizardDialog("New Galleria Project Wizard")
        WizardDlg.Icon = Icon
        WizardDlg.SidebarImage = New Bitmap(AppSettings.Current.GetResourceStream("Galleria.NewProjectWizard.gif"))
        WizardDlg.Pages.Add(New WizardPage(NewPage, "New Project Settings", NewPage.helpPage))
        If WizardDlg.ShowDialog(Me) = DialogResult.Cancel Then
            Project = New GalleryProject(ProjectClone)
            ' Restoring the copy does not refill the list, so the gallery is rebuilt from the
            ' restored pictures here.
            PopulateSelectedFromProject()
            SetCaption()
            Busy(False)
            Return
        End If
        SetCaption()
        ' Prompt to save the Project
        If (Project.IsModified = True) Or (Project.Equals(ProjectClone) = False) Then
            If (MessageBox.Show("Do you want to save your changes to this project?", "Save Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                ' A new project has no chosen file yet, so it is saved through Save As.
                mnuFileSaveAs_Click(Me, New EventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads a project file; if reading yields Nothing, the current project and lists stay as they
    ''' are.
    ''' </summary>
    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        OpenFileDlg.Title = "Open Project"
        OpenFileDlg.DefaultExt = ".galleria"
        OpenFileDlg.AddExtension = True
        OpenFileDlg.ValidateNames = True
        OpenFileDlg.CheckPathExists = True
        OpenFileDlg.CheckFileExists = True
        OpenFileDlg.Filter = "Galleria Projects (*.galleria)|*.galleria"

        If Not (OpenFileDlg.ShowDialog() = DialogResult.OK) Then Return
        Application.DoEvents()

        Dim openedProject As GalleryProject = CType(AppSettings.XmlRead(OpenFileDlg.FileName, _
                                                    GetType(GalleryProject)), GalleryProject)
        If openedProject Is Nothing Then Return

        Project = openedProject
        Project.Filename = OpenFileDlg.FileName
        SetCaption()
        ' The folder box is set without triggering its own rebuild, then both lists are filled
        ' once.
        SuppressFileChangeHandler = True
        fileSource.Filename = Project.SourcePath
        PopulateSourceList(Project.SourcePath)
        PopulateSelectedFromProject()
        SuppressFileChangeHandler = False
        ' The opened filename becomes the starting point for the file dialogs next time.
        AppSettings.Current.SetValue("ProjectFilename", OpenFileDlg.FileName)
    End Sub

    ''' <summary>
    ''' Sets the project's filename from the dialog, then saves through Save; cancelling the dialog
    ''' changes nothing.
    ''' </summary>
    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        SaveFileDlg.Title = "Save Project As"
        SaveFileDlg.DefaultExt = ".galleria"
        SaveFileDlg.AddExtension = True
        SaveFileDlg.ValidateNames = True
        SaveFileDlg.CheckPathExists = True
        SaveFileDlg.CheckFileExists = False
        SaveFileDlg.OverwritePrompt = True
        SaveFileDlg.Filter = "Galleria Projects (*.galleria)|*.galleria"
        If Not (SaveFileDlg.ShowDialog() = DialogResult.OK) Then Return
        Application.DoEvents()
        Project.Filename = SaveFileDlg.FileName
        AppSettings.Current.SetValue("ProjectFilename", SaveFileDlg.FileName)
        mnuFileSave_Click(sender, e)
    End Sub

    ''' <summary>
    ''' With no filename yet it goes through Save As, which comes back here once a name is set.
    ''' </summary>
    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        If (Project.Filename Is Nothing) Then
            mnuFileSaveAs_Click(sender, e)
            Return
        End If
        ' The gallery list is copied into the project so the written file matches what is shown.
        UpdateProjectPictures()
        AppSettings.XmlWrite(Project, Project.Filename)
    End Sub

    Private Sub mnuFileClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileClear.Click
        ClearThumbnailCache()
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub
End Class
