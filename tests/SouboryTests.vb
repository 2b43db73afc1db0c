Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Moving files between the program and the scanner's folder (Dropbox, or a device that is a folder
''' here), through the main window's buttons.
''' </summary>
Public Class SouboryTests

    ''' <summary>Opens the main window with saved settings (path, .mdb database, user) as a user has them.</summary>
    Friend Shared Function Otevri(slozka As String) As ScanMajetek.Hlavni
        ' The settings name x.mdb, which is not created here, so tests that go on to sending
        ' expect "Nenalezen soubor s daty"; each call rewrites nastav.txt and nastav.ini, while
        ' nastav.csv is left as it is.
        File.WriteAllText(Path.Combine(slozka, "nastav.txt"), "C:\Pohoda;;x.mdb;;uziv;False;False")
        File.WriteAllText(Path.Combine(slozka, "nastav.ini"), "")
        ' My.Forms hands back the default instance and creates a new one once the previous one has
        ' been disposed, so a call after the window has been closed and disposed gets a window
        ' that loads the settings again.
        Dim okno = ScanMajetek.My.MyProject.Forms.Hlavni
        ' Show returns at once, unlike ShowDialog, so the test drives the window itself.
        okno.Show()
        Return okno
    End Function

    ''' <summary>Answers a folder dialog by picking the folder and OK.</summary>
    Private Shared Function Vyber(cesta As String) As Action(Of Form)
        Return Sub(f)
                   ' A FolderBrowserDialog is not a Form, so the handler reads the non-public
                   ' instance field "owner" of the form it is given; when that field is absent, ?.
                   ' yields Nothing, TryCast gives Nothing and the form is left alone.
                   Dim dlg = TryCast(f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f), FolderBrowserDialog)
                   If dlg Is Nothing Then Return
                   ' The path is set before DialogResult, because setting DialogResult on a modal
                   ' form closes it.
                   dlg.SelectedPath = cesta
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    ''' <summary>Picks the file of that name in ViewFile and presses OK.</summary>
    Private Shared Function VyberSoubor(jmeno As String) As Action(Of Form)
        Return Sub(f)
                   Dim vf = TryCast(f, ScanMajetek.ViewFile)
                   If vf Is Nothing Then Return
                   ' Column 3 carries the file name; First throws when no row matches, which fails
                   ' the test instead of picking a wrong file.
                   vf.LVFile.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(3).Text = jmeno).Selected = True
                   vf.BOk.PerformClick()
               End Sub
    End Function

    ''' <summary>Chooses &lt;slozka&gt;/Dropbox in the Dropbox mode; gives its SMajetek\data folder.</summary>
    Private Shared Function DropBox(okno As ScanMajetek.Hlavni, slozka As String) As String
        Dim db = Path.Combine(slozka, "Dropbox")
        ' The data folder is created before the choice, and the chosen folder is Dropbox itself;
        ' the label is expected to read Dropbox\Apps\SMajetek.
        Directory.CreateDirectory(Path.Combine(db, "Apps", "SMajetek", "data"))
        okno.RBDropBox.Checked = True
        Ui.NaDialog = Vyber(db)
        okno.BPathSReader.PerformClick()
        Return Path.Combine(db, "Apps", "SMajetek", "data")
    End Function

    ''' <summary>Chooses the device &lt;slozka&gt;/zarizeni/SMajetek (a folder here) and gives it.</summary>
    Private Shared Function Zarizeni(okno As ScanMajetek.Hlavni, slozka As String) As String
        Dim zar = Path.Combine(slozka, "zarizeni", "SMajetek")
        ' Here the device root itself is chosen; its data folder is left to the callers.
        Directory.CreateDirectory(zar)
        okno.RBZar.Checked = True
        Ui.NaDialog = Vyber(zar)
        okno.BPathSReader.PerformClick()
        Return zar
    End Function

    Private Shared Function Hlaseni(text As String) As Boolean
        ' Matches by substring, so callers pass a fragment such as "Dokončeno.".
        Return Ui.Zpravy.ToList().Any(Function(z) z.Contains(text))
    End Function

    <Fact>
    Public Sub Cesta_DropBoxVybranaAKontrolovana()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     DropBox(okno, slozka)
                     Assert.Equal(Path.Combine(slozka, "Dropbox") & "\Apps\SMajetek", okno.LPathSReader.Text)
                     Assert.Empty(Ui.Zpravy)
                     okno.TBDBPath.Text = Path.Combine(slozka, "Jinde")
                     ' OnLeave is protected, so reflection raises Leave on the path box without
                     ' moving focus; "Jinde" is never created, and the single expected message
                     ' mentions DropBox while the display label still follows the new path.
                     GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(okno.TBDBPath, {EventArgs.Empty})
                     Assert.Contains("DropBox", Ui.Zpravy.Single())
                     Assert.Equal(Path.Combine(slozka, "Jinde") & "\Apps\SMajetek", okno.LPathSreaderNice.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Cesta_ZarizeniVybraneVeSlozce()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zar = Zarizeni(okno, slozka)
                     ' The label is compared in backslash form.
                     Assert.Equal(zar.Replace("/", "\"), okno.LPathSReader.Text)
                     Assert.EndsWith("zarizeni\SMajetek", okno.LPathSreaderNice.Text)
                     ' A cancelled dialog keeps the path.
                     Ui.NaDialog = Sub(f) f.DialogResult = DialogResult.Cancel
                     okno.BPathSReader.PerformClick()
                     Assert.Equal(zar.Replace("/", "\"), okno.LPathSReader.Text)
                     Assert.Empty(Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub OdeslaniMajetku_DoDropBoxu()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim cil = DropBox(okno, slozka)
                     File.WriteAllText(Path.Combine(slozka, "data", "dm.csv"), "1;a")
                     File.WriteAllText(Path.Combine(slozka, "data", "dhm.csv"), "2;b")
                     ' The empty target data folder is deleted first; the checks below expect
                     ' sending to recreate it and to create an archiv folder beside it.
                     Directory.Delete(cil)
                     okno.BZasDoCtecky.PerformClick()
                     ' The files are checked only after Hlaseni finds "Dokončeno.".
                     Ui.Cekej(Function() Hlaseni("Dokončeno."))
                     Assert.Equal("2;b", File.ReadAllText(Path.Combine(cil, "dhm.csv")))
                     Assert.True(File.Exists(Path.Combine(cil, "dm.csv")))
                     Assert.True(Directory.Exists(Path.Combine(Path.GetDirectoryName(cil), "archiv")))
                     Assert.True(okno.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub OdeslaniMajetku_DoZarizeni()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zar = Zarizeni(okno, slozka)
                     File.WriteAllText(Path.Combine(slozka, "data", "dm.csv"), "1;a")
                     File.WriteAllText(Path.Combine(slozka, "data", "dhm.csv"), "2;b")
                     okno.BZasDoCtecky.PerformClick()
                     Ui.Cekej(Function() Hlaseni("Dokončeno."))
                     ' In device mode the files land in the device's data subfolder, and "Info:
                     ' Dokončeno." must be the only message.
                     Assert.Equal({"Info: Dokončeno."}, Ui.Zpravy)
                     Assert.Equal("2;b", File.ReadAllText(Path.Combine(zar, "data", "dhm.csv")))
                     Assert.Equal("1;a", File.ReadAllText(Path.Combine(zar, "data", "dm.csv")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub OdeslaniMajetku_BezSeznamuHlasiChybu()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     DropBox(okno, slozka)
                     okno.BZasDoCtecky.PerformClick()
                     ' Without dm.csv and dhm.csv in the program's data folder, exactly one
                     ' message is expected and the window stays enabled.
                     Assert.Contains("Nenalezen soubor s připraveným seznamem majetku", Ui.Zpravy.Single())
                     Assert.True(okno.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NacteniDat_VseZDropBoxuDoMrizkyAArchivu()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zdroj = DropBox(okno, slozka)
                     ' Each line has five semicolon-separated fields; the two files give three
                     ' grid rows.
                     File.WriteAllLines(Path.Combine(zdroj, "a.dat"), {"1;IM;100;2;Stůl", "2;DM;200;1;Židle"})
                     File.WriteAllLines(Path.Combine(zdroj, "b.dat"), {"1;IM;101;1;Skříň"})
                     okno.ChBArchiv.Checked = True
                     okno.BNacteniDat.PerformClick()
                     Assert.Equal({"Info: Data přenesena."}, Ui.Zpravy)
                     Assert.Equal(3, okno.GVData.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                     ' Cell 5 carries the source file name, so exactly one row comes from b.dat.
                     Assert.Equal(1, okno.GVData.Rows.Cast(Of DataGridViewRow).Count(Function(r) CStr(r.Cells(5).Value) = "b.dat"))
                     ' With ChBArchiv checked, the files leave both the Dropbox folder and import
                     ' and end up in import\archiv with a 14-digit prefix.
                     Assert.Empty(Directory.GetFiles(zdroj))
                     Assert.Empty(Directory.GetFiles(Path.Combine(slozka, "import")))
                     ' Substring(15) drops the 14 digits and the underscore, so the sort uses the
                     ' original names: "20240105101500_a.dat" sorts as "a.dat", ahead of b.dat
                     ' whatever the timestamps are.
                     Dim archiv = Directory.GetFiles(Path.Combine(slozka, "import", "archiv")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f.Substring(15)).ToList()
                     Assert.Matches("^\d{14}_a\.dat$", archiv(0))
                     Assert.Matches("^\d{14}_b\.dat$", archiv(1))
                     Assert.True(okno.BExpData.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NacteniDat_KontrolaZarizeniPrenesejenVybrany()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zdroj = DropBox(okno, slozka)
                     ' Only the file chosen in ViewFile is taken: A1 stays in Dropbox, B2 moves to
                     ' import and stays there because ChBArchiv is not checked, and row 0 holds
                     ' its third field, "101".
                     File.WriteAllLines(Path.Combine(zdroj, "20240105101500_#A1_a.dat"), {"1;IM;100;2;Stůl"})
                     File.WriteAllLines(Path.Combine(zdroj, "20240105101600_#B2_b.dat"), {"1;IM;101;1;Skříň"})
                     okno.ChBCheckZar.Checked = True
                     Ui.NaDialog = VyberSoubor("20240105101600_#B2_b.dat")
                     okno.BNacteniDat.PerformClick()
                     Assert.True(File.Exists(Path.Combine(zdroj, "20240105101500_#A1_a.dat")))
                     Assert.True(File.Exists(Path.Combine(slozka, "import", "20240105101600_#B2_b.dat")))
                     Assert.Equal("101", okno.GVData.Rows(0).Cells(2).Value)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NacteniDat_ZarizeniPresShell()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zar = Zarizeni(okno, slozka)
                     Directory.CreateDirectory(Path.Combine(zar, "data"))
                     File.WriteAllLines(Path.Combine(zar, "data", "a.dat"), {"1;IM;100;2;Stůl"})
                     File.WriteAllText(Path.Combine(zar, "data", "dm.csv"), "x")
                     ' In device mode the .dat files are read from the device's data folder;
                     ' dm.csv is not a .dat file and is expected to remain.
                     okno.BNacteniDat.PerformClick()
                     Assert.Equal({"Info: Data přenesena."}, Ui.Zpravy)
                     Assert.Equal({"dm.csv"}, Directory.GetFiles(Path.Combine(zar, "data")).Select(Function(f) Path.GetFileName(f)))
                     ' Cell 4 holds the fifth field of the line.
                     Assert.Equal("Stůl", okno.GVData.Rows(0).Cells(4).Value)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NacteniDat_ZarizeniVybranaPrimoSlozkaData()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     ' The device's data folder itself is chosen, named as the device names it.
                     Dim data = Path.Combine(Zarizeni(okno, slozka), "Data")
                     Directory.CreateDirectory(data)
                     Ui.NaDialog = Vyber(data)
                     ' This second choice replaces the device root with its Data folder, and the
                     ' import must still find a.dat there.
                     okno.BPathSReader.PerformClick()
                     File.WriteAllLines(Path.Combine(data, "a.dat"), {"1;IM;100;2;Stůl"})
                     okno.BNacteniDat.PerformClick()
                     Assert.Equal({"Info: Data přenesena."}, Ui.Zpravy)
                     Assert.Empty(Directory.GetFiles(data))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NacteniDat_SpatnyPocetPolozekHlasenARadekVynechan()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zdroj = DropBox(okno, slozka)
                     ' The second line has only four fields, so it is reported with a message
                     ' ending the list and skipped, while the first line still loads.
                     File.WriteAllLines(Path.Combine(zdroj, "a.dat"), {"1;IM;100;2;Stůl", "2;DM;200;1"})
                     okno.BNacteniDat.PerformClick()
                     Assert.Contains("není 5", Ui.Zpravy.Last())
                     Assert.Equal(1, okno.GVData.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                     ' Without "archiv" the file stays in import.
                     Assert.True(File.Exists(Path.Combine(slozka, "import", "a.dat")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NacteniDat_BezSouboruHlasiZeNicNeprevedl()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     DropBox(okno, slozka)
                     okno.BNacteniDat.PerformClick()
                     ' With no .dat files, this single error is the only message.
                     Assert.Equal({"Chyba importu: Nebyl převeden žádný soubor."}, Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NacteniDat_AutomatickyPokracujeOdeslanim()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zdroj = DropBox(okno, slozka)
                     File.WriteAllLines(Path.Combine(zdroj, "a.dat"), {"1;IM;100;2;Stůl"})
                     ' ChBAutomat makes the load go straight on to sending, which stops on the
                     ' missing x.mdb; "Info: Data přenesena." is expected not to appear in that
                     ' flow.
                     okno.ChBAutomat.Checked = True
                     okno.BNacteniDat.PerformClick()
                     ' SendData looks for the .mdb database that the settings name.
                     Ui.Cekej(Function() Hlaseni("Nenalezen soubor s daty"))
                     Assert.DoesNotContain("Info: Data přenesena.", Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Obnova_ZArchivuDoImportu()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     ' Restoring strips the 15-character timestamp prefix, so
                     ' "20240105101500_a.dat" comes back as a.dat, and the b file, which is not
                     ' chosen, stays in the archive.
                     File.WriteAllText(Path.Combine(slozka, "import", "archiv", "20240105101500_a.dat"), "1;IM;100;2;Stůl")
                     File.WriteAllText(Path.Combine(slozka, "import", "archiv", "20240105101600_b.dat"), "x")
                     Ui.NaDialog = VyberSoubor("20240105101500_a.dat")
                     okno.BObnova.PerformClick()
                     Assert.Equal("1;IM;100;2;Stůl", File.ReadAllText(Path.Combine(slozka, "import", "a.dat")))
                     Assert.Equal({"Info: Soubor a.dat byl obnoven. Lze ho znovu načíst."}, Ui.Zpravy)
                     Assert.Equal(1, Directory.GetFiles(Path.Combine(slozka, "import")).Length)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Naslouchat_NovySouborSpustiAutomatickyImport()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zdroj = DropBox(okno, slozka)
                     ' The handler writes a.dat only if it is absent, so repeated calls write it
                     ' once; listening is then expected to turn on ChBAutomat and import the file.
                     Ui.NaDialog = Sub(f) If Not File.Exists(Path.Combine(zdroj, "a.dat")) Then File.WriteAllLines(Path.Combine(zdroj, "a.dat"), {"1;IM;100;2;Stůl"})
                     okno.BNaslouchat.PerformClick()
                     Assert.True(okno.ChBAutomat.Checked)
                     Assert.True(File.Exists(Path.Combine(slozka, "import", "a.dat")))
                     Ui.Cekej(Function() Hlaseni("Nenalezen soubor s daty"))
                     ' After the send step fails, the main window must be visible again.
                     Assert.True(okno.Visible)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Naslouchat_PulzujiciPopisekMeniJenVlaknoOkna()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     Dim zdroj = DropBox(okno, slozka)
                     ' The worker finds the file only after it has pulsed the label once.
                     Control.CheckForIllegalCrossThreadCalls = True
                     Ui.NaDialog = Sub(f)
                                       AddHandler f.FormClosing, Sub() Control.CheckForIllegalCrossThreadCalls = False
                                       If Not File.Exists(Path.Combine(zdroj, "a.dat")) Then File.WriteAllLines(Path.Combine(zdroj, "a.dat"), {"1;IM;100;2;Stůl"})
                                   End Sub
                     okno.BNaslouchat.PerformClick()
                     Control.CheckForIllegalCrossThreadCalls = False
                     Assert.True(File.Exists(Path.Combine(slozka, "import", "a.dat")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Naslouchat_ZarizeniNovySouborSpustiImport()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     ' Listening in device mode watches the device's data subfolder, which is
                     ' created here before starting.
                     Dim zdroj = Path.Combine(Zarizeni(okno, slozka), "data")
                     Directory.CreateDirectory(zdroj)
                     Ui.NaDialog = Sub(f) If Not File.Exists(Path.Combine(zdroj, "a.dat")) Then File.WriteAllLines(Path.Combine(zdroj, "a.dat"), {"1;IM;100;2;Stůl"})
                     okno.BNaslouchat.PerformClick()
                     Assert.True(File.Exists(Path.Combine(slozka, "import", "a.dat")))
                     Ui.Cekej(Function() Hlaseni("Nenalezen soubor s daty"))
                     ' No message may mention "Nahlášena chyba" during that flow.
                     Assert.DoesNotContain(Ui.Zpravy, Function(z) z.Contains("Nahlášena chyba"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Naslouchat_UkoncitVraciNastaveni()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     DropBox(okno, slozka)
                     okno.ChBCheckZar.Checked = True
                     ' CType throws for any other form, so Naslouchat is expected to be the only
                     ' form the handler receives; BKonec ends listening at once.
                     Ui.NaDialog = Sub(f) CType(f, ScanMajetek.Naslouchat).BKonec.PerformClick()
                     okno.BNaslouchat.PerformClick()
                     Assert.True(okno.Visible)
                     ' Ending is expected to restore the settings: ChBAutomat is cleared,
                     ' ChBCheckZar keeps its value, and no message appears.
                     Assert.False(okno.ChBAutomat.Checked)
                     Assert.True(okno.ChBCheckZar.Checked)
                     Assert.Empty(Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NastavCsv_UlozenPriKonciAObnovenPriStartu()
        Ui.Spust(Sub(slozka)
                     Dim okno = Otevri(slozka)
                     okno.ChBArchiv.Checked = True
                     okno.ChBVolParam.Checked = True
                     okno.TBVolParam1.Text = "P1"
                     okno.BKonec.PerformClick()
                     ' BKonec writes nastav.csv, and Otevri rewrites only nastav.txt and
                     ' nastav.ini, so the reopened window is expected to read the archive flag,
                     ' the parameter option and P1 back from this line.
                     Assert.Equal("False;True;False;;True;P1;", File.ReadAllLines(Path.Combine(slozka, "nastav.csv"))(0))
                     okno = Otevri(slozka)
                     Assert.True(okno.ChBArchiv.Checked)
                     ' PVolParam is expected to be visible, matching ChBVolParam being checked
                     ' before closing.
                     Assert.True(okno.PVolParam.Visible)
                     Assert.Equal("P1", okno.TBVolParam1.Text)
                 End Sub)
    End Sub
End Class
