' Holds one gallery picture's source path, output file name, caption, rotation and modified date
' as plain values with no checks. GalleryProject keeps these in its Pictures array and compares
' all but the date when testing two projects for equality.
Imports System.IO
Imports System.Xml.Serialization

Public Class GalleryPictureInfo

  Public Sub New()
    Filename = ""
    TargetFilename = ""
    Comment = ""
    Rotation = 0
  End Sub

  Public Sub New(ByVal Filename_ As String)
    Filename = Filename_
    ' The output name defaults to the source's bare file name, e.g. C:\Photos\beach.jpg gives
    ' beach.jpg; neither constructor sets Modified.
    TargetFilename = Path.GetFileName(Filename)
    Comment = ""
    Rotation = 0
  End Sub

  Private pFilename As String
  Public Property Filename() As String
    Get
      Return pFilename
    End Get
    Set(ByVal Value As String)
      pFilename = Value
    End Set
  End Property

  Private pModified As Date
  Public Property Modified() As Date
    Get
      Return pModified
    End Get
    Set(ByVal Value As Date)
      pModified = Value
    End Set
  End Property

  Private pTargetFilename As String
  Public Property TargetFilename() As String
    Get
      Return pTargetFilename
    End Get
    Set(ByVal Value As String)
      pTargetFilename = Value
    End Set
  End Property

  Private pComment As String
  Public Property Comment() As String
    Get
      Return pComment
    End Get
    Set(ByVal Value As String)
      pComment = Value
    End Set
  End Property

  Private pRotation As Integer
  Public Property Rotation() As Integer
    Get
      Return pRotation
    End Get
    Set(ByVal Value As Integer)
      pRotation = Value
    End Set
  End Property

  Public Overrides Function ToString() As String
    ' Lists and other controls that display this object show its full source path.
    Return Filename
  End Function
End Class
