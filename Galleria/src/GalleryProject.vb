' Holds every setting of one web gallery project together with its ordered list of pictures, so
' that a project can be edited, copied, compared and saved. A new project starts from the field
' defaults below, plus source and output folders under the user's Pictures folder. The copy
' constructor carries the settings across, and Equals compares two projects field by field,
' pictures first. IsModified is left False by both constructors, and no setter here changes it.
' The FTP password is stored only in encrypted form, and a plain-text property encrypts or
' decrypts it on each access.
Imports System.Xml.Serialization

''' <summary>
''' NonSerialized on IsModified applies only to formatters that honour Serializable; XmlSerializer
''' reads neither attribute and relies on XmlIgnore instead, as used on FtpPassword.
''' </summary>
<Serializable()> _
Public Class GalleryProject

  ' Constantly track whether or not the project has changed
  <NonSerialized()> Public IsModified As Boolean

  ' Create a new gallery project
  Public Sub New()
    ' Field initializers have already run by this point, so only the two folder settings need
    ' computing here.
    Dim pics As String = Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures)
    SourcePath = pics
    ' For example, a Pictures folder of C:\Pics gives the output path C:\Pics\My Web Galleries.
    OutputPath = System.IO.Path.Combine(pics, "My Web Galleries")
    ' After we've defined everything, reset the IsModified property back to False.
    IsModified = False
  End Sub

  ' Copy an existing project
  Public Sub New(ByRef Copy As GalleryProject)
    SourcePath = Copy.SourcePath
    ' Only the array reference is copied, so both projects share the same GalleryPictureInfo
    ' objects: editing a picture through one project shows in the other, while assigning a new
    ' array to either Pictures property does not.
    Pictures = Copy.Pictures
    ' The project Filename is carried over here even though Equals does not compare it.
    Filename = Copy.Filename
    ' General settings
    Name = Copy.Name
    Pathname = Copy.Pathname
    Description = Copy.Description
    ' Thumbnail settings
    NumColumns = Copy.NumColumns
    ThumbnailSize = Copy.ThumbnailSize
    ' Image quality
    ImageQuality = Copy.ImageQuality
    Sharpen = Copy.Sharpen
    Brighten = Copy.Brighten
    FancyBorders = Copy.FancyBorders
    ' Image View scren
    ReturnURL = Copy.ReturnURL
    ReturnText = Copy.ReturnText
    ' Look and feel
    StyleSheet = Copy.StyleSheet
    IndexText = Copy.IndexText
    NextText = Copy.NextText
    PreviousText = Copy.PreviousText
    ViewIndex = Copy.ViewIndex
    BackColor = Copy.BackColor
    ForeColor = Copy.ForeColor
    FontName = Copy.FontName
    ' Output settings
    NavButtons = Copy.NavButtons
    OutputPath = Copy.OutputPath
    ToLowercase = Copy.ToLowercase
    HideExtensions = Copy.HideExtensions
    SendToDisk = Copy.SendToDisk
    ' FTP settings
    SendToFtp = Copy.SendToFtp
    FtpHost = Copy.FtpHost
    FtpRemotePath = Copy.FtpRemotePath
    FtpUser = Copy.FtpUser
    ' This reads Copy's password through the decrypting getter and writes it through the
    ' encrypting setter, so this instance stores its own freshly encrypted text rather than Copy's
    ' stored string; an empty password stays empty.
    FtpPassword = Copy.FtpPassword
    ' Print settings
    NumPrintColumns = Copy.NumPrintColumns
    PrintOrientation = Copy.PrintOrientation
    PrintSharpen = Copy.PrintSharpen
    PrintBrighten = Copy.PrintBrighten
    PrintCaptions = Copy.PrintCaptions
    PrintDetails = Copy.PrintDetails
    PrintPreview = Copy.PrintPreview
    PrintFontName = Copy.PrintFontName
    ' Image size
    ImageSize = Copy.ImageSize
    ' Output format and slideshow link
    OutputFormat = Copy.OutputFormat
    Slideshow = Copy.Slideshow
    ' After we've defined everything, reset the IsModified property back to False.
    IsModified = False
  End Sub

  ' Check whether or not a given project is identical to this one
  Public Function Equals(ByVal CompareObj As Object) As Boolean
    ' Exit Function below returns the implicit function result, which keeps its default of False;
    ' TestEqual becomes True only after every check has passed.
    Dim TestEqual As Boolean = False
    ' Any object that is not a GalleryProject, including Nothing, compares as not equal.
    If TypeOf CompareObj Is GalleryProject Then
      Dim PicIndex As Integer
      Dim CompareWith As GalleryProject = CType(CompareObj, GalleryProject)
      ' First, make sure we have the same number of pictures.
      If PictureCount(Pictures) = PictureCount(CompareWith.Pictures) Then
        ' Then check the contents of the pictures
        For PicIndex = 0 To PictureCount(Pictures) - 1
          ' Pictures are compared by position, so the same files in a different order make the
          ' projects unequal, and Modified takes no part. When both counts are 0 the loop does not
          ' run, so a Nothing list and an empty array compare as equal.
          If Pictures(PicIndex).Filename <> CompareWith.Pictures(PicIndex).Filename Then Exit Function
          If Pictures(PicIndex).TargetFilename <> CompareWith.Pictures(PicIndex).TargetFilename Then Exit Function
          If Pictures(PicIndex).Rotation <> CompareWith.Pictures(PicIndex).Rotation Then Exit Function
          If Pictures(PicIndex).Comment <> CompareWith.Pictures(PicIndex).Comment Then Exit Function
        Next
        ' If the pictures are identical, now check the project itself.
        With CompareWith
          ' Every setting except the project Filename and IsModified is checked. FtpPassword is
          ' compared in decrypted form through its getter, and in Visual Basic a Nothing string
          ' compares equal to "".
          If SourcePath <> .SourcePath Then Exit Function
          If Name <> .Name Then Exit Function
          If Pathname <> .Pathname Then Exit Function
          If Description <> .Description Then Exit Function
          If NumColumns <> .NumColumns Then Exit Function
          If ThumbnailSize <> .ThumbnailSize Then Exit Function
          If ImageQuality <> .ImageQuality Then Exit Function
          If Sharpen <> .Sharpen Then Exit Function
          If Brighten <> .Brighten Then Exit Function
          If FancyBorders <> .FancyBorders Then Exit Function
          If ReturnURL <> .ReturnURL Then Exit Function
          If ReturnText <> .ReturnText Then Exit Function
          If StyleSheet <> .StyleSheet Then Exit Function
          If IndexText <> .IndexText Then Exit Function
          If NextText <> .NextText Then Exit Function
          If PreviousText <> .PreviousText Then Exit Function
          If ViewIndex <> .ViewIndex Then Exit Function
          If BackColor <> .BackColor Then Exit Function
          If ForeColor <> .ForeColor Then Exit Function
          If FontName <> .FontName Then Exit Function
          If NavButtons <> .NavButtons Then Exit Function
          If OutputPath <> .OutputPath Then Exit Function
          If ToLowercase <> .ToLowercase Then Exit Function
          If HideExtensions <> .HideExtensions Then Exit Function
          If SendToDisk <> .SendToDisk Then Exit Function
          If SendToFtp <> .SendToFtp Then Exit Function
          If FtpHost <> .FtpHost Then Exit Function
          If FtpRemotePath <> .FtpRemotePath Then Exit Function
          If FtpUser <> .FtpUser Then Exit Function
          If FtpPassword <> .FtpPassword Then Exit Function
          If NumPrintColumns <> .NumPrintColumns Then Exit Function
          If PrintOrientation <> .PrintOrientation Then Exit Function
          If PrintSharpen <> .PrintSharpen Then Exit Function
          If PrintBrighten <> .PrintBrighten Then Exit Function
          If PrintCaptions <> .PrintCaptions Then Exit Function
          If PrintDetails <> .PrintDetails Then Exit Function
          If PrintPreview <> .PrintPreview Then Exit Function
          If PrintFontName <> .PrintFontName Then Exit Function
          If ImageSize <> .ImageSize Then Exit Function
          If OutputFormat <> .OutputFormat Then Exit Function
          If Slideshow <> .Slideshow Then Exit Function
        End With
        ' This line is reached only when no check above has exited early.
        TestEqual = True
      End If
    End If
    Return TestEqual
  End Function

  ' A project that has no picture list yet counts as one with no pictures.
  Private Shared Function PictureCount(ByVal List() As GalleryPictureInfo) As Integer
    If List Is Nothing Then Return 0
    Return List.Length
  End Function

  '******************************************************************************
  '* Simple properties
  '******************************************************************************
  ' Filename(if any) that we're editing, or null
  Private pFilename As String = Nothing
  ''' <summary>
  ''' This stays Nothing until the project is tied to a file.
  ''' </summary>
  Public Property Filename() As String
    Get
      Return pFilename
    End Get
    Set(ByVal Value As String)
      pFilename = Value
    End Set
  End Property

  '******************************************************************************
  '* General settings
  '******************************************************************************
  ' Set the gallery title
  Private pName As String = "My Pictures"
  Public Property Name() As String
    Get
      Return pName
    End Get
    Set(ByVal Value As String)
      pName = Value
    End Set
  End Property

  ' Specify the path for the gallery
  Private pPathname As String = "mypictures"
  Public Property Pathname() As String
    Get
      Return pPathname
    End Get
    Set(ByVal Value As String)
      pPathname = Value
    End Set
  End Property

  ' Set the gallery main description
  Private pDescription As String = ""
  Public Property Description() As String
    Get
      Return pDescription
    End Get
    Set(ByVal Value As String)
      pDescription = Value
    End Set
  End Property

  ' Column setting
  Private pNumColumns As Integer = 4
  ''' <summary>
  ''' Like every setter in this class, this one stores the value exactly as given, with no range
  ''' check, and leaves IsModified untouched, so tracking changes is up to the callers.
  ''' </summary>
  Public Property NumColumns() As Integer
    Get
      Return pNumColumns
    End Get
    Set(ByVal Value As Integer)
      pNumColumns = Value
    End Set
  End Property

  ' Thumbnail size
  Private pThumbnailSize As Integer = 1
  Public Property ThumbnailSize() As Integer
    Get
      Return pThumbnailSize
    End Get
    Set(ByVal Value As Integer)
      pThumbnailSize = Value
    End Set
  End Property

  ' Determine the image quality
  Private pImageQuality As Integer = 0
  ''' <summary>
  ''' ImageQuality, OutputFormat, ThumbnailSize and PrintOrientation are stored as bare integers
  ''' rather than enumerations, so their meaning depends entirely on the code that reads them.
  ''' </summary>
  Public Property ImageQuality() As Integer
    Get
      Return pImageQuality
    End Get
    Set(ByVal Value As Integer)
      pImageQuality = Value
    End Set
  End Property

  ' Sharpen images
  Private pSharpen As Boolean = True
  Public Property Sharpen() As Boolean
    Get
      Return pSharpen
    End Get
    Set(ByVal Value As Boolean)
      pSharpen = Value
    End Set
  End Property

  ' Brighten images
  Private pBrighten As Boolean = False
  Public Property Brighten() As Boolean
    Get
      Return pBrighten
    End Get
    Set(ByVal Value As Boolean)
      pBrighten = Value
    End Set
  End Property

  ' Jazzy javascript borders
  Private pFancyBorders As Boolean = True
  Public Property FancyBorders() As Boolean
    Get
      Return pFancyBorders
    End Get
    Set(ByVal Value As Boolean)
      pFancyBorders = Value
    End Set
  End Property

  ' Image size
  Private pImageSize As Integer = 640
  Public Property ImageSize() As Integer
    Get
      Return pImageSize
    End Get
    Set(ByVal Value As Integer)
      pImageSize = Value
    End Set
  End Property

  ' Output format
  Private pOutputFormat As Integer = 0
  Public Property OutputFormat() As Integer
    Get
      Return pOutputFormat
    End Get
    Set(ByVal Value As Integer)
      pOutputFormat = Value
    End Set
  End Property

  ' Specify stylesheet for gallery output
  Private pStyleSheet As String = ""
  Public Property StyleSheet() As String
    Get
      Return pStyleSheet
    End Get
    Set(ByVal Value As String)
      pStyleSheet = Value
    End Set
  End Property

  ' Menu
  Private pReturnURL As String = ""
  Public Property ReturnURL() As String
    Get
      Return pReturnURL
    End Get
    Set(ByVal Value As String)
      pReturnURL = Value
    End Set
  End Property

  ' Adjust menu text to user input
  Private pReturnText As String = "Home"
  Public Property ReturnText() As String
    Get
      Return pReturnText
    End Get
    Set(ByVal Value As String)
      pReturnText = Value
    End Set
  End Property

  ' Adjust text on the index button
  Private pIndexText As String = "Gallery"
  Public Property IndexText() As String
    Get
      Return pIndexText
    End Get
    Set(ByVal Value As String)
      pIndexText = Value
    End Set
  End Property

  ' Adjust the next button text
  Private pNextText As String = "Next"
  Public Property NextText() As String
    Get
      Return pNextText
    End Get
    Set(ByVal Value As String)
      pNextText = Value
    End Set
  End Property

  ' Adjust the previous button
  Private pPreviousText As String = "Previous"
  Public Property PreviousText() As String
    Get
      Return pPreviousText
    End Get
    Set(ByVal Value As String)
      pPreviousText = Value
    End Set
  End Property

  ' Show the index HTML
  Private pViewIndex As Boolean = True
  Public Property ViewIndex() As Boolean
    Get
      Return pViewIndex
    End Get
    Set(ByVal Value As Boolean)
      pViewIndex = Value
    End Set
  End Property

  ' Adjust the background colour of the gallery
  Private pBackColor As Integer = &HFFFFFF
  ''' <summary>
  ''' &amp;HFFFFFF has every colour byte at full value, which gives white whatever the byte order.
  ''' </summary>
  Public Property BackColor() As Integer
    Get
      Return pBackColor
    End Get
    Set(ByVal Value As Integer)
      pBackColor = Value
    End Set
  End Property

  ' Adjust the foreground colour of the gallery
  Private pForeColor As Integer = 0
  ''' <summary>
  ''' A value of 0 has every colour byte at zero, which gives black.
  ''' </summary>
  Public Property ForeColor() As Integer
    Get
      Return pForeColor
    End Get
    Set(ByVal Value As Integer)
      pForeColor = Value
    End Set
  End Property

  ' Adjust the font of the gallery
  Private pFontName As String = "Verdana"
  Public Property FontName() As String
    Get
      Return pFontName
    End Get
    Set(ByVal Value As String)
      pFontName = Value
    End Set
  End Property

  ' Display 'next' and 'previous' buttons
  Private pNavButtons As Boolean = True
  Public Property NavButtons() As Boolean
    Get
      Return pNavButtons
    End Get
    Set(ByVal Value As Boolean)
      pNavButtons = Value
    End Set
  End Property

  ' Display a 'view slideshow' link
  Private pSlideshow As Boolean = True
  Public Property Slideshow() As Boolean
    Get
      Return pSlideshow
    End Get
    Set(ByVal Value As Boolean)
      pSlideshow = Value
    End Set
  End Property

  '******************************************************************************
  '* Save, send, upload
  '******************************************************************************
  ' Set the save path for the gallery output
  Private pOutputPath As String
  ''' <summary>
  ''' This property has no initializer: the parameterless constructor points it under the Pictures
  ''' folder, and the copy constructor takes it from the source project.
  ''' </summary>
  Public Property OutputPath() As String
    Get
      Return pOutputPath
    End Get
    Set(ByVal Value As String)
      pOutputPath = Value
    End Set
  End Property

  ' Save the project to disk
  Private pSendToDisk As Boolean = True
  ''' <summary>
  ''' SendToDisk and SendToFtp are independent flags, so both, either or neither can be set; the
  ''' defaults select disk output only.
  ''' </summary>
  Public Property SendToDisk() As Boolean
    Get
      Return pSendToDisk
    End Get
    Set(ByVal Value As Boolean)
      pSendToDisk = Value
    End Set
  End Property

  '******************************************************************************
  '* FTP options
  '******************************************************************************
  Private pSendToFtp As Boolean = False
  Public Property SendToFtp() As Boolean
    Get
      Return pSendToFtp
    End Get
    Set(ByVal Value As Boolean)
      pSendToFtp = Value
    End Set
  End Property

  Private pFtpHost As String = ""
  Public Property FtpHost() As String
    Get
      Return pFtpHost
    End Get
    Set(ByVal Value As String)
      pFtpHost = Value
    End Set
  End Property

  ''' <summary>
  ''' The default "/" names the root of the remote path.
  ''' </summary>
  Private pFtpRemotePath As String = "/"
  Public Property FtpRemotePath() As String
    Get
      Return pFtpRemotePath
    End Get
    Set(ByVal Value As String)
      pFtpRemotePath = Value
    End Set
  End Property

  Private pFtpUser As String = ""
  Public Property FtpUser() As String
    Get
      Return pFtpUser
    End Get
    Set(ByVal Value As String)
      pFtpUser = Value
    End Set
  End Property

  ''' <summary>
  ''' XmlIgnore keeps the decrypted password out of XML output, which leaves FtpPasswordEncrypted, a
  ''' public read/write property without that attribute, as the form XmlSerializer writes.
  ''' </summary>
  <XmlIgnore()> _
  Public Property FtpPassword() As String
    Get
      ' In Visual Basic a Nothing string already equals "", so either test matches both cases; a
      ' stored empty value therefore reads back as Nothing rather than as an empty string.
      If pFtpPassword = "" Or pFtpPassword Is Nothing Then Return Nothing
      ' The getter decrypts with the same fixed key string that the setter uses to encrypt, so
      ' changing that string on only one side would leave stored passwords unreadable.
      Return JALVETOR.Mystique.Encryption.DecryptText(pFtpPassword, "Gallery7Project")
    End Get
    ' Perform an encrypted store whenever the user uses this property
    Set(ByVal Value As String)
      ' Empty or Nothing input is stored as "" without encryption, and the getter turns that back
      ' into Nothing.
      If Value = "" Or Value Is Nothing Then
        pFtpPassword = ""
      Else
        pFtpPassword = JALVETOR.Mystique.Encryption.EncryptText(Value, "Gallery7Project")
      End If
    End Set
  End Property

  ''' <summary>
  ''' This field holds only ciphertext or "", and both password properties share it. Assigning
  ''' FtpPasswordEncrypted skips encryption, so it must be given text that EncryptText produced with
  ''' the same key.
  ''' </summary>
  Private pFtpPassword As String
  Public Property FtpPasswordEncrypted() As String
    Get
      Return pFtpPassword
    End Get
    Set(ByVal Value As String)
      pFtpPassword = Value
    End Set
  End Property

  ' Make all the files lowercase
  Private pToLowercase As Boolean = True
  Public Property ToLowercase() As Boolean
    Get
      Return pToLowercase
    End Get
    Set(ByVal Value As Boolean)
      pToLowercase = Value
    End Set
  End Property

  '******************************************************************************
  '* SEO
  '******************************************************************************

  Private pHideExtensions As Boolean = True
  Public Property HideExtensions() As Boolean
    Get
      Return pHideExtensions
    End Get
    Set(ByVal Value As Boolean)
      pHideExtensions = Value
    End Set
  End Property


  '******************************************************************************
  '* Print settings
  '******************************************************************************
  Private pNumPrintColumns As Integer = 3
  Public Property NumPrintColumns() As Integer
    Get
      Return pNumPrintColumns
    End Get
    Set(ByVal Value As Integer)
      pNumPrintColumns = Value
    End Set
  End Property

  Private pPrintOrientation As Integer = 0
  Public Property PrintOrientation() As Integer
    Get
      Return pPrintOrientation
    End Get
    Set(ByVal Value As Integer)
      pPrintOrientation = Value
    End Set
  End Property

  Private pPrintSharpen As Boolean = False
  Public Property PrintSharpen() As Boolean
    Get
      Return pPrintSharpen
    End Get
    Set(ByVal Value As Boolean)
      pPrintSharpen = Value
    End Set
  End Property

  Private pPrintBrighten As Boolean = True
  Public Property PrintBrighten() As Boolean
    Get
      Return pPrintBrighten
    End Get
    Set(ByVal Value As Boolean)
      pPrintBrighten = Value
    End Set
  End Property

  Private pPrintCaptions As Boolean = True
  Public Property PrintCaptions() As Boolean
    Get
      Return pPrintCaptions
    End Get
    Set(ByVal Value As Boolean)
      pPrintCaptions = Value
    End Set
  End Property

  Private pPrintDetails As Boolean = False
  Public Property PrintDetails() As Boolean
    Get
      Return pPrintDetails
    End Get
    Set(ByVal Value As Boolean)
      pPrintDetails = Value
    End Set
  End Property

  Private pPrintPreview As Boolean = True
  Public Property PrintPreview() As Boolean
    Get
      Return pPrintPreview
    End Get
    Set(ByVal Value As Boolean)
      pPrintPreview = Value
    End Set
  End Property

  Private pPrintFontName As String = "Times New Roman"
  Public Property PrintFontName() As String
    Get
      Return pPrintFontName
    End Get
    Set(ByVal Value As String)
      pPrintFontName = Value
    End Set
  End Property

  '******************************************************************************
  '* Project Contents
  '******************************************************************************
  Private pPictures As GalleryPictureInfo()
  ''' <summary>
  ''' The array may be Nothing when a project has no pictures, and Equals treats that the same as an
  ''' empty array. The getter hands back the stored array itself, so changing its elements changes
  ''' the project directly.
  ''' </summary>
  Public Property Pictures() As GalleryPictureInfo()
    Get
      Return pPictures
    End Get
    Set(ByVal Value As GalleryPictureInfo())
      pPictures = Value
    End Set
  End Property

  ''' <summary>
  ''' This starts as Nothing, but the parameterless constructor replaces it with the Pictures
  ''' folder.
  ''' </summary>
  Private pSourcePath As String = Nothing
  Public Property SourcePath() As String
    Get
      Return pSourcePath
    End Get
    Set(ByVal Value As String)
      pSourcePath = Value
    End Set
  End Property

End Class
