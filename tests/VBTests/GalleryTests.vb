Imports System.Linq
Imports System.Collections.Generic
Imports Microsoft.Win32
Imports JALVETOR.Indolence
Imports JALVETOR.Dispensation

''' <summary>
''' Drives the main window from its very first start, using Helpers to answer the dialogs it opens.
''' </summary>
Public Class GalleryTests

    ''' <summary>
    ''' Declining the licence keeps the window from showing; accepting it once records that, starts
    ''' the trial, and later starts neither ask again nor lose the window's place and size.
    ''' </summary>
    <Fact>
    Public Sub FirstStartShowsTheLicenceOnceAndStartsTheTrial()
        FirstStart()
        Dim Declined As Boolean = False
        ' The EULA is answered by a timer while it is shown, so Declined proves that it really
        ' appeared.
        Answer(Of EulaDialog)(Sub(d)
                                  Declined = True
                                  Click(d, "buttonDecline")
                              End Sub)
        Dim g As Gallery = NewGallery()
        g.Show()
        Pump()
        Assert.True(Declined)
        ' After a refusal the main window stays hidden.
        Assert.False(g.Visible)

        g = StartGalleria()
        Assert.True(g.Visible)
        ' The acceptance is stored as the ShownEULA setting, which the third start relies on to
        ' skip the dialog.
        Assert.True(AppSettings.Current.GetBool("ShownEULA", False))
        Assert.Equal(Application.ProductName & " " & AppSettings.Current.Version & " - My Pictures", g.Text)
        ' A fresh trial starts with all 30 days remaining.
        Assert.Contains("There are 30 days remaining in the trial period.", AboutText(g))
        ' Location and client size are changed just before closing, so the next start can show
        ' that they were saved at close.
        g.Location = New Point(40, 30)
        g.ClientSize = New Size(900, 600)
        g.Close()

        Dim Shown As Boolean = False
        Answer(Of EulaDialog)(Sub(d)
                                  Shown = True
                                  d.Close()
                              End Sub)
        g = NewGallery()
        g.Show()
        Pump()
        ' This answer would set Shown if the EULA opened again; it stays False because the setting
        ' is already stored.
        Assert.False(Shown)
        Assert.Equal(New Point(40, 30), g.Location)
        Assert.Equal(New Size(900, 600), g.ClientSize)
        g.Close()
    End Sub
End Class

''' <summary>
''' Tests the source list and the gallery list: what each lists, sorting, caching of thumbnails, and
''' editing pictures in the gallery.
''' </summary>
Public Class SourceAndGalleryTests

    ''' <summary>
    ''' Reads one pixel of the item's thumbnail, by default at 40, 30, well inside a 120 x 90
    ''' picture; the thumbnail is copied into a new Bitmap and disposed after reading.
    ''' </summary>
    Private Function Pixel(ByVal Images As ImageList, ByVal Item As ListViewItem, Optional ByVal X As Integer = 40, Optional ByVal Y As Integer = 30) As Color
        Using bm As New Bitmap(Images.Images(Item.ImageIndex))
            Return bm.GetPixel(X, Y)
        End Using
    End Function

    <Fact>
    Public Sub SourceFolderListsPicturesSortsThemAndCachesThumbnails()
        FirstStart()
        ' Four pictures are written, but d.png is not listed by the source view, which shows only
        ' the .jpg, .gif and .bmp files.
        Dim Folder As String = PictureFolder("b.jpg", Color.Red, "a.gif", Color.Green, "c.bmp", Color.Blue, "d.png", Color.Red)
        Dim g As Gallery = StartGalleria()
        g.fileSource.Filename = Folder
        g.cmnuSourceSortByName.PerformClick()
        Assert.Equal(New String() {"a.gif", "b.jpg", "c.bmp"}, Names(g.lvSource))
        ' Days 2, 3 and 1 go to a, b and c in name order, so sorting by date gives c, a, b.
        Dim Days() As Integer = {2, 3, 1}
        For i As Integer = 0 To 2
            CType(g.lvSource.Items(i).Tag, GalleryPictureInfo).Modified = New Date(2020, 1, Days(i))
        Next
        g.cmnuSourceSortByDate.PerformClick()
        Assert.Equal(New String() {"c.bmp", "a.gif", "b.jpg"}, Names(g.lvSource))
        g.Close()
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "defaults.xml")))
        ' Each of the three listed pictures leaves one file in SourceCache when the window closes.
        Assert.Equal(3, Directory.GetFiles(Path.Combine(Application.StartupPath, "SourceCache")).Length)

        ' The next start lists the same folder again, its thumbnails read from the cache.
        WritePicture(Path.Combine(Folder, "b.jpg"), Color.Blue, 120, 90)
        g = StartGalleria()
        Assert.Equal(Folder, g.fileSource.Filename)
        Dim b As ListViewItem = g.lvSource.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "b.jpg")
        ' b.jpg has been rewritten blue, but its thumbnail is still red, which shows it came from
        ' the cache and not from the file.
        Assert.True(Pixel(g.imagesSourceLarge, b).R > 200)

        ' Clearing keeps the gallery and the folder as they are now, with fresh thumbnails.
        g.cmnuSourceCopyAll.PerformClick()
        g.fileSource.Filename = PictureFolder("e.jpg", Color.Green)
        g.mnuFileClear.PerformClick()
        ' Clearing deletes SourceCache and lists the new folder afresh.
        Assert.False(Directory.Exists(Path.Combine(Application.StartupPath, "SourceCache")))
        Assert.Equal(New String() {"e.jpg"}, Names(g.lvSource))
        ' The three pictures copied before clearing stay in the gallery.
        Assert.Equal(3, g.lvSelected.Items.Count)
        b = g.lvSelected.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "b.jpg")
        ' b's gallery thumbnail is made again from the current file, so it is blue now.
        Assert.True(Pixel(g.imagesSelectedLarge, b).B > 200)
        g.Close()
        ' Closing writes the cache again, so the folder exists once more.
        Assert.True(Directory.Exists(Path.Combine(Application.StartupPath, "SourceCache")))
    End Sub

    <Fact>
    Public Sub GalleryListCopiesRenamesCommentsRotatesViewsAndRemoves()
        FirstStart()
        Dim Folder As String = PictureFolder("b.jpg", Color.Red, "a.gif", Color.Green, "c.bmp", Color.Blue)
        Dim g As Gallery = StartGalleria()
        g.fileSource.Filename = Folder
        g.cmnuSourceSortByName.PerformClick()

        ' Only a.gif is copied by the button; then all three are copied, and a double-click adds
        ' c.bmp again, giving the five names asserted below in the order they were added.
        g.lvSource.Items(0).Selected = True
        g.buttonCopy.PerformClick()
        g.cmnuSourceCopyAll.PerformClick()
        g.lvSource.Items(2).Selected = True
        Raise(g.lvSource, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(New String() {"a.gif", "a.gif", "b.jpg", "c.bmp", "c.bmp"}, Names(g.lvSelected))
        ' The next start shows the gallery from the thumbnails stored at closing.
        g.Close()
        g = StartGalleria()

        g.lvSelected.Items(2).Selected = True
        ' Item 2 is b.jpg; the new label's extension is replaced by the picture's own, so
        ' "Beach.gif" becomes "Beach.jpg" in both the list and the target name.
        Raise(g.lvSelected, "OnAfterLabelEdit", New LabelEditEventArgs(2, "Beach.gif"))
        Dim Beach As GalleryPictureInfo = CType(g.lvSelected.Items(2).Tag, GalleryPictureInfo)
        Assert.Equal("Beach.jpg", g.lvSelected.Items(2).Text)
        Assert.Equal("Beach.jpg", Beach.TargetFilename)

        ' Item 2 is still selected here, so the typed text becomes Beach's comment; selecting
        ' another item shows that item's own empty comment, and selecting Beach again brings it
        ' back.
        g.textFileComment.Text = "At the sea"
        g.lvSelected.Items(0).Selected = True
        Assert.Equal("", g.textFileComment.Text)
        g.lvSelected.Items(2).Selected = True
        Assert.Equal("At the sea", g.textFileComment.Text)
        Assert.Equal("At the sea", Beach.Comment)

        g.cmnuPictureRotateRight.PerformClick()
        g.cmnuPictureRotateRight.PerformClick()
        ' The asserts expect rotation to stop at 1 and -1 rather than keep counting: two turns
        ' right from 0 give 1, three left from there give -1.
        Assert.Equal(1, Beach.Rotation)
        g.cmnuPictureRotateLeft.PerformClick()
        g.cmnuPictureRotateLeft.PerformClick()
        g.cmnuPictureRotateLeft.PerformClick()
        Assert.Equal(-1, Beach.Rotation)
        ' The rotated thumbnail, on its side with the grey margin at the right, is the one stored.
        g.Close()
        g = StartGalleria()
        g.lvSelected.Items(2).Selected = True
        ' In the stored thumbnail the grey margin is found at 70, 10 (green above 100) and the red
        ' picture at 10, 70.
        Assert.True(Pixel(g.imagesSelectedLarge, g.lvSelected.Items(2), 70, 10).G > 100)
        Assert.True(Pixel(g.imagesSelectedLarge, g.lvSelected.Items(2), 10, 70).R > 200)

        Dim Viewed As Size
        ' The viewer reports its image size and is closed by a left click on the picture.
        Answer(Of ViewPictureForm)(Sub(v)
                                       Viewed = v.pictureBox.Image.Size
                                       Raise(v.pictureBox, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                                   End Sub)
        g.cmnuPictureView.PerformClick()
        ' The 120 x 90 picture, rotated onto its side, is shown at 90 x 120.
        Assert.Equal(New Size(90, 120), Viewed)

        ' Deleting removes only the selected item, b.jpg renamed Beach.jpg; Delete All then
        ' empties the gallery.
        g.cmnuPictureDelete.PerformClick()
        Assert.Equal(New String() {"a.gif", "a.gif", "c.bmp", "c.bmp"}, Names(g.lvSelected))
        g.mnuPictureDeleteAll.PerformClick()
        Assert.Empty(g.lvSelected.Items)
        g.Close()
    End Sub
End Class

''' <summary>
''' Tests projects (new, save, open), cancelled wizards, the Help menu and keyboard shortcuts on the
''' main window.
''' </summary>
Public Class ProjectAndMenuTests

    <Fact>
    Public Sub ProjectsAreMadeSavedAndOpened()
        FirstStart()
        Dim Folder As String = PictureFolder("b.jpg", Color.Red, "a.gif", Color.Green)
        Dim g As Gallery = StartGalleria()
        g.fileSource.Filename = Folder
        ' The New Project wizard's title and description boxes are found by name, filled in, and
        ' accepted with Next.
        Answer(Of WizardDialog)(Sub(w)
                                    w.Controls.Find("textName", True)(0).Text = "Summer Trip"
                                    w.Controls.Find("textDescription", True)(0).Text = "Two pictures"
                                    Click(w, "buttonNext")
                                End Sub)
        AnswerMessageBox("No")
        g.mnuFileNew.PerformClick()
        Assert.Equal("Summer Trip", Project(g).Name)
        Assert.Equal("Two pictures", Project(g).Description)
        Assert.EndsWith(" - Summer Trip", g.Text)
        ' The project is first saved with an empty gallery; that file is opened again at the end.
        Dim Empty As String = Path.Combine(TempFolder(), "empty.galleria")
        ' The private save dialog is reached by reflection so the file name can be typed into it
        ' while it is shown.
        AnswerFileDialog(CType(Field(g, "SaveFileDlg"), FileDialog), Empty)
        g.mnuFileSaveAs.PerformClick()

        g.cmnuSourceCopyAll.PerformClick()
        g.lvSelected.Items(0).Selected = True
        g.textFileComment.Text = "First"
        Project(g).FtpPassword = "s3cret"
        Dim Saved As String = Path.Combine(TempFolder(), "trip.galleria")
        AnswerFileDialog(CType(Field(g, "SaveFileDlg"), FileDialog), Saved)
        g.mnuFileSaveAs.PerformClick()
        Dim Xml As String = File.ReadAllText(Saved)
        ' The FTP password is stored encrypted and never as plain text in the saved XML.
        Assert.DoesNotContain("s3cret", Xml)
        Assert.Contains("<FtpPasswordEncrypted>", Xml)
        Dim Gallery() As String = Names(g.lvSelected)

        g.mnuPictureDeleteAll.PerformClick()
        g.fileSource.Filename = PictureFolder("z.jpg", Color.Blue)
        AnswerFileDialog(CType(Field(g, "OpenFileDlg"), FileDialog), Saved)
        ' Opening replaces what was changed since the save: the source folder, its pictures, the
        ' gallery, the first picture's comment and the decrypted password all come back.
        g.mnuFileOpen.PerformClick()
        Assert.Equal(Folder, g.fileSource.Filename)
        Assert.Equal(New String() {"a.gif", "b.jpg"}, Names(g.lvSource).OrderBy(Function(n) n).ToArray())
        Assert.Equal(Gallery, Names(g.lvSelected))
        Assert.Equal("First", CType(g.lvSelected.Items(0).Tag, GalleryPictureInfo).Comment)
        Assert.Equal("s3cret", Project(g).FtpPassword)
        Assert.EndsWith(" - Summer Trip", g.Text)

        ' A source folder that is gone lists no pictures.
        Directory.Delete(Folder, True)
        AnswerFileDialog(CType(Field(g, "OpenFileDlg"), FileDialog), Saved)
        g.mnuFileOpen.PerformClick()
        ' The project still opens, with an empty source list and its gallery intact.
        Assert.Empty(g.lvSource.Items)
        Assert.Equal(Gallery, Names(g.lvSelected))
        ' A project with an empty gallery shows none of the pictures shown before.
        AnswerFileDialog(CType(Field(g, "OpenFileDlg"), FileDialog), Empty)
        g.mnuFileOpen.PerformClick()
        ' Opening the empty project clears the gallery left by the project before it.
        Assert.Empty(g.lvSelected.Items)
        g.Close()
    End Sub

    <Fact>
    Public Sub CancelledWizardsKeepTheProjectAndItsGallery()
        Dim g As Gallery = StartWithGallery("b.jpg", Color.Red)
        ' Output format 1 and no slideshow are set before the print wizard is cancelled, to show
        ' that a cancel changes neither.
        Project(g).OutputFormat = 1
        Project(g).Slideshow = False
        Answer(Of WizardDialog)(Sub(w) Click(w, "buttonCancel"))
        g.buttonPrint.PerformClick()
        Assert.Equal(1, Project(g).OutputFormat)
        Assert.False(Project(g).Slideshow)

        ' Either setting changed alone is a change to save.
        Dim Changed As New GalleryProject(Project(g))
        Changed.OutputFormat = 0
        Assert.False(Changed.Equals(Project(g)))
        Changed = New GalleryProject(Project(g))
        Changed.Slideshow = True
        Assert.False(Changed.Equals(Project(g)))
        Changed = New GalleryProject(Project(g))
        Changed.SourcePath = TempFolder()
        Assert.False(Changed.Equals(Project(g)))
        ' New projects have no pictures yet, and are alike.
        Assert.True(New GalleryProject().Equals(New GalleryProject()))

        ' Cancelling a new project gives back the one before it, with its gallery.
        Answer(Of WizardDialog)(Sub(w) Click(w, "buttonCancel"))
        ' Cancelling New leaves the project named My Pictures with its one picture, as before.
        g.mnuFileNew.PerformClick()
        Assert.Equal("My Pictures", Project(g).Name)
        Assert.EndsWith(" - My Pictures", g.Text)
        Assert.Equal(New String() {"b.jpg"}, Names(g.lvSelected))
        g.Close()
    End Sub

    <Fact>
    Public Sub HelpMenuRegistersAndShowsTheTrial()
        FirstStart()
        Dim g As Gallery = StartGalleria()
        Dim Refusal As String = Nothing
        ' The registration dialog gets a name and a made-up code; the message it shows after
        ' Register is kept before it is closed.
        Answer(Of JALVETOR.Dispensation.RegistrationDialog)(Sub(d)
                                                               d.Controls.Find("textUserName", True)(0).Text = "Ann Example"
                                                               d.Controls.Find("textCode", True)(0).Text = "ABCDE-FGHJK-LMNPQ-RSTUV"
                                                               Click(d, "buttonRegister")
                                                               Refusal = d.Controls.Find("labelMessage", True)(0).Text
                                                               d.Close()
                                                           End Sub)
        g.mnuHelpRegister.PerformClick()
        ' The code is refused and the licence stays unregistered.
        Assert.StartsWith("Unable to decipher the registration code", Refusal)
        Assert.False(License(g).IsRegistered)

        ' Thirty-one days back is past the 30-day trial, so About reports it as expired.
        CType(License(g).Features("TrialPeriod"), JALVETOR.Dispensation.FeatureSubscription).ActivationDateTime = Date.Now.AddDays(-31)
        Assert.StartsWith("The trial period for this software has expired.", AboutText(g))

        ' Help > Contents opens the help file that ships beside the program.
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, g.helpMain.HelpNamespace)))
        g.mnuHelpContents.PerformClick()
        ' Opening help must leave the cursor at its default, not stuck as a busy cursor.
        Assert.Equal(Cursors.Default, g.Cursor)
        g.Close()
    End Sub

    <Fact>
    Public Sub ShortcutsOpenTheWizardsAndSelectAll()
        FirstStart()
        Dim g As Gallery = StartGalleria()
        g.fileSource.Filename = PictureFolder("b.jpg", Color.Red, "a.gif", Color.Green)
        ' Ctrl+A in the source list selects both pictures, which are then copied into the gallery.
        Raise(g.lvSource, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.A))
        Assert.Equal(2, g.lvSource.SelectedItems.Count)
        g.buttonCopy.PerformClick()

        Dim Titles As New List(Of String)
        Answer(Of WizardDialog)(Sub(w)
                                    Titles.Add(w.Text)
                                    Click(w, "buttonCancel")
                                End Sub)
        ' Each shortcut's wizard is answered by recording its title and cancelling; Ctrl+P opens
        ' the print wizard, Ctrl+W the web wizard, in that order.
        Raise(g, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.P))
        Answer(Of WizardDialog)(Sub(w)
                                    Titles.Add(w.Text)
                                    Click(w, "buttonCancel")
                                End Sub)
        Raise(g, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.W))
        Assert.Equal(New String() {"Print Picture Gallery Wizard", "Create Web Gallery Wizard"}, Titles.ToArray())
        g.Close()
    End Sub
End Class
