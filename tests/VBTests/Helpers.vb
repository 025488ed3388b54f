Imports System.Linq
Imports System.Reflection
Imports Microsoft.Win32
Imports JALVETOR.Indolence

''' <summary>
''' Drives Galleria's windows from a test: answers modal dialogs as they open, reaches the main
''' window's private members, and lays out pictures and a clean first start.
''' </summary>
Public Module Helpers

    Private Answers As New ArrayList

    ''' <summary>
    ''' Runs Action on the first visible open form that Match accepts, from a timer, so that it also
    ''' answers a form shown modally.
    ''' </summary>
    Public Sub AnswerWhere(ByVal Match As Func(Of Form, Boolean), ByVal Action As Action(Of Form))
        Dim tm As New Timer
        tm.Interval = 50
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If f.Visible AndAlso Match(f) Then
                                        tm.Stop()
                                        Action(f)
                                        Return
                                    End If
                                Next
                            End Sub
        Answers.Add(tm)
        tm.Start()
    End Sub

    Public Sub Answer(Of T As Form)(ByVal Action As Action(Of T))
        AnswerWhere(Function(f) TypeOf f Is T, Sub(f) Action(CType(f, T)))
    End Sub

    ''' <summary>
    ''' Clicks the message box button with the given text and keeps the message in Said.
    ''' </summary>
    Public Said As String
    Public Sub AnswerMessageBox(ByVal ButtonText As String)
        Dim ButtonOf As Func(Of Form, Button) = _
            Function(f) If(f.GetType().Name <> "MessageBoxForm", Nothing, _
                           CType(Field(f, "buttons"), Button()).FirstOrDefault(Function(b) b IsNot Nothing AndAlso b.Text.Replace("&", "") = ButtonText))
        AnswerWhere(Function(f) ButtonOf(f) IsNot Nothing, _
                    Sub(f)
                        Said = CStr(Field(f, "msgbox_text"))
                        ButtonOf(f).PerformClick()
                    End Sub)
    End Sub

    ''' <summary>
    ''' Lets the window handle what is queued, for about the time given.
    ''' </summary>
    Public Sub Pump(Optional ByVal Milliseconds As Integer = 300)
        Dim Until As Date = Date.Now.AddMilliseconds(Milliseconds)
        Do While Date.Now < Until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Types the file name into an open or save dialog and presses its button.
    ''' </summary>
    Public Sub AnswerFileDialog(ByVal Dialog As FileDialog, ByVal Filename As String)
        AnswerWhere(Function(f) f.GetType().Name = "DialogForm", _
                    Sub(f)
                        CType(Field(Dialog, "fileNameComboBox"), ComboBox).Text = Filename
                        CType(Field(Dialog, "openSaveButton"), Button).PerformClick()
                    End Sub)
    End Sub

    Public Function TempFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "galleria-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    Public Sub Click(ByVal Parent As Control, ByVal Name As String)
        CType(Parent.Controls.Find(Name, True)(0), Button).PerformClick()
    End Sub

    Public Function Field(ByVal Obj As Object, ByVal Name As String) As Object
        Dim t As Type = Obj.GetType()
        Do
            Dim fi As FieldInfo = t.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            If fi IsNot Nothing Then Return fi.GetValue(Obj)
            t = t.BaseType
        Loop
    End Function

    ''' <summary>
    ''' Raises a control's event the way Windows Forms does, through its protected On... method.
    ''' </summary>
    Public Sub Raise(ByVal Target As Control, ByVal Method As String, ByVal Args As EventArgs)
        Dim t As Type = Target.GetType()
        Do Until t.GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {Args.GetType()}, Nothing) IsNot Nothing
            t = t.BaseType
        Loop
        t.GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {Args.GetType()}, Nothing).Invoke(Target, New Object() {Args})
    End Sub

    ' Finishes the three pages of the Create Web Gallery Wizard as they are.
    Public Sub AnswerWebWizard()
        Answer(Of WizardDialog)(Sub(w)
                                    Click(w, "buttonNext")
                                    Click(w, "buttonNext")
                                    Click(w, "buttonNext")
                                End Sub)
    End Sub

    ' The registration text that Help > About shows.
    Public Function AboutText(ByVal g As Gallery) As String
        Dim Text As String = Nothing
        Answer(Of AboutDialog)(Sub(d)
                                   Text = d.Registration
                                   d.Close()
                               End Sub)
        g.mnuHelpAbout.PerformClick()
        Return Text
    End Function

    Public Function Project(ByVal g As Gallery) As GalleryProject
        Return CType(Field(g, "Project"), GalleryProject)
    End Function

    Public Function License(ByVal g As Gallery) As AppLicenses
        Return CType(Field(g, "License"), AppLicenses)
    End Function

    ''' <summary>
    ''' As on a machine where Galleria never ran: no settings, licence, defaults or caches.
    ''' </summary>
    Public Sub FirstStart()
        For Each tm As Timer In Answers
            tm.Stop()
        Next
        Answers.Clear()
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\FENLATIX\Galleria", False)
        Registry.LocalMachine.DeleteSubKeyTree("Software\Sample Vendor\" & _
            JALVETOR.Mystique.Encryption.Scramble(AppLicenses.MyAppKey, AppLicenses.MyAppSalt), False)
        For Each Name As String In New String() {"defaults.xml"}
            File.Delete(Path.Combine(Application.StartupPath, Name))
        Next
        For Each Name As String In New String() {"SourceCache", "SelectedCache"}
            If Directory.Exists(Path.Combine(Application.StartupPath, Name)) Then Directory.Delete(Path.Combine(Application.StartupPath, Name), True)
        Next
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
    End Sub

    ''' <summary>
    ''' The main window as Sub Main makes it. Its settings describe Galleria, the program that is
    ''' started on its own, rather than the test runner that is started here.
    ''' </summary>
    Public Function NewGallery() As Gallery
        Dim g As New Gallery
        GetType(AppSettings).GetField("pAssembly", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(AppSettings.Current, GetType(Gallery).Assembly)
        Return g
    End Function

    ''' <summary>
    ''' Opens the main window as Sub Main does, accepting the licence agreement if it is asked.
    ''' </summary>
    Public Function StartGalleria() As Gallery
        Answer(Of EulaDialog)(Sub(d) Click(d, "buttonAccept"))
        Dim g As Gallery = NewGallery()
        g.Show()
        Pump()
        Return g
    End Function

    ''' <summary>
    ''' Galleria at a first start, with a folder of the pictures given (as for PictureFolder) copied
    ''' into its gallery.
    ''' </summary>
    Public Function StartWithGallery(ByVal ParamArray Pictures() As Object) As Gallery
        FirstStart()
        Dim g As Gallery = StartGalleria()
        g.fileSource.Filename = PictureFolder(Pictures)
        g.cmnuSourceCopyAll.PerformClick()
        Return g
    End Function

    ''' <summary>
    ''' A folder of pictures, each a plain colour: names ending .jpg, .gif, .bmp or .png.
    ''' </summary>
    Public Function PictureFolder(ByVal ParamArray Pictures() As Object) As String
        Dim Folder As String = TempFolder()
        For i As Integer = 0 To Pictures.Length - 1 Step 2
            WritePicture(Path.Combine(Folder, CStr(Pictures(i))), CType(Pictures(i + 1), Color), 120, 90)
        Next
        Return Folder
    End Function

    Public Sub WritePicture(ByVal Filename As String, ByVal Colour As Color, ByVal Width As Integer, ByVal Height As Integer)
        Using bm As New Bitmap(Width, Height)
            Using g As Graphics = Graphics.FromImage(bm)
                g.Clear(Colour)
            End Using
            Dim Format As Imaging.ImageFormat = Imaging.ImageFormat.Jpeg
            Select Case Path.GetExtension(Filename)
                Case ".gif" : Format = Imaging.ImageFormat.Gif
                Case ".bmp" : Format = Imaging.ImageFormat.Bmp
                Case ".png" : Format = Imaging.ImageFormat.Png
            End Select
            bm.Save(Filename, Format)
        End Using
    End Sub

    ''' <summary>
    ''' Runs Print and returns the text of the PDF that the default printer, CUPS's cups-pdf, then
    ''' writes into the PDF folder of the user's home, as pdftotext reads it.
    ''' </summary>
    Public Function PrintedText(ByVal Print As Action) As String
        Dim Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim Before As New ArrayList
        If Directory.Exists(Folder) Then Before.AddRange(Directory.GetFiles(Folder, "*.pdf"))
        Print()
        Dim Until As Date = Date.Now.AddSeconds(60)
        Do While Date.Now < Until
            Pump(500)
            If Directory.Exists(Folder) Then
                For Each Pdf As String In Directory.GetFiles(Folder, "*.pdf")
                    If Not Before.Contains(Pdf) Then
                        Dim Info As New Diagnostics.ProcessStartInfo("pdftotext", """" & Pdf & """ -")
                        Info.UseShellExecute = False
                        Info.RedirectStandardOutput = True
                        Using Reader As Diagnostics.Process = Diagnostics.Process.Start(Info)
                            Dim Text As String = Reader.StandardOutput.ReadToEnd()
                            Reader.WaitForExit()
                            If Reader.ExitCode = 0 Then Return Text
                        End Using
                    End If
                Next
            End If
        Loop
        Throw New TimeoutException("The printer wrote no PDF.")
    End Function

    Public Function Names(ByVal LV As ListView) As String()
        Dim Result(LV.Items.Count - 1) As String
        For i As Integer = 0 To LV.Items.Count - 1
            Result(i) = LV.Items(i).Text
        Next
        Return Result
    End Function
End Module
