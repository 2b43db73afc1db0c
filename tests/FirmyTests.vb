''' <summary>
''' Drives the company-list dialog CisFirmy through the main window. NastavMulti saves settings,
''' VeFirmach opens the dialog with BFirmy and runs a test action inside it, and Uloz, Vyber and
''' Mrizka type and save a record, pick a grid row and read the grid back. The tests compare the
''' grid with data\firmy.txt, with the result of Dej_pole_firem and with Ui.Zpravy. The last test
''' loads a scan file into the main window and checks its company column.
''' </summary>
Public Class FirmyTests
    ''' <summary>Settings as the settings dialog saves them, with MultiLicence on.</summary>
    Friend Shared Sub NastavMulti()
        Dim zpr As New ZALNOVIA.ZpracNast
        zpr.SaveIni({"12345678", "", "", "False", "", "False", "False", "False", "1", "", "True"})
        zpr.SaveNast({"C:\Pohoda", "127.0.0.1", "StwPh_12345678_2020", "", "Admin", "False", "False"})
    End Sub

    ''' <summary>Opens the Firmy dialog from the main window and runs akce in it (once a form).</summary>
    Private Shared Sub VeFirmach(akce As Action(Of ZALNOVIA.CisFirmy))
        ' Settings are saved before the window is fetched, because the assertion below expects
        ' BFirmy to be visible once they exist.
        NastavMulti()
        ' My.MyProject.Forms gives the project's default Hlavni instance, and closing it lets the
        ' next access create a new one.
        Dim okno = ScanMajetek.My.MyProject.Forms.Hlavni
        okno.Show()
        Assert.True(okno.BFirmy.Visible)
        ' hotove makes the action run once per form: when the handler is called again for a form
        ' already handled, HashSet.Add returns False and the handler returns.
        Dim hotove As New HashSet(Of Form)
        Ui.NaDialog = Sub(f)
                          If Not hotove.Add(f) Then Return
                          Try
                              ' Finally closes the dialog even when an assertion inside akce
                              ' throws, so the BFirmy click can return and the exception reaches
                              ' the test.
                              akce(f)
                          Finally
                              f.Close()
                          End Try
                      End Sub
        okno.BFirmy.PerformClick()
        okno.Close()
    End Sub

    ''' <summary>
    ''' Fills the three boxes and presses BUloz. If the number belongs to a row picked with Vyber,
    ''' the save edits that row; otherwise it adds a row, as the edit test shows.
    ''' </summary>
    Private Shared Sub Uloz(d As ZALNOVIA.CisFirmy, ic As String, nazev As String, db As String)
        d.TBCisFirmy.Text = ic
        d.TBNazFirmy.Text = nazev
        d.TBDatabaze.Text = db
        d.BUloz.PerformClick()
    End Sub

    Private Shared Sub Vyber(d As ZALNOVIA.CisFirmy, radek As Integer)
        ' OnCellClick is protected, so reflection is used to raise CellClick as a click on column
        ' 0 of row radek would. The dialog then copies that row into the text boxes, which the
        ' edit test relies on.
        Dim klik = GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        klik.Invoke(d.GVData, {New DataGridViewCellEventArgs(0, radek)})
    End Sub

    Private Shared Function Mrizka(d As ZALNOVIA.CisFirmy) As List(Of String)
        ' Joins each row's cell values with ';' and skips the new-row placeholder, so a row reads
        ' like a line of firmy.txt, e.g. "12345678;Alfa;DB1".
        Return d.GVData.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))).ToList()
    End Function

    <Fact>
    Public Sub Firmy_AddTwo_FileHoldsGrid_DatabasesListed()
        Ui.Spust(Sub(slozka)
                     Dim radky As List(Of String) = Nothing
                     VeFirmach(Sub(d)
                                   Uloz(d, "12345678", "Alfa", "StwPh_12345678_2020")
                                   Uloz(d, "87654321", "Beta", "StwPh_87654321_2020")
                                   radky = Mrizka(d)
                               End Sub)
                     Assert.Equal({"12345678;Alfa;StwPh_12345678_2020", "87654321;Beta;StwPh_87654321_2020"}, radky)
                     ' The saved file holds exactly the grid's lines, in the same order.
                     Assert.Equal(radky, File.ReadAllLines(Path.Combine(slozka, "data", "firmy.txt")))
                     ' With True, Dej_pole_firem returns number;database pairs and drops the name
                     ' column.
                     Assert.Equal({"12345678;StwPh_12345678_2020", "87654321;StwPh_87654321_2020"},
                                  New ZALNOVIA.CisFirmyFunkce().Dej_pole_firem(True, "\data\firmy.txt"))
                     ' No message means that both saves passed validation.
                     Assert.Empty(Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Firmy_RefusesNumberInListAndWrongLength()
        Ui.Spust(Sub(slozka)
                     Dim radky As List(Of String) = Nothing
                     VeFirmach(Sub(d)
                                   Uloz(d, "12345678", "Alfa", "DB1")
                                   ' A number that already exists is refused with a message, and
                                   ' the first row stays unchanged.
                                   Uloz(d, "12345678", "Znovu", "DB2")
                                   ' A four-digit number is checked when focus leaves TBCisFirmy,
                                   ' so moving focus to TBNazFirmy raises the length message
                                   ' without any save.
                                   d.TBCisFirmy.Text = "1234"
                                   d.TBCisFirmy.Focus()
                                   d.TBNazFirmy.Focus()
                                   radky = Mrizka(d)
                               End Sub)
                     Assert.Equal({"12345678;Alfa;DB1"}, radky)
                     ' Exactly two messages, in this order: the duplicate first, then the length.
                     Assert.Equal({"Chyba: Záznam s číslem 12345678 již existuje.", "Chyba: Nesprávná déka IČ. Opravte."}, Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Firmy_EditsPickedRow_DeletesOnYesOnly()
        Ui.Spust(Sub(slozka)
                     Dim poUprave, poNe, poAno As List(Of String)
                     ' Answers for the two delete confirmations, used in queue order: the first
                     ' BSmaz gets No and the second gets Yes.
                     Ui.Odpovedi.Enqueue(DialogResult.No)
                     Ui.Odpovedi.Enqueue(DialogResult.Yes)
                     VeFirmach(Sub(d)
                                   Uloz(d, "12345678", "Alfa", "DB1")
                                   Uloz(d, "87654321", "Beta", "DB2")
                                   Vyber(d, 1)
                                   ' Reuses the picked row's number, so this save replaces that
                                   ' row's name and database instead of adding a row.
                                   Uloz(d, d.TBCisFirmy.Text, "Beta nova", "DB3")
                                   poUprave = Mrizka(d)
                                   Vyber(d, 0)
                                   d.BSmaz.PerformClick()
                                   poNe = Mrizka(d)
                                   Vyber(d, 0)
                                   d.BSmaz.PerformClick()
                                   poAno = Mrizka(d)
                               End Sub)
                     Assert.Equal({"12345678;Alfa;DB1", "87654321;Beta nova;DB3"}, poUprave)
                     ' No to the confirmation leaves the grid as it was.
                     Assert.Equal(poUprave, poNe)
                     Assert.Equal({"87654321;Beta nova;DB3"}, poAno)
                     ' After the delete, the file is rewritten to match the grid.
                     Assert.Equal(poAno, File.ReadAllLines(Path.Combine(slozka, "data", "firmy.txt")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Firmy_RefusesSaveWithoutDatabase()
        Ui.Spust(Sub(slozka)
                     Dim pocet As Integer = -1
                     VeFirmach(Sub(d)
                                   Uloz(d, "12345678", "Alfa", "")
                                   pocet = Mrizka(d).Count
                               End Sub)
                     ' An empty database refuses the save: the grid has no row, there is one
                     ' message, and firmy.txt exists but is empty.
                     Assert.Equal(0, pocet)
                     Assert.Equal({"Chyba: Nezadali jste databázi - nelze zapsat!"}, Ui.Zpravy)
                     Assert.Equal("", File.ReadAllText(Path.Combine(slozka, "data", "firmy.txt")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub DejPoleFirem_LeavesOutCompanyWithoutDatabase()
        Ui.Spust(Sub(slozka)
                     Directory.CreateDirectory("data")
                     ' The first line has an empty database field.
                     File.WriteAllLines(Path.Combine(slozka, "data", "firmy.txt"), {"12345678;Alfa;", "87654321;Beta;DB2"})
                     ' With True, the company without a database is left out. With False the
                     ' result is empty, even though the file has lines.
                     Assert.Equal({"87654321;DB2"}, New ZALNOVIA.CisFirmyFunkce().Dej_pole_firem(True, "\data\firmy.txt"))
                     Assert.Empty(New ZALNOVIA.CisFirmyFunkce().Dej_pole_firem(False, "\data\firmy.txt"))
                     ' The file is free again for the company list's next save.
                     File.AppendAllText(Path.Combine(slozka, "data", "firmy.txt"), "11111111;Gama;DB3")
                 End Sub)
    End Sub

    <Fact>
    Public Sub LoadedDat_FillsCompanyColumn()
        Ui.Spust(Sub(slozka)
                     ' Multi-licence settings make the loaded grid carry a company column.
                     NastavMulti()
                     Dim dropbox = Path.Combine(slozka, "Dropbox")
                     Directory.CreateDirectory(Path.Combine(dropbox, "Apps", "SMajetek", "data"))
                     ' Left in import, as LoadData's move from the Dropbox data folder fails under Mono.
                     Directory.CreateDirectory("import")
                     ' The file name carries the reader after '#' and the company number after
                     ' '$'. The content is one semicolon-separated scan row.
                     File.WriteAllText(Path.Combine(slozka, "import", "20201019101010_#reader1_$12345678.dat"), "1;DM;M001;1;Stul" & vbCrLf)
                     Dim okno = ScanMajetek.My.MyProject.Forms.Hlavni
                     okno.Show()
                     okno.RBDropBox.Checked = True
                     okno.TBDBPath.Text = dropbox
                     ' Focus leaves TBDBPath before the click, as when the path is typed and the
                     ' box is left, so anything that reacts to leaving it runs before the load.
                     okno.TBDBPath.Focus()
                     okno.BNacteniDat.Focus()
                     okno.BNacteniDat.PerformClick()
                     ' Column 6 gets the number from the '$' part of the file name. Column 5 holds
                     ' the source file name, from which DejIdentifikaci, splitting at '#', returns
                     ' the reader.
                     Assert.Equal("IČ Firmy", okno.GVData.Columns(6).HeaderText)
                     Assert.Equal("12345678", okno.GVData.Rows(0).Cells(6).Value)
                     Assert.Equal("reader1", New ZALNOVIA.FileWork().DejIdentifikaci(CStr(okno.GVData.Rows(0).Cells(5).Value), "#"c))
                     okno.Close()
                 End Sub)
    End Sub
End Class
