' The main window of an asset-scanning tool. On load it reads settings, creates the working
' folders and sets up a read-only grid of asset rows. It also manages the saved templates of type
' "zarizeni": SablNast stores, lists, deletes and loads them, and ObsluhaSablona fills the combo
' box and splits or joins the template string. Each action button creates a fresh worker object
' (LoadData, SendData, LoadMajetek, SendMajetek, RecoveryFile, DelIntNote) and calls it once.
' Child forms run with this form disabled, and their close events reload settings or templates.
' The reader path chosen here must be set before listening can start.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports ZALNOVIA
Public Class Hlavni
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can react to the CloseForm and CloseFormOk
    ''' events of these child forms.
    ''' </summary>
    Private WithEvents Nastaveni As ZALNOVIA.Nastaveni = New ZALNOVIA.Nastaveni
    Private WithEvents CisFirmy As ZALNOVIA.CisFirmy = New ZALNOVIA.CisFirmy
    Private WithEvents SablNastRen As ZALNOVIA.SablRename = New ZALNOVIA.SablRename

    Private WithEvents LoadFile As ZALNOVIA.LoadFile
    Private obslSablona As ObsluhaSablona = New ObsluhaSablona
    Private sablNast As ZALNOVIA.SablNast = New ZALNOVIA.SablNast
    ''' <summary>
    ''' Every template call in this form passes this fixed type, so only templates of that one type
    ''' are listed, loaded, saved, renamed or deleted.
    ''' </summary>
    Private typSabl As String = "zarizeni"
    ''' <summary>
    ''' PoleIni and PoleNast have no declared type, so they are Object properties.
    ''' </summary>
    Public Property PoleIni
    Public Property PoleNast
    Public Property IcZak As String = ""
    Public Property PassAdmin As String = ""
    Public Property PassUziv As String = ""
    Public Property EditSabl As Boolean = False
    Public Property DatPlatnosti As String = ""
    Public Property PlatNeomezovat As Boolean = False
    Public Property SkrytSQL As Boolean = False
    Public Property PovolitZalKarty As Boolean = False
    ''' <summary>
    ''' Checked once during load to decide whether the grid gets a seventh column, and passed with
    ''' fileNameFirmy when the asset list is requested.
    ''' </summary>
    Public Property MultiLicence As Boolean = False
    Public Property BezZalohy As Boolean = False
    Public Property PathPohoda As String = ""
    Public Property ServerName As String = ""
    Public Property Database As String = ""
    Public Property NameAdmin As String = ""
    Public Property NameUziv As String = ""
    Public Property NotMicrosoftPass As Boolean = False
    Public Property selFile As String = ""
    ''' <summary>
    ''' The value starts with a backslash and is passed unchanged to Dej_pole_firem.
    ''' </summary>
    Public Property fileNameFirmy As String = "\data\firmy.txt"
    ''' <summary>
    ''' Set to True only just before the listening dialog opens.
    ''' </summary>
    Public Property sledovani As Boolean = False
    Public Property newFile As Boolean = False
    Public Property saveAutomat As Boolean = False
    Public Property saveZarizeni As Boolean = False


    Private Sub BNastaveni_Click(sender As Object, e As EventArgs) Handles BNastaveni.Click
        ' The form stays disabled for as long as ShowIn runs and is reactivated when it returns.
        Me.Enabled = False
        Nastaveni.ShowIn(False, False)
        Me.Enabled = True
        Me.Activate()
    End Sub

    Private Sub Hlavni_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim obslNast As ObsluhaNastaveni = New ObsluhaNastaveni
        ' The grid starts 80 pixels taller with the parameter panel hidden, which matches the
        ' unchecked state that Set_GVData_Height restores.
        GVData.Height = GVData.Height + 80
        PVolParam.Visible = False
        ' Settings are read before the grid is built, so MultiLicence below already holds the
        ' loaded value.
        obslNast.NactiNast()
        obslNast.LoadNastOstatni()
        'Kontroluje zda existuje adresář log, pokud ne tak ho vytvoří
        If Not System.IO.Directory.Exists("log") Then
            System.IO.Directory.CreateDirectory("log")
        End If
        'Kontroluje zda existuje adresář xml, pokud ne tak ho vytvoří
        If Not System.IO.Directory.Exists("xml") Then
            System.IO.Directory.CreateDirectory("xml")
        End If
        'Kontroluje zda existuje adresář xml\response, pokud ne tak ho vytvoří
        If Not System.IO.Directory.Exists(IO.Path.Combine("xml", "response")) Then
            System.IO.Directory.CreateDirectory(IO.Path.Combine("xml", "response"))
        End If
        'Kontroluje zda existuje adresář data, pokud ne tak ho vytvoří
        If Not System.IO.Directory.Exists("data") Then
            System.IO.Directory.CreateDirectory("data")
        End If
        'Kontroluje zda existuje adresář import, pokud ne tak ho vytvoří
        If Not System.IO.Directory.Exists("import") Then
            System.IO.Directory.CreateDirectory("import")
        End If
        If Not System.IO.Directory.Exists(IO.Path.Combine("import", "archiv")) Then
            System.IO.Directory.CreateDirectory(IO.Path.Combine("import", "archiv"))
        End If
        With GVData
            .RowHeadersWidth = 15
            .RowTemplate.Height = 20
            .CellBorderStyle = DataGridViewCellBorderStyle.SunkenHorizontal
            .ColumnHeadersHeight = 20
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .BackgroundColor = Color.White
            .GridColor = Color.Black

            .ReadOnly = True
            .AllowUserToAddRows = False
            ' Widths are set through Columns(n), so each width depends on the order in which the
            ' columns are added: index 0 is the row number and index 5 is the file name.
            .Columns.Add("c_rad", "Č.řádku")
            .Columns(0).Width = 70
            .Columns.Add("typ", "Typ majetku")
            .Columns(1).Width = 120
            .Columns.Add("cis", "Číslo majetku")
            .Columns(2).Width = 120
            .Columns.Add("mn", "Množství")
            .Columns(3).Width = 70
            .Columns.Add("naz", "Název majetku")
            .Columns(4).Width = 300
            .Columns.Add("nazSou", "Název souboru")
            .Columns(5).Width = 300


            ' The company ID column exists only when multi-licence was on at load; toggling it
            ' later does not add or remove the column.
            If MultiLicence = True Then
                .Columns.Add("icFirmy", "IČ Firmy")
                .Columns(6).Width = 150
            End If

        End With
        Dim HelpMe As Help = New Help
        HelpMe.Spust()

        ' The list is filled first, and then the template named by the combo's current text is
        ' loaded and split into the form controls.
        obslSablona.NaplnCBSabl(sablNast.DejSeznamSablon(typSabl))
        obslSablona.RozdelRetezSablona(sablNast.LoadSablona(typSabl, CBSablona.Text))

    End Sub

    Private Sub BKonec_Click(sender As Object, e As EventArgs) Handles BKonec.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saving the other settings here means they are written whenever the window closes, whether
    ''' through BKonec or otherwise.
    ''' </summary>
    Private Sub Hlavni_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Dim obslNast As ObsluhaNastaveni = New ObsluhaNastaveni
        obslNast.SaveNastOstatni()
    End Sub

    ''' <summary>
    ''' After the settings dialog closes the settings are read again, so changes take effect without
    ''' a restart.
    ''' </summary>
    Private Sub Konec_nastaveni() Handles Nastaveni.CloseForm
        Dim obslNast As ObsluhaNastaveni = New ObsluhaNastaveni
        obslNast.NactiNast()
    End Sub

    ''' <summary>
    ''' The rename and copy buttons disable the form, and only this CloseForm handler re-enables it.
    ''' </summary>
    Private Sub JenKonecRename() Handles SablNastRen.CloseForm
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' The combo text is set to the new name before loading, so LoadSablona reads the renamed or
    ''' copied template; the list is refilled afterwards.
    ''' </summary>
    Private Sub KonecRename(newName As String) Handles SablNastRen.CloseFormOk
        CBSablona.Items.Clear()
        CBSablona.Text = newName
        obslSablona.RozdelRetezSablona(sablNast.LoadSablona(typSabl, CBSablona.Text))
        obslSablona.NaplnCBSabl(sablNast.DejSeznamSablon(typSabl))
    End Sub

    Private Sub BSave_Click(sender As Object, e As EventArgs) Handles BSave.Click

        ' An empty name blocks saving; any other text saves under that name, and the list is
        ' rebuilt so a new name shows up.
        If CBSablona.Text <> "" Then
            sablNast.SaveSablona(typSabl, CBSablona.Text, "", obslSablona.DejRetezSablona(typSabl))
            CBSablona.Items.Clear()
            obslSablona.NaplnCBSabl(sablNast.DejSeznamSablon(typSabl))
        Else
            MessageBox.Show("Není zadán název zařízení - nelze uložit.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub BDelSabl_Click(sender As Object, e As EventArgs) Handles BDelSabl.Click
        ' After deleting, ClearSabl(True) empties the controls so no fields of the removed
        ' template remain shown.
        sablNast.DelSabl(typSabl, CBSablona.Text)
        CBSablona.Items.Clear()
        obslSablona.ClearSabl(True)
        obslSablona.NaplnCBSabl(sablNast.DejSeznamSablon(typSabl))
    End Sub

    Private Sub BRenameSabl_Click(sender As Object, e As EventArgs) Handles BRenameSabl.Click
        ' The mode string "renam" or "kopie" tells the same dialog whether to rename or to copy
        ' the current template.
        Me.Enabled = False
        SablNastRen.ShowIn("renam", typSabl, CBSablona.Text)
    End Sub

    Private Sub BKopieSabl_Click(sender As Object, e As EventArgs) Handles BKopieSabl.Click
        Me.Enabled = False
        SablNastRen.ShowIn("kopie", typSabl, CBSablona.Text)
    End Sub

    ''' <summary>
    ''' Removes the "SID-..." folder from a path and keeps what comes before and after it. For
    ''' "C:\X\SID-123\Apps\SMajetek", "SID-" is at index 5, so the prefix is "C:\X\". The next
    ''' backslash is at index 12, velikost is 26-1-12=13, and the result is "C:\X\Apps\SMajetek". An
    ''' empty path returns "".
    ''' </summary>
    Private Function DejPathOk(ByVal path As String) As String
        Dim retHod As String = ""
        If path.Length > 0 Then
            Dim pozice As Integer = 0

            pozice = path.IndexOf("SID-")
            ' A match at index 0 counts as no match, and the path is returned unchanged.
            If pozice > 0 Then
                retHod = path.Substring(0, pozice)
                Dim pozice2 As Integer = 0
                pozice2 = path.IndexOf("\", pozice)
                ' Without a backslash after "SID-", only the prefix is returned and everything
                ' from "SID-" on is dropped.
                If pozice2 > 0 Then
                    Dim velikost As Integer = 0
                    velikost = path.Length - 1 - pozice2
                    retHod = retHod + path.Substring(pozice2 + 1, velikost)
                End If
            Else
                retHod = path
            End If
        End If
        Return retHod
    End Function

    ''' <summary>
    ''' Builds a display path by asking the Windows shell for the display name of each growing
    ''' prefix. For "C:\Users\abc" it queries "C:", then "C:\Users", then "C:\Users\abc", and joins
    ''' the names with backslashes.
    ''' </summary>
    Private Function DejPathNice(ByVal Path As String) As String
        Dim retHod As String = ""
        If Path.Length > 0 Then
            Dim objShell As Shell32.Shell
            Dim objFolder As Shell32.Folder2
            objShell = New Shell32.Shell()
            Dim slozka As String = ""
            Dim pozice As Integer = 0
            Dim pozdelsl As Integer = 0
            pozice = Path.IndexOf("\")
            Dim prvni As Boolean = True
            While pozice > -1
                slozka = Path.Substring(0, pozice)
                objFolder = objShell.NameSpace(slozka)
                ' A prefix the shell cannot resolve adds neither a name nor a separator.
                If Not IsNothing(objFolder) Then
                    If prvni = False Then
                        retHod = retHod + "\"
                    End If
                    retHod = retHod + objFolder.Self.Name
                End If
                pozdelsl = pozice
                If prvni = True Then
                    ' When another backslash follows the first separator (a device path,
                    ' "::{...}\\\?\usb#..."), the search resumes 5 characters later, so backslashes
                    ' in that span aren't treated as separators. After a drive ("C:\abc\...") it
                    ' resumes at the next character, so a short first folder is kept.
                    If Path.Substring(pozice + 1).StartsWith("\") Then pozdelsl = pozdelsl + 5 Else pozdelsl = pozdelsl + 1
                    prvni = False
                Else
                    pozdelsl = pozdelsl + 1
                End If
                If pozdelsl < Path.Length Then
                    pozice = Path.IndexOf("\", pozdelsl)
                Else
                    pozice = -1
                End If
                ' After the last backslash, the whole path is used as the final prefix. A trailing
                ' backslash ends the loop instead, because pozdelsl then equals the length.
                If pozice = -1 AndAlso pozdelsl < Path.Length Then
                    pozice = Path.Length
                End If
            End While
        End If
        Return retHod
    End Function

    Private Sub CBSablona_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBSablona.SelectedIndexChanged
        obslSablona.RozdelRetezSablona(sablNast.LoadSablona(typSabl, CBSablona.Text))
    End Sub

    Private Sub BNacteniDat_Click(sender As Object, e As EventArgs) Handles BNacteniDat.Click
        ' The grid is emptied and export is disabled before loading starts; this handler does not
        ' re-enable export.
        GVData.Rows.Clear()
        BExpData.Enabled = False
        Dim nactiData As LoadData = New LoadData()
        nactiData.NactiData()
    End Sub

    Private Sub BExpData_Click(sender As Object, e As EventArgs) Handles BExpData.Click
        Dim odeslaniDat As SendData = New SendData()
        odeslaniDat.OdesliData()
    End Sub

    ''' <summary>
    ''' Each change moves the grid height by exactly 80 pixels, shrinking it when the parameter
    ''' panel is shown and growing it when the panel is hidden. It relies on the starting state set
    ''' in Hlavni_Load.
    ''' </summary>
    Private Sub Set_GVData_Height()
        Dim vyska As Integer = GVData.Height
        Dim rozd As Integer = 80
        If ChBVolParam.Checked = True Then
            GVData.Height = vyska - rozd
            PVolParam.Visible = True
        Else
            GVData.Height = vyska + rozd
            PVolParam.Visible = False
        End If
    End Sub

    Private Sub ChBVolParam_CheckedChanged(sender As Object, e As EventArgs) Handles ChBVolParam.CheckedChanged
        Set_GVData_Height()
    End Sub

    Private Sub BZasPoh_Click(sender As Object, e As EventArgs) Handles BZasPoh.Click
        Dim nacteniMajetku As LoadMajetek = New LoadMajetek()
        Dim fce As ZALNOVIA.CisFirmyFunkce = New ZALNOVIA.CisFirmyFunkce
        ' The company list is built from the multi-licence flag and the company file, and the
        ' asset load receives it as its only input.
        Dim FirmyList As List(Of String) = fce.Dej_pole_firem(MultiLicence, fileNameFirmy)
        nacteniMajetku.NactiMajetek(FirmyList)
    End Sub

    Private Sub BZasDoCtecky_Click(sender As Object, e As EventArgs) Handles BZasDoCtecky.Click
        Dim odeslaniMajetku As SendMajetek = New SendMajetek()
        odeslaniMajetku.OdesliMajetek()
    End Sub

    Private Sub BObnova_Click(sender As Object, e As EventArgs) Handles BObnova.Click
        Dim obnova_soubor As RecoveryFile = New RecoveryFile()
        obnova_soubor.Recovery()
    End Sub

    Private Sub BNaslouchat_Click(sender As Object, e As EventArgs) Handles BNaslouchat.Click
        If LPathSReader.Text <> "" Then
            ' The flag is set before the modal dialog opens, so it is already True while the
            ' dialog runs.
            sledovani = True
            Naslouchat.ShowDialog()
        Else
            MessageBox.Show("Není zadána cesta k datům", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub Kontr_path(ByVal Path As String)
        ' Paths of 7 characters or fewer, including an empty one, are ignored, and the fields keep
        ' their previous values.
        If Path <> "" And Path.Length > 7 Then
            ' Only the last 7 characters are compared, case-insensitively, so "D:\Dropbox" passes
            ' and "D:\Dropbox\x" warns. The warning does not reject the path.
            If Path.Substring(Path.Length - 7).ToLower().Contains("dropbox") = False Then
                MessageBox.Show("Zadaná cesta nevypadá jako cesta do hlavního adresáře DropBox." & Chr(13) & Chr(10) & "Prosím zkontrolujte ji!", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            TBDBPath.Text = Path
            ' Both labels get the folder "Apps\SMajetek" under the given path, without shell
            ' display names.
            LPathSReader.Text = Path + "\" + "Apps\SMajetek"
            LPathSreaderNice.Text = Path + "\" + "Apps\SMajetek"
        End If
    End Sub

    Private Sub BPathSReader_Click(sender As Object, e As EventArgs) Handles BPathSReader.Click

        Try
            If RBDropBox.Checked = True Then
                With FBD1
                    .ShowDialog()
                    ' SelectedPath is passed on whatever the dialog returned. If nothing was
                    ' chosen and the path is empty, Kontr_path ignores it.
                    Kontr_path(.SelectedPath)
                End With
            Else
                Dim objShell As Shell32.IShellDispatch6
                Dim objFolder As Shell32.Folder2
                objShell = New Shell32.Shell()
                objFolder = objShell.BrowseForFolder(0, "Vyber adresář ""SMajetek"".", 2, 0)
                If Not IsNothing(objFolder) Then
                    ' The stored path has the "SID-" segment removed, and the second label shows
                    ' the shell display form of that stored path.
                    LPathSReader.Text = DejPathOk(objFolder.Self.Path)
                    LPathSreaderNice.Text = DejPathNice(LPathSReader.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Nahlášená chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' The path box and its label are shown exactly when RBZar is unchecked.
    ''' </summary>
    Private Sub Nast_RB()
        Dim jeVyb As Boolean = RBZar.Checked
        If jeVyb = True Then
            LDBPath.Visible = False
            TBDBPath.Visible = False
        Else
            LDBPath.Visible = True
            TBDBPath.Visible = True
        End If
    End Sub

    Private Sub RBZar_CheckedChanged(sender As Object, e As EventArgs) Handles RBZar.CheckedChanged
        Nast_RB()
    End Sub

    ''' <summary>
    ''' Both radio handlers call Nast_RB, so it may run twice per switch; the result depends only on
    ''' RBZar.
    ''' </summary>
    Private Sub RBDropBox_CheckedChanged(sender As Object, e As EventArgs) Handles RBDropBox.CheckedChanged
        Nast_RB()
    End Sub

    ''' <summary>
    ''' Leaving the text box runs the same check and label update as picking the folder in the
    ''' dialog.
    ''' </summary>
    Private Sub TBDBPath_Leave(sender As Object, e As EventArgs) Handles TBDBPath.Leave
        Kontr_path(TBDBPath.Text)
    End Sub

    Private Sub BDelNote_Click(sender As Object, e As EventArgs) Handles BDelNote.Click
        ' Notes are deleted only after an explicit Yes; any other answer only shows a message.
        Dim odp As DialogResult = MessageBox.Show("Opravdu si přejete smazat všechny údaje v interní poznámce?", "Dotaz", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If odp = DialogResult.Yes Then
            Dim delNote As DelIntNote = New DelIntNote()
            delNote.SmazPoznamky()
        Else
            MessageBox.Show("Data nebyla smazána.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub BFirmy_Click(sender As Object, e As EventArgs) Handles BFirmy.Click
        ' The form stays disabled while the company list editor's ShowIn runs and is reactivated
        ' afterwards.
        Me.Enabled = False
        CisFirmy.ShowIn()
        Me.Enabled = True
        Me.Activate()
    End Sub

End Class
