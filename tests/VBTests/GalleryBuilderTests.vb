Imports System.Linq
Imports System.Drawing.Printing
Imports JALVETOR.Indolence

''' <summary>
''' Tests GalleryBuilder on its own (web output and printing) and through the main window's Create
''' and Print buttons; the last two tests need an FTP server whose root folder is also readable as a
''' local path.
''' </summary>
Public Class GalleryBuilderTests

    ''' <summary>
    ''' The returned collection belongs to the ListView made here, so items can still be added to it
    ''' later, as PrintingLaysOutPagesByColumns does; each item's text is the picture's target name
    ''' and its Tag holds the picture itself.
    ''' </summary>
    Private Function Items(ByVal ParamArray Pics() As GalleryPictureInfo) As ListView.ListViewItemCollection
        Dim lv As New ListView
        For Each GPI As GalleryPictureInfo In Pics
            Dim LI As New ListViewItem(GPI.TargetFilename)
            LI.Tag = GPI
            lv.Items.Add(LI)
        Next
        Return lv.Items
    End Function

    ''' <summary>
    ''' Folder is set to the new temporary folder for the caller; the two pictures differ in type,
    ''' size, comment, target name and rotation so one gallery covers each case the assertions
    ''' check.
    ''' </summary>
    Private Function Pictures(ByRef Folder As String) As ListView.ListViewItemCollection
        Folder = TempFolder()
        WritePicture(Path.Combine(Folder, "Big Beach.jpg"), Color.Red, 1000, 500)
        WritePicture(Path.Combine(Folder, "hill.gif"), Color.Green, 600, 300)
        Dim Beach As New GalleryPictureInfo(Path.Combine(Folder, "Big Beach.jpg"))
        Beach.Comment = "Waves all day"
        Dim Hill As New GalleryPictureInfo(Path.Combine(Folder, "hill.gif"))
        Hill.TargetFilename = "hill.jpg"
        Hill.Rotation = 1
        Return Items(Beach, Hill)
    End Function

    ''' <summary>
    ''' The Using block disposes the image before returning, so the file written by the builder is
    ''' not left locked.
    ''' </summary>
    Private Function SizeOf(ByVal Filename As String) As Size
        Using img As Image = Image.FromFile(Filename)
            Return img.Size
        End Using
    End Function

    ''' <summary>
    ''' Runs the same project three times into fresh folders: flat pages, then one folder per page
    ''' with image buttons, then output format 1 with no pages checked.
    ''' </summary>
    <Fact>
    Public Sub WebGalleryIsWrittenWithPagesLinksAndPictures()
        Dim Folder As String = Nothing
        ' List keeps Big Beach first and hill second; page order, Previous and Next links follow
        ' that order.
        Dim List As ListView.ListViewItemCollection = Pictures(Folder)
        Dim p As New GalleryProject
        p.Name = "Trip"
        p.Description = "Two days away, caf" & ChrW(233) & " to caf" & ChrW(233)
        p.ImageSize = 400
        p.HideExtensions = False
        p.NavButtons = False
        p.ReturnURL = "http://home.test/"
        p.StyleSheet = "site.css"
        ' Generate is given a shown form as its owner, which stays open for all three runs.
        Dim Owner As New Form
        Owner.Show()

        Dim Out As String = TempFolder()
        Dim b As New GalleryBuilder(p)
        b.OutputPath = Out
        b.Generate(Owner, List)
        Assert.True(b.Succeeded)
        ' With output format 0 the builder reports the index page as its result.
        Assert.Equal(Path.Combine(Out, "index.html"), b.HtmlIndexFilename)
        Dim Index As String = File.ReadAllText(b.HtmlIndexFilename)
        Assert.Contains("<title>Trip</title>", Index)
        Assert.Contains("href=""site.css""", Index)
        Assert.Contains("charset=UTF-8", Index)
        Assert.Contains("Two days away, caf" & ChrW(233) & " to caf" & ChrW(233), Index)
        ' The page name comes from "Big Beach.jpg" in lower case with the space and extension
        ' dropped: bigbeach.html.
        Assert.Contains("<a href=""bigbeach.html"">", Index)
        ' The 1000 x 500 picture gets a 100 x 50 thumbnail, half as high as wide like the
        ' original.
        Assert.Contains("<img src=""thumbs/bigbeach.jpg"" width=""100"" height=""50"">", Index)
        Assert.Contains("<a href=""slideshow.html"">", Index)
        Assert.Contains("<a href=""http://home.test/"">Home</a>", Index)
        Dim Beach As String = File.ReadAllText(Path.Combine(Out, "bigbeach.html"))
        Assert.Contains("Waves all day", Beach)
        ' The first picture has a Next link to the second but no Previous link, which only the
        ' second page has.
        Assert.Contains("<a href=""hill.html"">Next</a>", Beach)
        Assert.Contains("<a href=""index.html"">Gallery</a>", Beach)
        Assert.DoesNotContain("Previous", Beach)
        Assert.Contains("border=""6""", Beach)
        Assert.Contains("<a href=""bigbeach.html"">Previous</a>", File.ReadAllText(Path.Combine(Out, "hill.html")))
        Assert.Contains("""hill.jpg""", File.ReadAllText(Path.Combine(Out, "slideshow.html")))
        ' ImageSize 400 bounds the longer side: 1000 x 500 becomes 400 x 200, and hill, 600 x 300
        ' turned on its side by Rotation 1, becomes 200 x 400.
        Assert.Equal(New Size(400, 200), SizeOf(Path.Combine(Out, "bigbeach.jpg")))
        Assert.Equal(New Size(200, 400), SizeOf(Path.Combine(Out, "hill.jpg")))

        ' HideExtensions puts each page in its own folder as index.html, so links end in "/" and
        ' every shared file is reached through "../"; NavButtons replaces the text links with
        ' images copied into the output.
        p.HideExtensions = True
        p.NavButtons = True
        Out = TempFolder()
        b = New GalleryBuilder(p)
        b.OutputPath = Out
        b.Generate(Owner, List)
        Index = File.ReadAllText(Path.Combine(Out, "index.html"))
        Assert.Contains("<a href=""bigbeach/"">", Index)
        Beach = File.ReadAllText(Path.Combine(Out, "bigbeach", "index.html"))
        Assert.Contains("<img src=""../bigbeach.jpg""", Beach)
        Assert.Contains("href=""../site.css""", Beach)
        Assert.Contains("<a href=""http://home.test/"">Home</a>", Beach)
        Assert.Contains("href=""../site.css""", File.ReadAllText(Path.Combine(Out, "slideshow", "index.html")))
        Assert.Contains("<a href=""../hill/""><img src=""../next.gif""", Beach)
        Assert.Contains("<a href=""../""><img src=""../index.gif""", Beach)
        Assert.True(File.Exists(Path.Combine(Out, "next.gif")))

        ' Output format 1 writes only the pictures and their thumbnails, and the result is the
        ' output folder rather than an index page.
        p.OutputFormat = 1
        Out = TempFolder()
        b = New GalleryBuilder(p)
        b.OutputPath = Out
        b.Generate(Owner, List)
        Assert.True(b.Succeeded)
        Assert.Equal(Out, b.HtmlIndexFilename)
        ' The sorted file names at the top level are just the two converted pictures, so no HTML
        ' page is written there.
        Assert.Equal(New String() {"bigbeach.jpg", "hill.jpg"}, Directory.GetFiles(Out).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.True(File.Exists(Path.Combine(Out, "thumbs", "hill.jpg")))
        Owner.Close()
    End Sub

    <Fact>
    Public Sub PrintingLaysOutPagesByColumns()
        Dim Folder As String = Nothing
        Dim List As ListView.ListViewItemCollection = Pictures(Folder)
        ' A third picture made from the first file, added under the name "third" to the same
        ' collection.
        Dim Third As New GalleryPictureInfo(CType(List(0).Tag, GalleryPictureInfo).Filename)
        List.Add(New ListViewItem("third") With {.Tag = Third})
        Dim p As New GalleryProject
        p.PrintDetails = True

        ' Builds a fresh document each time so the current column count and orientation are read,
        ' checks that orientation 1 means landscape, and counts pages by printing into a preview
        ' controller instead of to paper.
        Dim Pages As Func(Of Integer) = Function()
                                            Dim Doc As PrintDocument = New GalleryBuilder(p).CreatePrintDocument(List)
                                            Assert.Equal(p.PrintOrientation = 1, Doc.DefaultPageSettings.Landscape)
                                            Dim Preview As New PreviewPrintController
                                            Doc.PrintController = Preview
                                            Doc.Print()
                                            Return Preview.GetPreviewPageInfo().Length
                                        End Function
        p.NumPrintColumns = 3
        Assert.Equal(1, Pages())
        p.NumPrintColumns = 1
        Assert.Equal(3, Pages())
        p.PrintOrientation = 1
        p.NumPrintColumns = 2
        Assert.Equal(2, Pages())
    End Sub

    <Fact>
    Public Sub WebGalleryButtonPublishesByFtpAndPrintButtonPreviews()
        Dim g As Gallery = StartWithGallery("b.jpg", Color.Red, "a.gif", Color.Green, "c.bmp", Color.Blue)
        Dim p As GalleryProject = Project(g)
        ' A new Guid in the name keeps each run's remote folder apart from earlier ones.
        p.Pathname = "trip" & Guid.NewGuid().ToString("N")
        ' Sending only by FTP must leave no local copy under the program's Temp folder, as the
        ' last assertion checks.
        p.SendToDisk = False
        p.SendToFtp = True
        p.FtpHost = Environment.GetEnvironmentVariable("FTP_TEST_HOST")
        p.FtpRemotePath = "/"
        p.FtpUser = "galleria"
        p.FtpPassword = "secret"
        AnswerWebWizard()
        AnswerMessageBox("No")
        g.buttonCreate.PerformClick()
        ' FTP_TEST_ROOT is the local path of the server's root, so the uploaded files can be read
        ' back directly.
        Dim Remote As String = Path.Combine(Environment.GetEnvironmentVariable("FTP_TEST_ROOT"), p.Pathname)
        Assert.True(File.Exists(Path.Combine(Remote, "index.html")))
        Assert.True(File.Exists(Path.Combine(Remote, "b.jpg")))
        ' Pictures and thumbnails keep their own formats: the GIF thumbnail starts with the GIF
        ' signature and the BMP file with "BM".
        Assert.StartsWith("GIF8", File.ReadAllText(Path.Combine(Remote, "thumbs", "a.gif")))
        Assert.StartsWith("BM", File.ReadAllText(Path.Combine(Remote, "c.bmp")))
        Assert.True(File.Exists(Path.Combine(Remote, "a", "index.html")))
        Assert.False(Directory.Exists(Path.Combine(Application.StartupPath, "Temp", p.Pathname)))

        Dim Previewed As String = Nothing
        ' The print wizard is passed with one Next, and the preview dialog is closed after its
        ' document name is taken.
        Answer(Of WizardDialog)(Sub(w) Click(w, "buttonNext"))
        Answer(Of PrintPreviewDialog)(Sub(d)
                                          Previewed = d.Document.DocumentName
                                          d.Close()
                                      End Sub)
        AnswerMessageBox("No")
        g.buttonPrint.PerformClick()
        Assert.Equal(p.Name, Previewed)
        g.Close()
    End Sub

    ''' <summary>
    ''' Prints for real through PrintedText, so this test needs the PDF printer and pdftotext that
    ''' helper relies on.
    ''' </summary>
    <Fact>
    Public Sub PrintButtonPutsTitleDescriptionAndCaptionsOnPaper()
        Dim g As Gallery = StartWithGallery("b.jpg", Color.Red)
        CType(g.lvSelected.Items(0).Tag, GalleryPictureInfo).Comment = "Waves all day"
        Dim p As GalleryProject = Project(g)
        p.Description = "Two days away"
        ' With PrintPreview off the Print button prints straight away instead of opening a
        ' preview.
        p.PrintPreview = False
        p.PrintDetails = True
        Dim Print As Action = Sub()
                                  Answer(Of WizardDialog)(Sub(w) Click(w, "buttonNext"))
                                  AnswerMessageBox("No")
                                  g.buttonPrint.PerformClick()
                              End Sub
        Dim Paper As String = PrintedText(Print)
        Assert.Contains(p.Name, Paper)
        Assert.Contains("Two days away", Paper)
        Assert.Contains("Waves all day", Paper)
        ' The details line gives the picture's size, here the 120 x 90 pixels every PictureFolder
        ' picture has.
        Assert.Contains("120 x 90 pixels", Paper)

        ' The details belong to the captions: with captions off they are not printed either.
        p.PrintCaptions = False
        Paper = PrintedText(Print)
        Assert.DoesNotContain("Waves all day", Paper)
        Assert.DoesNotContain("pixels", Paper)
        g.Close()
    End Sub

    <Fact>
    Public Sub ExpiredTrialWritesTheGalleryButKeepsFtpOff()
        Dim g As Gallery = StartWithGallery("b.jpg", Color.Red)
        ' Moving the trial's start back 31 days takes it past the 30 days the first start reports,
        ' so the licence counts as expired.
        CType(License(g).Features("TrialPeriod"), JALVETOR.Dispensation.FeatureSubscription).ActivationDateTime = Date.Now.AddDays(-31)
        Dim p As GalleryProject = Project(g)
        p.Pathname = "late" & Guid.NewGuid().ToString("N")
        ' ViewIndex off and a local OutputPath make the gallery land on disk where the test can
        ' find it.
        p.OutputPath = TempFolder()
        p.ViewIndex = False
        p.SendToFtp = True
        p.FtpHost = Environment.GetEnvironmentVariable("FTP_TEST_HOST")
        p.FtpUser = "galleria"
        p.FtpPassword = "secret"
        AnswerWebWizard()
        AnswerMessageBox("No")
        ' The second message box, answered OK, is the one whose text lands in Said: the expiry
        ' notice.
        AnswerMessageBox("OK")
        g.buttonCreate.PerformClick()
        Assert.StartsWith("The trial period for this software has expired.", Said)
        Assert.True(File.Exists(Path.Combine(p.OutputPath, p.Pathname, "index.html")))
        ' Nothing reaches the FTP root, although SendToFtp is set and the gallery itself was
        ' written.
        Assert.False(Directory.Exists(Path.Combine(Environment.GetEnvironmentVariable("FTP_TEST_ROOT"), p.Pathname)))
        g.Close()
    End Sub
End Class
