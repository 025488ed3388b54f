Imports Microsoft.Win32
Imports JALVETOR.Indolence
Imports JALVETOR.Dispensation

Public Class GalleryTests

    <Fact>
    Public Sub FirstStartShowsTheLicenceOnceAndStartsTheTrial()
        FirstStart()
        Dim Declined As Boolean = False
        Answer(Of EulaDialog)(Sub(d)
                                  Declined = True
                                  Click(d, "buttonDecline")
                              End Sub)
        Dim g As New Gallery
        g.Show()
        Pump()
        Assert.True(Declined)
        Assert.False(g.Visible)

        g = StartGalleria()
        Assert.True(g.Visible)
        Assert.True(AppSettings.Current.GetBool("ShownEULA", False))
        Assert.Equal(Application.ProductName & " " & AppSettings.Current.Version & " - My Pictures", g.Text)
        Dim About As String = Nothing
        Answer(Of AboutDialog)(Sub(d)
                                   About = d.Registration
                                   d.Close()
                               End Sub)
        g.mnuHelpAbout.PerformClick()
        Assert.Contains("There are 30 days remaining in the trial period.", About)
        g.Location = New Point(40, 30)
        g.ClientSize = New Size(900, 600)
        g.Close()

        Dim Shown As Boolean = False
        Answer(Of EulaDialog)(Sub(d)
                                  Shown = True
                                  d.Close()
                              End Sub)
        g = New Gallery
        g.Show()
        Pump()
        Assert.False(Shown)
        Assert.Equal(New Point(40, 30), g.Location)
        Assert.Equal(New Size(900, 600), g.ClientSize)
        g.Close()
    End Sub
End Class
