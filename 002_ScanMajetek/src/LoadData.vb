' Moves .dat files from a reader's data folder into an import folder under the current directory,
' then loads their rows into the main form's grid. The reader folder is read either as a plain
' directory (when RBDropBox is checked) or through a Shell32 namespace, and each way has its own
' listing and move overloads. Hlavni.selFile decides what gets moved: "vse" moves every .dat file,
' a single name moves one file, and an empty value moves nothing. After the transfer, ImportDat
' parses every file in import, can archive it with a timestamp prefix, and in automatic mode goes
' on to SendData.
Imports System.IO

Public Class LoadData

    ' přenese data ze čtečky do import složky
    Private chyba As String = ""
    Private ok As Boolean = True


    ''' <summary>
    ''' Returns bare file names, without the directory, that contain subStr as a case-sensitive
    ''' substring, so ".dat" matches both "a.dat" and "a.dat.old". The directory is listed again on
    ''' each pass through the loop.
    ''' </summary>
    Public Function DejSpecFile(ByVal path As String, ByVal subStr As String, ByVal shell As Boolean) As List(Of String)
        Dim seznam As New List(Of String)
        Dim jmSos As String

        For i = 0 To System.IO.Directory.GetFiles(path).Count - 1
            jmSos = System.IO.Directory.GetFiles(path).GetValue(i)
            jmSos = IO.Path.GetFileName(jmSos)
            If jmSos.Contains(subStr) Then seznam.Add(jmSos)
        Next
        Return seznam
    End Function

    ''' <summary>
    ''' Same filter over the names of the Shell32 folder's items, which can include subfolders as
    ''' well as files.
    ''' </summary>
    Public Function DejSpecFile(ByVal folder As Shell32.Folder2, ByVal subStr As String, ByVal shell As Boolean) As List(Of String)
        Dim seznam As New List(Of String)
        Dim jmSos As String

        For i = 0 To folder.Items.Count - 1
            jmSos = folder.Items.Item(i).Name
            If jmSos.Contains(subStr) Then seznam.Add(jmSos)
        Next
        Return seznam
    End Function

    ''' <summary>
    ''' Looks at the file at position poradi in the current listing of folderOdkud. It moves the
    ''' file into folderKam only if the name contains ".dat" and either equals selFile or selFile is
    ''' "vse". It returns True only after a move.
    ''' </summary>
    Private Function PrenesSoubor(ByVal folderKam As String, ByVal folderOdkud As String, ByVal poradi As Integer, ByVal selFile As String, ByVal shell As Boolean) As Boolean
        Dim prenos As Boolean = False
        Dim predavat As Boolean = False
        Dim jmSos As String = Directory.GetFiles(folderOdkud).GetValue(poradi)
        jmSos = IO.Path.GetFileName(jmSos)
        If selFile = jmSos Or selFile = "vse" Then predavat = True
        If jmSos.Contains(".dat") And predavat Then
            Dim cesta As String = Directory.GetFiles(folderOdkud).GetValue(poradi)
            ' A backslash is put between, so folderKam must not end in "\":
            ' "C:\app\import" + "\" + "a.dat".
            Dim cestaKam As String = folderKam & "\" & IO.Path.GetFileName(cesta)
            ' File.Move fails when the target exists, so an older copy with the same name is
            ' deleted first.
            If File.Exists(cestaKam) Then File.Delete(cestaKam)
            File.Move(cesta, cestaKam)
            prenos = True
        End If

        Return prenos
    End Function
    ''' <summary>
    ''' Shell32 version of the move. Any exception is swallowed and the result stays False, so the
    ''' caller's loop moves on to the next index.
    ''' </summary>
    Private Function PrenesSoubor(ByVal folderKam As Shell32.Folder, ByVal folderOdkud As Shell32.Folder2, ByVal poradi As Integer, ByVal selFile As String, ByVal shell As Boolean) As Boolean
        Dim prenos As Boolean = False
        Dim predavat As Boolean = False
        Dim jmSos As String
        jmSos = folderOdkud.Items().Item(poradi).Name
        If selFile = jmSos Or selFile = "vse" Then predavat = True
        If jmSos.Contains(".dat") And predavat Then
            Try
                folderKam.MoveHere(folderOdkud.Items().Item(poradi), Reflection.Missing.Value)
                prenos = True
            Catch ex As Exception

            End Try
        End If

        Return prenos
    End Function


    Sub NactiData()
        Dim ob As New ObsluhaNastaveni
        ' Runs only when both settings checks pass. The main form stays disabled until the end of
        ' the method, whether the import succeeds or fails.
        If ob.Kontr_nastaveni() And ob.Kontr_ostatni() Then
            Hlavni.Enabled = False
            Dim h As Hlavni
            h = Hlavni
            Dim cestaNice = h.LPathSreaderNice.Text
            Dim cesta = h.LPathSReader.Text
            Dim prenesene As Boolean = False
            Dim sreader As Boolean = False
            Dim import As Boolean = False
            Try
                If h.RBDropBox.Checked Then
                    ' Appends "\data" unless the path already ends in "data": "D:\reader" becomes
                    ' "D:\reader\data". A path shorter than four characters makes Substring throw,
                    ' and the handler below reports it.
                    If cestaNice.Substring(cestaNice.Length - 4, 4) <> "data" Then cestaNice = cestaNice & "\data"
                    sreader = Directory.Exists(cestaNice)
                    Dim cestaImport As String = System.IO.Directory.GetCurrentDirectory + "\import"
                    import = Directory.Exists(cestaImport)
                    If sreader Then
                        Dim pocet As Integer = Directory.GetFiles(cestaNice).Count
                        Dim poradi As Integer = 0
                        Dim pocetDat As Integer
                        Dim datFiles As List(Of String) = DejSpecFile(cestaNice, ".dat", False)
                        pocetDat = datFiles.Count
                        If import AndAlso pocetDat > 0 Then
                            If h.ChBCheckZar.Checked Then
                                Hlavni.Enabled = False

                                ' selFile is cleared before the dialog opens, so an empty value
                                ' after the dialog means nothing is transferred.
                                Hlavni.selFile = ""
                                Dim vf As New ViewFile(datFiles, True)
                                vf.ShowDialog()
                            Else
                                Hlavni.selFile = "vse"
                            End If
                            If Hlavni.selFile <> "" Then

                                ' The index advances only when no move happens, because a move
                                ' shrinks the listing and the next file slides into the same
                                ' index. With "vse" and [a.dat, b.txt, c.dat]: index 0 moves
                                ' a.dat, leaving 2 files; index 0 (b.txt) fails, so the index
                                ' becomes 1; c.dat moves, leaving 1 file; the index now equals the
                                ' count and the loop stops.
                                While poradi <> pocet
                                    If Not PrenesSoubor(cestaImport, cestaNice, poradi, Hlavni.selFile, False) Then
                                        poradi = poradi + 1
                                    Else
                                        prenesene = True
                                        If Hlavni.selFile <> "vse" Then Exit While
                                    End If

                                    ' The count is read again after each pass, so the loop end
                                    ' follows the shrinking listing.
                                    pocet = Directory.GetFiles(cestaNice).Count
                                End While
                            End If
                        End If
                    End If
                Else
                    Dim shell As New Shell32.Shell
                    Dim sdilFolder As Shell32.Folder2
                    ' The check here ignores case and needs the backslash: "\\pc\Reader\DATA" is
                    ' used as it is, while "\\pc\Reader" gets "\data" appended.
                    If cesta.Substring(cesta.Length - 5, 5).ToLower = "\data" Then
                        sdilFolder = shell.NameSpace(cesta)
                    Else
                        sdilFolder = shell.NameSpace(cesta & "\data")
                    End If
                    ' NameSpace gives Nothing for a path it cannot open, which counts as a missing
                    ' reader folder.
                    sreader = Not IsNothing(sdilFolder)

                    Dim cestaImport As Shell32.Folder = shell.NameSpace(Directory.GetCurrentDirectory & "\import")

                    import = Not IsNothing(cestaImport)
                    If sreader Then
                        Dim pocet As Integer = sdilFolder.Items.Count
                        Dim poradi As Integer = 0
                        Dim datFiles As List(Of String) = DejSpecFile(sdilFolder, ".dat", True)
                        Dim pocetDat As Integer = datFiles.Count
                        If import AndAlso pocetDat > 0 Then

                            If h.ChBCheckZar.Checked Then
                                Hlavni.Enabled = False

                                Hlavni.selFile = ""
                                Dim vf As New ViewFile(datFiles, True)
                                vf.ShowDialog()
                            Else
                                Hlavni.selFile = "vse"
                            End If
                            If Hlavni.selFile <> "" Then
                                While poradi <> pocet
                                    If Not PrenesSoubor(cestaImport, sdilFolder, poradi, Hlavni.selFile, True) Then
                                        poradi = poradi + 1
                                    Else
                                        prenesene = True
                                        If Hlavni.selFile <> "vse" Then Exit While
                                    End If

                                    pocet = sdilFolder.Items.Count
                                End While
                            End If
                        End If
                    End If
                End If
                If Not prenesene Then
                    MessageBox.Show("Nebyl převeden žádný soubor.", "Chyba importu", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else

                    If Not Hlavni.ChBAutomat.Checked Then MessageBox.Show("Data přenesena.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If Not sreader Then MessageBox.Show("Cesta k importu v počítači nenalezena.", "Chyba importu", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not import Then MessageBox.Show("Cesta k datům nenalezena.", "Chyba importu", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' ImportDat runs even when nothing was moved, so files already sitting in import
                ' from an earlier run are loaded too.
                ImportDat()
                ' The check and export buttons are enabled only once the grid holds rows.
                If h.GVData.Rows.Count > 0 Then
                    Hlavni.BKontrData.Enabled = True
                    Hlavni.BExpData.Enabled = True
                End If
            Catch ex As Exception
                MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' Reached after success and after a caught error alike, so the form is never left
            ' disabled.
            h.Enabled = True
            h.Activate()
            h = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads every file in import, but only .dat files are parsed into rows. When archiving is on,
    ''' every file, whether .dat or not, is moved into import\archiv.
    ''' </summary>
    Private Sub ImportDat()
        Dim cestaImport As String = System.IO.Directory.GetCurrentDirectory & "\import"
        Dim di As New DirectoryInfo(cestaImport)
        Dim fi As FileInfo
        For Each fi In di.GetFiles("*.*")
            Dim cestaStare As String = (fi.FullName)
            Dim cestaNew As String = System.IO.Directory.GetCurrentDirectory & "\import\archiv\" & fi.Name

            Dim radek As List(Of String)
            With Hlavni
                If fi.Extension.ToLower = ".dat" Then
                    Using sr As StreamReader = New StreamReader(cestaStare)
                        While Not (sr.EndOfStream)
                            ' A valid line has five ";" fields, and the file name is added as a
                            ' sixth item: "1;2;3;4;5" in a.dat gives six cells. With MultiLicence
                            ' on, an identification taken from the file name makes seven. A line
                            ' of any other length is skipped, and only the message is kept.
                            radek = sr.ReadLine.Split(";").ToList
                            radek.Add(fi.Name)
                            If Hlavni.MultiLicence Then
                                Dim clsListDat As New ZALNOVIA.FileWork
                                radek.Add(clsListDat.DejIdentifikaci(fi.Name, "$"))
                                If radek.Count = 7 Then
                                    .GVData.Rows.Add(radek.ToArray)
                                Else
                                    chyba = "Některý řádek načítaných dat má nesprávný tvar." & vbNewLine & "Počet položek oddělených ';' není 6."
                                    ok = False
                                End If
                            Else

                                If radek.Count = 6 Then
                                    .GVData.Rows.Add(radek.ToArray)
                                Else
                                    chyba = "Některý řádek načítaných dat má nesprávný tvar." & vbNewLine & "Počet položek oddělených ';' není 5."
                                    ok = False
                                End If
                            End If
                        End While
                    End Using
                End If
                If .ChBArchiv.Checked Then
                    If File.Exists(cestaNew) Then File.Delete(cestaNew)
                    ' The timestamp is the year followed by two-digit month, day, hour, minute and
                    ' second, so a four-digit year gives 14 digits that sort in time order.
                    Dim datum As String = Date.Now.Year & Date.Now.Month.ToString("D2") & Date.Now.Day.ToString("D2") & Date.Now.Hour.ToString("D2") & Date.Now.Minute.ToString("D2") & Date.Now.Second.ToString("D2")
                    Dim jmenoDat As String = IO.Path.GetFileName(cestaStare)
                    ' The archive name is import\archiv\<timestamp>_<original name>. An exception
                    ' from the move, for example when archiv is missing, reaches the handler in NactiData.
                    cestaNew = IO.Path.GetDirectoryName(cestaNew) & "\" & datum & "_" & jmenoDat
                    File.Move(cestaStare, cestaNew)
                End If

            End With

        Next
        ' In automatic mode the loaded data is passed straight to SendData. The main form is
        ' re-enabled by NactiData afterwards, and the stored error message is not shown.
        If Hlavni.ChBAutomat.Checked Then
            ' In automatic mode the rows just loaded are sent on at once, and the form is
            ' re-enabled by NactiData afterwards.
            Dim poslani As New SendData
            poslani.OdesliData()
        Else
            Hlavni.Enabled = True
            Hlavni.Activate()
            If chyba <> "" Then MessageBox.Show(chyba, "Chyba importu", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
