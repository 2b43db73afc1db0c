''' <summary>Device templates (name, path, mode) in data\nast_imp.txt, through the main window.</summary>
Public Class SablonyTests

    ''' <summary>
    ''' Reads the template file as raw lines, so the assertions compare whole semicolon-joined
    ''' records; File.ReadAllLines throws when the file is missing, which is why
    ''' Sablona_BezNazvuSeNeulozi checks File.Exists instead.
    ''' </summary>
    Private Shared Function Soubor(slozka As String) As String()
        Return File.ReadAllLines(Path.Combine(slozka, "data", "nast_imp.txt"))
    End Function

    <Fact>
    Public Sub Sablona_UlozitVybratPrejmenovatSmazat()
        Ui.Spust(Sub(slozka)
                     Dim okno = SouboryTests.Otevri(slozka)
                     okno.RBDropBox.Checked = True
                     okno.TBDBPath.Text = "D:\Dropbox"
                     okno.LPathSReader.Text = "D:\Dropbox\Apps\SMajetek"
                     okno.CBSablona.Text = "Sklad"
                     okno.BSave.PerformClick()
                     ' Switching to RBZar before the second save swaps the two Boolean fields in
                     ' its record, and the last field still carries D:\Dropbox because TBDBPath is
                     ' not changed.
                     okno.RBZar.Checked = True
                     okno.LPathSReader.Text = "E:\SMajetek"
                     okno.CBSablona.Text = "Ctecka"
                     okno.BSave.PerformClick()
                     ' Sklad was saved with RBDropBox checked and RBZar not, giving "False;True",
                     ' while Ctecka gives "True;False"; both records start with "zarizeni" and
                     ' have an empty fourth field.
                     Assert.Equal({"zarizeni;Sklad;D:\Dropbox\Apps\SMajetek;;False;True;D:\Dropbox", "zarizeni;Ctecka;E:\SMajetek;;True;False;D:\Dropbox"}, Soubor(slozka))
                     Assert.Equal({"Sklad", "Ctecka"}, okno.CBSablona.Items.Cast(Of String))

                     ' Selecting the first item is expected to load Sklad back into the radio
                     ' buttons and the path label.
                     okno.CBSablona.SelectedIndex = 0
                     Assert.True(okno.RBDropBox.Checked)
                     Assert.Equal("D:\Dropbox\Apps\SMajetek", okno.LPathSReader.Text)

                     Ui.NaDialog = Sub(f)
                                       Dim dlg = TryCast(f, ZALNOVIA.SablRename)
                                       ' The early return ignores every other form, and it stops a
                                       ' second pass over the same dialog from queuing another OK
                                       ' click once the name is already set.
                                       If dlg Is Nothing OrElse dlg.TBNewName.Text = "Sklad 2" Then Return
                                       dlg.TBNewName.Text = "Sklad 2"
                                       ' Clicked after this tick, so the dialog's message box gets answered.
                                       dlg.BeginInvoke(New MethodInvoker(AddressOf dlg.BOk.PerformClick))
                                   End Sub
                     okno.BRenameSabl.PerformClick()
                     Assert.Equal("zarizeni;Sklad 2;D:\Dropbox\Apps\SMajetek;;False;True;D:\Dropbox", Soubor(slozka)(0))
                     Assert.Equal("Sklad 2", okno.CBSablona.Text)
                     ' The main window must be enabled again after the rename dialog closes.
                     Assert.True(okno.Enabled)

                     ' With Yes queued, the delete is expected to remove the selected Sklad 2,
                     ' leaving Ctecka alone in the file and in the combo, with nothing selected.
                     Ui.Odpovedi.Enqueue(DialogResult.Yes)
                     okno.BDelSabl.PerformClick()
                     Assert.Equal({"zarizeni;Ctecka;E:\SMajetek;;True;False;D:\Dropbox"}, Soubor(slozka))
                     Assert.Equal({"Ctecka"}, okno.CBSablona.Items.Cast(Of String))
                     Assert.Equal("", okno.CBSablona.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Sablona_PrejmenovaniNaJmenoJineSablonyOdmitne()
        Ui.Spust(Sub(slozka)
                     Dim okno = SouboryTests.Otevri(slozka)
                     For Each nazev In {"Sklad", "Ctecka"}
                         okno.CBSablona.Text = nazev
                         okno.BSave.PerformClick()
                     Next
                     okno.CBSablona.SelectedIndex = 0
                     ' The file is captured before the rename so that the assertions can show the
                     ' rejected rename leaves it unchanged, line for line.
                     Dim pred = Soubor(slozka)
                     ' Cleared so the assertion below sees only messages raised from here on.
                     Ui.Zpravy.Clear()
                     Ui.NaDialog = Sub(f)
                                       Dim dlg = TryCast(f, ZALNOVIA.SablRename)
                                       If dlg Is Nothing OrElse dlg.TBNewName.Text = "Ctecka" Then Return
                                       dlg.TBNewName.Text = "Ctecka"
                                       dlg.BeginInvoke(New MethodInvoker(AddressOf dlg.BOk.PerformClick))
                                   End Sub
                     okno.BRenameSabl.PerformClick()
                     Assert.Equal({"Chyba: Šablona s tímto názvem již existuje, nelze ji uložit."}, Ui.Zpravy)
                     Assert.Equal(pred, Soubor(slozka))
                     Assert.True(okno.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Sablona_BezNazvuSeNeulozi()
        Ui.Spust(Sub(slozka)
                     Dim okno = SouboryTests.Otevri(slozka)
                     ' An empty name is rejected before anything is written, so the template file
                     ' is never created.
                     okno.CBSablona.Text = ""
                     okno.BSave.PerformClick()
                     Assert.Equal({"Chyba: Není zadán název zařízení - nelze uložit."}, Ui.Zpravy)
                     Assert.False(File.Exists(Path.Combine(slozka, "data", "nast_imp.txt")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Sablona_ExistujiciPrepsatJenPoSouhlasu()
        Ui.Spust(Sub(slozka)
                     Dim okno = SouboryTests.Otevri(slozka)
                     ' The first save creates the only record for Sklad, and the later saves reuse
                     ' that name, so Single also checks that an existing template is replaced in
                     ' place rather than appended.
                     okno.CBSablona.Text = "Sklad"
                     okno.LPathSReader.Text = "E:\A"
                     okno.BSave.PerformClick()
                     okno.LPathSReader.Text = "E:\B"
                     ' With No queued, the second save must keep E:\A; the third save, with Yes
                     ' queued, stores E:\B.
                     Ui.Odpovedi.Enqueue(DialogResult.No)
                     okno.BSave.PerformClick()
                     Assert.Contains("E:\A", Soubor(slozka).Single())
                     Ui.Odpovedi.Enqueue(DialogResult.Yes)
                     okno.BSave.PerformClick()
                     Assert.Contains("E:\B", Soubor(slozka).Single())
                 End Sub)
    End Sub
End Class
