''' <summary>
''' Opens the main form through Ui.Spust, which runs it on its own thread in a fresh work folder.
''' The tests check that showing the form creates the six working subfolders there and a six-column
''' grid. They also check that clicking the button without settings shows one error box and leaves
''' the form open.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Start_CreatesFoldersAndShowsGrid()
        Ui.Spust(Sub(slozka)
                     Dim okno = ScanMajetek.My.MyProject.Forms.Hlavni
                     okno.Show()
                     For Each d In {"log", "xml", "xml/response", "data", "import", "import/archiv"}
                         Assert.True(Directory.Exists(Path.Combine(slozka, d)), d)
                     Next
                     Assert.Equal(6, okno.GVData.Columns.Count)
                     Assert.Equal("Číslo majetku", okno.GVData.Columns(2).HeaderText)
                     okno.Close()
                 End Sub)
    End Sub

    <Fact>
    Public Sub BezNastaveni_TlacitkoHlasiChybejiciParametry()
        Ui.Spust(Sub(slozka)
                     Dim okno = ScanMajetek.My.MyProject.Forms.Hlavni
                     okno.Show()
                     okno.BZasPoh.PerformClick()
                     ' Single also fails unless exactly one box was shown. Ui answers the box with
                     ' OK and records it as "caption: text", so a caption before the colon still
                     ' passes StartsWith.
                     Assert.StartsWith("Chyba: Nenastaveny tyto parametry:", Ui.Zpravy.Single())
                     Assert.True(okno.Visible)
                 End Sub)
    End Sub
End Class
