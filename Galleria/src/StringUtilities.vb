''' <summary>
''' Shared helpers that normalise file names: when the project's ToLowercase flag is set, a name is
''' lowercased and every space is removed.
''' </summary>
Public Class StringUtilities

    Private Sub New()

    End Sub

    Public Shared Function RemoveSpaces(ByVal Str As String) As String
        Dim Idx As Integer

        Idx = Str.IndexOf(" ")

        ' Each pass removes the first space and then searches again, so "a b c" becomes "ab c" and
        ' then "abc"; tabs stay.
        Do While (Idx >= 0)
            Str = Str.Remove(Idx, 1)
            Idx = Str.IndexOf(" ")
        Loop

        RemoveSpaces = Str
    End Function

    Public Shared Function FixFilename(ByVal Filename As String, ByRef Project As GalleryProject) As String
        If (Project.ToLowercase = True) Then
            Filename = RemoveSpaces(Filename.ToLower())
        End If

        FixFilename = Filename
    End Function

End Class
