Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports JALVETOR.Indolence

''' <summary>
''' Publishes a project's gallery: the pictures and their thumbnails, the web pages that show them,
''' the upload by FTP, and the printed pages. The items are the gallery list's, in order, each Tag a
''' GalleryPictureInfo.
''' </summary>
Public Class GalleryBuilder

    ' Thumbnail edge in pixels for Small, Medium, Large and Huge, and JPEG quality for Good, Better
    ' and Best, in the order the wizard offers them.
    Private Shared ReadOnly ThumbnailSizes() As Integer = {64, 100, 150, 200}
    ''' <summary>
    ''' ThumbnailSize and ImageQuality from the project index these two arrays directly, so they
    ''' must lie in 0 to 3 and 0 to 2; for example, ImageQuality 1 saves every JPEG at quality 85.
    ''' </summary>
    Private Shared ReadOnly JpegQualities() As Integer = {75, 85, 95}

    ''' <summary>
    ''' The project is read afresh on every call, so settings changed between runs apply to the next
    ''' Generate or print.
    ''' </summary>
    Private pProject As GalleryProject
    Private pFtp As JALVETOR.Amalgamate.FtpClient = Nothing
    Private pOutputPath As String = Nothing
    Private pSucceeded As Boolean = False
    Private pHtmlIndexFilename As String = Nothing
    ' Files written so far, relative to OutputPath with "/" between folders, and picture sizes.
    Private pWritten As New ArrayList
    Private pSizes As New Hashtable
    ' The pictures being printed, and the first one the next page prints.
    Private pPrintPictures() As GalleryPictureInfo
    ''' <summary>
    ''' pNextPicture carries over from one PrintPage event to the next; Doc_BeginPrint resets it at
    ''' the start of each print run.
    ''' </summary>
    Private pNextPicture As Integer = 0

    Public Sub New(ByVal Project As GalleryProject)
        pProject = Project
    End Sub

    ''' <summary>
    ''' When set, every file written is uploaded under FtpRemotePath/Pathname.
    ''' </summary>
    Public Property Ftp() As JALVETOR.Amalgamate.FtpClient
        Get
            Return pFtp
        End Get
        Set(ByVal Value As JALVETOR.Amalgamate.FtpClient)
            pFtp = Value
        End Set
    End Property

    Public Property OutputPath() As String
        Get
            Return pOutputPath
        End Get
        Set(ByVal Value As String)
            pOutputPath = Value
        End Set
    End Property

    ''' <summary>
    ''' True once everything was written and, with Ftp set, uploaded.
    ''' </summary>
    Public ReadOnly Property Succeeded() As Boolean
        Get
            Return pSucceeded
        End Get
    End Property

    ''' <summary>
    ''' The index page; for pictures only, the folder that holds them.
    ''' </summary>
    Public ReadOnly Property HtmlIndexFilename() As String
        Get
            Return pHtmlIndexFilename
        End Get
    End Property

#Region "Web gallery"

    ''' <summary>
    ''' Writes each picture and thumbnail, then the pages if the format asks for them, then uploads;
    ''' pSucceeded becomes True only if every step finishes. Only FTP errors are caught and shown
    ''' here; any other exception passes to the caller after the progress dialog closes.
    ''' </summary>
    Public Sub Generate(ByVal Owner As Control, ByVal Items As ListView.ListViewItemCollection)
        Dim Pics() As GalleryPictureInfo = PictureList(Items)
        pSucceeded = False
        pWritten.Clear()
        ' The thumbs folder is made up front because SavePicture writes into it without creating
        ' folders.
        Directory.CreateDirectory(Path.Combine(OutputPath, "thumbs"))
        Dim Progress As New ProgressDialog("Creating Web Gallery", Pics.Length + 1, True)
        Progress.Show(Owner, True)
        Try
            For Each GPI As GalleryPictureInfo In Pics
                WritePicture(GPI)
                Progress.Increment()
                ' Cancelling stops after the current picture; Return still runs the Finally block,
                ' and Succeeded stays False with the files written so far left on disk.
                If Progress.Cancelled Then Return
            Next
            ' OutputFormat 0 writes the web pages; any other value publishes the pictures alone,
            ' so the index "filename" becomes the output folder.
            If pProject.OutputFormat = 0 Then
                WriteHtml(Pics)
                pHtmlIndexFilename = Path.Combine(OutputPath, "index.html")
            Else
                pHtmlIndexFilename = OutputPath
            End If
            ' The upload comes last so that pWritten already lists every picture, page and button.
            If Not (Ftp Is Nothing) Then Upload()
            pSucceeded = True
        Catch ex As JALVETOR.Amalgamate.FtpException
            MessageBox.Show(Owner, "An error occurred while uploading the gallery." + ControlChars.NewLine + ControlChars.NewLine + _
                            ex.Message, "FTP Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Progress.Close()
        End Try
    End Sub

    Private Function PictureList(ByVal Items As ListView.ListViewItemCollection) As GalleryPictureInfo()
        ' With no items this declares Pics(-1), an empty array, so the loops below do nothing.
        Dim Pics(Items.Count - 1) As GalleryPictureInfo
        For i As Integer = 0 To Items.Count - 1
            ' Each Tag must hold a GalleryPictureInfo, or CType throws InvalidCastException.
            Pics(i) = CType(Items(i).Tag, GalleryPictureInfo)
        Next
        Return Pics
    End Function

    ' The published name of a picture, e.g. "My Beach.JPG" gives "mybeach.jpg" with ToLowercase.
    Private Function PictureName(ByVal GPI As GalleryPictureInfo) As String
        Return StringUtilities.FixFilename(GPI.TargetFilename, pProject)
    End Function

    Private Function PageBase(ByVal GPI As GalleryPictureInfo) As String
        Return Path.GetFileNameWithoutExtension(PictureName(GPI))
    End Function

    ' With HideExtensions each page is the index.html of a folder of its own, linked as "name/".
    Private Function PageFile(ByVal Base As String) As String
        ' For example, base "mybeach" gives "mybeach/index.html" with HideExtensions and
        ' "mybeach.html" without it.
        If pProject.HideExtensions Then Return Base & "/index.html"
        Return Base & ".html"
    End Function

    Private Function PageLink(ByVal Base As String) As String
        If pProject.HideExtensions Then Return Base & "/"
        Return Base & ".html"
    End Function

    ' What leads from a page other than the index back to the gallery's folder.
    Private Function Up() As String
        ' Pages under HideExtensions sit one folder deep, so links to the pictures, the buttons
        ' and the other pages need this prefix.
        If pProject.HideExtensions Then Return "../"
        Return ""
    End Function

    ' An address written on a page Prefix below the gallery's folder: a relative one is led back,
    ' e.g. "gallery.css" gives "../gallery.css"; one from the root or with a scheme ("http:") stays.
    Private Function FromPage(ByVal Url As String, ByVal Prefix As String) As String
        ' A colon anywhere, as in "http:" or "mailto:", counts as a scheme; "/css/site.css" is
        ' returned as it stands.
        If Url.StartsWith("/") Or Url.Contains(":") Then Return Url
        Return Prefix & Url
    End Function

    Private Function IndexLink() As String
        ' From a picture page, "../" reaches the gallery folder's index when each page has its own
        ' folder; otherwise index.html sits beside the page.
        If pProject.HideExtensions Then Return "../"
        Return "index.html"
    End Function

    Private Sub WritePicture(ByVal GPI As GalleryPictureInfo)
        Dim Name As String = PictureName(GPI)
        Dim Thumb As Integer = ThumbnailSizes(pProject.ThumbnailSize)
        Dim NXBM As New NIPX.NXBitmap
        NXBM.Load(GPI.Filename, Nothing)
        ' Rotation counts quarter turns, so a value of 2 rotates by 180 degrees.
        If Not (GPI.Rotation = 0) Then NXBM.Rotate(90 * GPI.Rotation, 0)
        NXBM.Resize(pProject.ImageSize, pProject.ImageSize, True, False)
        If pProject.Sharpen Then NXBM.Sharpen(50)
        If pProject.Brighten Then NXBM.Brighten(15)
        SavePicture(NXBM, Name)
        ' The thumbnail is cut down from the picture already resized, sharpened and brightened, so
        ' those effects carry into it; this order must stay.
        NXBM.Resize(Thumb, Thumb, True, False)
        SavePicture(NXBM, "thumbs/" & Name)
        NXBM.Dispose()
    End Sub

    ''' <summary>
    ''' Records the name and the size as saved, so the img tags carry the real dimensions and the
    ''' file is uploaded later.
    ''' </summary>
    Private Sub SavePicture(ByVal NXBM As NIPX.NXBitmap, ByVal RelName As String)
        NXBM.Save(Path.Combine(OutputPath, RelName), JpegQualities(pProject.ImageQuality))
        pWritten.Add(RelName)
        pSizes(RelName) = New Size(NXBM.Width, NXBM.Height)
    End Sub

    Private Function HtmlColor(ByVal Value As Integer) As String
        ' Forcing alpha to 255 makes the stored integer's top byte irrelevant, so ColorTranslator
        ' gives hex; for example, &HFF0000 becomes "#FF0000".
        Return ColorTranslator.ToHtml(Color.FromArgb(255, Color.FromArgb(Value)))
    End Function

    Private Function FontParams() As String
        Return String.Format("face=""{0}"" color=""{1}""", pProject.FontName, HtmlColor(pProject.ForeColor))
    End Function

    ''' <summary>
    ''' Creates the page's folder when it is needed (for example "mybeach/" under HideExtensions)
    ''' and records the page for upload. The caller must finish it with EndPage, which closes the
    ''' writer.
    ''' </summary>
    Private Function StartPage(ByVal RelFile As String, ByVal Title As String, ByVal Prefix As String) As HtmlStreamWriter
        Dim Filename As String = Path.Combine(OutputPath, RelFile)
        Directory.CreateDirectory(Path.GetDirectoryName(Filename))
        Dim html As New HtmlStreamWriter(Filename)
        Dim Sheet As String = Nothing
        If pProject.StyleSheet <> "" Then Sheet = FromPage(pProject.StyleSheet, Prefix)
        html.WriteHead(Title, Sheet)
        ' Links and visited links use the text colour, so they do not change colour once followed.
        html.StartBody(String.Format("bgcolor=""{0}"" text=""{1}"" link=""{1}"" vlink=""{1}""", _
                                     HtmlColor(pProject.BackColor), HtmlColor(pProject.ForeColor)))
        pWritten.Add(RelFile)
        Return html
    End Function

    Private Sub EndPage(ByVal html As HtmlStreamWriter, ByVal Prefix As String)
        If pProject.ReturnURL <> "" Then
            ' The return link passes through FromPage, so a relative ReturnURL still works from a
            ' page one folder down.
            html.WriteP(String.Format("<a href=""{0}"">{1}</a>", FromPage(pProject.ReturnURL, Prefix), pProject.ReturnText), "center", FontParams())
        End If
        html.EndBody()
        html.Close()
    End Sub

    ' FancyBorders puts the picture in a table whose wide border browsers draw raised, in 3D.
    Private Sub WriteImage(ByVal html As HtmlStreamWriter, ByVal Prefix As String, ByVal RelName As String)
        ' The size must have been stored by SavePicture earlier in the same run; a missing key
        ' unboxes Nothing to a 0 x 0 Size.
        Dim Size As Size = CType(pSizes(RelName), Size)
        If pProject.FancyBorders Then html.StartTag("table", "border=""6"" cellspacing=""0"" cellpadding=""0""").StartTag("tr", Nothing).StartTag("td", Nothing)
        html.WriteImg(Prefix & RelName, Size.Width, Size.Height)
        If pProject.FancyBorders Then html.EndTag("td").EndTag("tr").EndTag("table")
    End Sub

    Private Sub WriteLink(ByVal html As HtmlStreamWriter, ByVal Url As String, ByVal Text As String, ByVal Button As String)
        If pProject.NavButtons Then
            ' The button images lie in the gallery folder, hence the Up() prefix.
            html.WriteButton(Url, Up() & Button, Text)
        Else
            ' The &nbsp; keeps adjacent text links apart.
            html.WriteLine("<a href=""{0}"">{1}</a>&nbsp;", Url, Text)
        End If
    End Sub

    Private Sub WriteHtml(ByVal Pics() As GalleryPictureInfo)
        ' At least one column keeps the Mod below from dividing by zero when NumColumns is 0.
        Dim Cols As Integer = Math.Max(1, pProject.NumColumns)
        Dim html As HtmlStreamWriter = StartPage("index.html", pProject.Name, "")
        html.WriteH1(pProject.Name, "center")
        html.WriteP(pProject.Description, "center", FontParams())
        html.StartTag("table", "align=""center"" cellpadding=""8""")
        For i As Integer = 0 To Pics.Length - 1
            ' Rows open at multiples of Cols and close at the row's last cell or the last picture;
            ' with 3 columns and 7 pictures, rows open at 0, 3 and 6 and close at 2, 5 and 6.
            If i Mod Cols = 0 Then html.StartTag("tr", Nothing)
            html.StartTag("td", "align=""center"" valign=""middle""")
            html.WriteLine("<a href=""{0}"">", PageLink(PageBase(Pics(i))))
            WriteImage(html, "", "thumbs/" & PictureName(Pics(i)))
            html.WriteLine("</a>")
            html.EndTag("td")
            If (i Mod Cols = Cols - 1) Or (i = Pics.Length - 1) Then html.EndTag("tr")
        Next
        html.EndTag("table")
        If pProject.Slideshow Then
            html.WriteP(String.Format("<a href=""{0}"">View Slideshow</a>", PageLink("slideshow")), "center", FontParams())
        End If
        EndPage(html, "")

        If pProject.NavButtons Then
            ' The button GIFs go in the gallery folder and into pWritten, so they are uploaded
            ' with the pages.
            For Each Button As String In New String() {"previous.gif", "index.gif", "next.gif"}
                Using bm As New Bitmap(24, 24)
                    bm.Save(Path.Combine(OutputPath, Button), ImageFormat.Gif)
                End Using
                pWritten.Add(Button)
            Next
        End If

        For i As Integer = 0 To Pics.Length - 1
            ' Each picture page is started with the Up() prefix so that its stylesheet and return
            ' link resolve from where the page lies.
            html = StartPage(PageFile(PageBase(Pics(i))), pProject.Name & " - " & PictureName(Pics(i)), Up())
            html.WriteH2(pProject.Name, "center")
            html.StartTag("div", "align=""center""")
            WriteImage(html, Up(), PictureName(Pics(i)))
            html.EndTag("div")
            If Pics(i).Comment <> "" Then html.WriteP(Pics(i).Comment, "center", FontParams())
            html.StartP("center")
            ' The first page gets no Previous link and the last gets no Next link; Index always
            ' appears.
            If i > 0 Then WriteLink(html, Up() & PageLink(PageBase(Pics(i - 1))), pProject.PreviousText, "previous.gif")
            WriteLink(html, IndexLink(), pProject.IndexText, "index.gif")
            If i < Pics.Length - 1 Then WriteLink(html, Up() & PageLink(PageBase(Pics(i + 1))), pProject.NextText, "next.gif")
            html.EndP()
            EndPage(html, Up())
        Next

        ' The slideshow page is written after the picture pages, and its link on the index uses
        ' the same PageLink rule.
        If pProject.Slideshow Then WriteSlideshow(Pics)
    End Sub

    ' One page that shows every picture in turn, four seconds each.
    Private Sub WriteSlideshow(ByVal Pics() As GalleryPictureInfo)
        Dim html As HtmlStreamWriter = StartPage(PageFile("slideshow"), pProject.Name & " - Slideshow", Up())
        html.WriteH2(pProject.Name, "center")
        html.StartTag("div", "align=""center""")
        ' The first picture is shown before the script runs, and the array lists the same names in
        ' gallery order.
        html.WriteLine("<img name=""slide"" src=""{0}"">", Up() & PictureName(Pics(0)))
        html.EndTag("div")
        html.StartJavaScript()
        html.Write(" var pictures = new Array(")
        For i As Integer = 0 To Pics.Length - 1
            If i > 0 Then html.Write(", ")
            html.Write("""{0}""", Up() & PictureName(Pics(i)))
        Next
        html.WriteLine(");")
        html.WriteLine(" var current = 0;")
        html.WriteLine(" function nextPicture() {")
        ' The modulo wraps around; with 3 pictures, index 2 goes back to 0.
        html.WriteLine("  current = (current + 1) % pictures.length;")
        html.WriteLine("  document.images[""slide""].src = pictures[current];")
        html.WriteLine(" }")
        html.WriteLine(" setInterval(nextPicture, 4000);")
        html.EndJavaScript()
        html.StartP("center")
        html.WriteLine("<a href=""{0}"">{1}</a>", IndexLink(), pProject.IndexText)
        html.EndP()
        EndPage(html, Up())
    End Sub

    Private Sub Upload()
        ' TrimEnd avoids a double slash; for example, "/www/" and "trip" give "/www/trip".
        Dim Remote As String = pProject.FtpRemotePath.TrimEnd("/"c) & "/" & pProject.Pathname
        Ftp.MakeDirectory(Remote)
        Dim Folders As New ArrayList
        For Each RelName As String In pWritten
            Dim Folder As String = Path.GetDirectoryName(RelName)
            ' Each subfolder, "thumbs" or a page's own folder, is made once and before its first
            ' file. Folders tracks the ones already made.
            If Folder <> "" And Not Folders.Contains(Folder) Then
                Ftp.MakeDirectory(Remote & "/" & Folder)
                Folders.Add(Folder)
            End If
            ' The same "/"-separated relative name serves for both the local path and the remote
            ' path.
            Ftp.Upload(Path.Combine(OutputPath, RelName), Remote & "/" & RelName)
        Next
    End Sub

#End Region

#Region "Printing"

    ''' <summary>
    ''' Preview shows the pages in a dialog and prints from there; otherwise the document goes
    ''' straight to the default printer settings.
    ''' </summary>
    Public Sub Print(ByVal Items As ListView.ListViewItemCollection, ByVal Preview As Boolean)
        Dim Doc As PrintDocument = CreatePrintDocument(Items)
        If Preview Then
            Dim dlg As New PrintPreviewDialog
            dlg.Document = Doc
            dlg.ShowDialog()
        Else
            Doc.Print()
        End If
    End Sub

    ''' <summary>
    ''' NumPrintColumns pictures a row, as many rows a page as fit, the title and description above
    ''' the first.
    ''' </summary>
    Friend Function CreatePrintDocument(ByVal Items As ListView.ListViewItemCollection) As PrintDocument
        ' The picture list is captured here, so later changes to the list view do not affect this
        ' document.
        pPrintPictures = PictureList(Items)
        Dim Doc As New PrintDocument
        Doc.DocumentName = pProject.Name
        ' PrintOrientation 1 means landscape; any other value means portrait.
        Doc.DefaultPageSettings.Landscape = (pProject.PrintOrientation = 1)
        AddHandler Doc.BeginPrint, AddressOf Doc_BeginPrint
        AddHandler Doc.PrintPage, AddressOf Doc_PrintPage
        Return Doc
    End Function

    Private Sub Doc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        ' Without this reset, printing after a preview would start past the last picture and print
        ' nothing.
        pNextPicture = 0
    End Sub

    Private Sub Doc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim Area As Rectangle = e.MarginBounds
        Dim TextFont As New Font(pProject.PrintFontName, 10)
        Dim Centred As New StringFormat
        Centred.Alignment = StringAlignment.Center
        Dim Top As Single = Area.Top
        ' The title and description go only on the page that begins with picture 0, the first
        ' page.
        If pProject.PrintCaptions And pNextPicture = 0 Then
            Dim TitleFont As New Font(pProject.PrintFontName, 18, FontStyle.Bold)
            e.Graphics.DrawString(pProject.Name, TitleFont, Brushes.Black, New RectangleF(Area.Left, Top, Area.Width, TitleFont.GetHeight(e.Graphics) * 2), Centred)
            Top += TitleFont.GetHeight(e.Graphics) * 2
            If pProject.Description <> "" Then
                e.Graphics.DrawString(pProject.Description, TextFont, Brushes.Black, Area.Left + Area.Width / 2, Top, Centred)
                Top += e.Graphics.MeasureString(pProject.Description, TextFont).Height + TextFont.GetHeight(e.Graphics)
            End If
        End If
        Dim Cols As Integer = Math.Max(1, pProject.NumPrintColumns)
        Dim Lines As Integer = 0
        If pProject.PrintCaptions Then Lines += 1
        ' Details add two lines, the file name and the size, because Details contains a line
        ' break; they appear only with captions.
        If pProject.PrintCaptions And pProject.PrintDetails Then Lines += 2
        Dim CellWidth As Single = CSng(Area.Width / Cols)
        ' The square part of the cell is as tall as it is wide, and the text lines go below it.
        ' For example, a width of 650 across 3 columns gives 216.67, and three 16-unit lines make
        ' 264.67.
        Dim CellHeight As Single = CellWidth + Lines * TextFont.GetHeight(e.Graphics)
        ' At least one row per page keeps pNextPicture moving even when a cell is taller than the
        ' space left, so HasMorePages cannot stay True forever.
        Dim Rows As Integer = Math.Max(1, CInt(Math.Floor((Area.Bottom - Top) / CellHeight)))
        For Row As Integer = 0 To Rows - 1
            For Col As Integer = 0 To Cols - 1
                ' Exit For leaves only the column loop; the remaining rows then stop at once on
                ' the same test.
                If pNextPicture >= pPrintPictures.Length Then Exit For
                PrintPicture(e.Graphics, pPrintPictures(pNextPicture), Area.Left + Col * CellWidth, Top + Row * CellHeight, CellWidth, TextFont, Centred)
                pNextPicture += 1
            Next
        Next
        e.HasMorePages = (pNextPicture < pPrintPictures.Length)
    End Sub

    ' A picture fitted into a square cell, with its caption below it and the details under that. The
    ' text is drawn at a point, centred under the cell.
    Private Sub PrintPicture(ByVal g As Graphics, ByVal GPI As GalleryPictureInfo, ByVal Left As Single, ByVal Top As Single, _
                             ByVal Width As Single, ByVal TextFont As Font, ByVal Centred As StringFormat)
        ' Padding is a twentieth of the cell on each side; a 216.67 cell leaves a box of about
        ' 195.
        Dim Pad As Single = Width / 20
        Dim Box As Single = Width - 2 * Pad
        Dim NXBM As New NIPX.NXBitmap
        NXBM.Load(GPI.Filename, Nothing)
        ' The details are taken before rotation, so they give the file's own dimensions.
        Dim Details As String = String.Format("{0}{1}{2} x {3} pixels", IO.Path.GetFileName(GPI.Filename), ControlChars.NewLine, NXBM.Width, NXBM.Height)
        If Not (GPI.Rotation = 0) Then NXBM.Rotate(90 * GPI.Rotation, 0)
        ' The picture is resized to twice the box in pixels, giving spare detail when it is drawn
        ' into a Box-sized area on the page.
        NXBM.Resize(CInt(Box * 2), CInt(Box * 2), True, False)
        If pProject.PrintSharpen Then NXBM.Sharpen(50)
        If pProject.PrintBrighten Then NXBM.Brighten(15)
        Using Picture As Bitmap = Image.FromHbitmap(New IntPtr(NXBM.hBitmap))
            ' The smaller ratio fits the whole picture; a 390 x 260 image in a 195 box scales by
            ' 0.5 to 195 x 130 and is centred vertically.
            Dim Scale As Single = Math.Min(Box / Picture.Width, Box / Picture.Height)
            Dim w As Single = Picture.Width * Scale, h As Single = Picture.Height * Scale
            g.DrawImage(Picture, Left + Pad + (Box - w) / 2, Top + Pad + (Box - h) / 2, w, h)
        End Using
        NXBM.Dispose()
        ' Text starts below the square part of the cell, which is Width tall, matching CellHeight
        ' in Doc_PrintPage.
        Dim TextTop As Single = Top + Width
        If pProject.PrintCaptions Then
            Dim Caption As String = GPI.Comment
            ' A picture without a comment is captioned with its target filename instead.
            If Caption = "" Then Caption = GPI.TargetFilename
            g.DrawString(Caption, TextFont, Brushes.Black, Left + Width / 2, TextTop, Centred)
            TextTop += TextFont.GetHeight(g)
            If pProject.PrintDetails Then g.DrawString(Details, TextFont, Brushes.Black, Left + Width / 2, TextTop, Centred)
        End If
    End Sub

#End Region

End Class
