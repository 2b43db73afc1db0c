' Copies prepared asset CSV files from the "data" folder under the working directory to a reader
' location, using either plain file I/O or Shell32 folder objects. OdesliMajetek checks settings,
' disables the main form, shows a marquee progress window and passes a four-item array to the
' background worker. DoWork uses the flag in that array to choose the copy route.
' RunWorkerCompleted closes the progress window, reports the outcome and re-enables the main form.
' The field chyba carries error text from the worker and from CopyFile to the completion handler,
' and a later error overwrites an earlier one.
Imports System.IO
Public Class SendMajetek

  ''' <summary>
  ''' One progress window per SendMajetek object; it is closed either in RunWorkerCompleted or in
  ''' the no-files branch of OdesliMajetek.
  ''' </summary>
  Dim progress As New ZALNOVIA.Progress
  Dim WithEvents BGW1 As New System.ComponentModel.BackgroundWorker
  ''' <summary>
  ''' An empty string means success when RunWorkerCompleted reads it.
  ''' </summary>
  Dim chyba As String = ""

  Private Sub BGW1_DoWork(ByVal sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
    ' e.Argument is the four-item array built in OdesliMajetek(): index 1 is the reader path and
    ' index 3 is the cloud-folder flag as text.
    Dim cesta As String = e.Argument(1)
    Dim dropBox As String = e.Argument(3)

    Try
      ' Strips a trailing "\data" so that cesta names the root folder. For example, "E:\scan\data"
      ' becomes "E:\scan". A path shorter than 5 characters throws here and ends in the Catch
      ' below.
      If cesta.Substring(cesta.Length - 5, 5).ToLower = "\data" Then
        cesta = cesta.Substring(0, cesta.Length - 5)
      End If

      ' dropBox holds "True" or "False", converted from a Boolean in OdesliMajetek; any other text
      ' makes CBool throw, which lands in the Catch.
      If CBool(dropBox) Then
        'export do dropboxu
        If Test_dir(cesta, False) Then

          If Not Test_dir(cesta & "\data", False) Then IO.Directory.CreateDirectory(cesta & "\data")
          If Not Test_dir(cesta & "\archiv", False) Then IO.Directory.CreateDirectory(cesta & "\archiv")
          Dim FolderPodZ = System.IO.Directory.GetCurrentDirectory & "\data"
          Dim FolderPodKam = cesta & "\data"
          If Test_dir(FolderPodZ, False) Then
            ' The two patterns are fetched separately, so only files ending in dm.csv or dhm.csv
            ' are copied.
            Dim Files_dm = IO.Directory.GetFiles(FolderPodZ, "*dm.csv")
            For Each F_p In Files_dm
              ' If one file fails, CopyFile records the error and the loop still goes on to the
              ' next file.
              CopyFile(FolderPodZ, FolderPodKam, Path.GetFileName(F_p))
            Next
            Dim Files_dhm = IO.Directory.GetFiles(FolderPodZ, "*dhm.csv")
            For Each F_p In Files_dhm
              CopyFile(FolderPodZ, FolderPodKam, Path.GetFileName(F_p))
            Next
          End If

        Else
          chyba = "Cesta k uložení majetku do zařízení nenalezena."
        End If
      Else
        'export do readeru
        Dim objShell As New Shell32.Shell()

        If Test_dir(cesta, True) Then
          Dim fSreader As Shell32.Folder = objShell.NameSpace(cesta)
          If Not Test_dir(cesta & "\data", True) Then fSreader.NewFolder("data", System.Reflection.Missing.Value)
          ' fSreader is rebound so that the copies below land inside the data subfolder, not in
          ' the root.
          fSreader = objShell.NameSpace(cesta & "\data")
          Dim FolderPodZ = System.IO.Directory.GetCurrentDirectory & "\data"
          Dim fpody As Shell32.Folder = objShell.NameSpace(FolderPodZ)
          If Not IsNothing(fpody) Then
            'copy Majetky
            Dim Files_dm = IO.Directory.GetFiles(FolderPodZ, "*dm.csv")
            For Each F_p In Files_dm
              fSreader.ParseName(Path.GetFileName(F_p))
              fSreader.CopyHere(F_p, System.Reflection.Missing.Value)
            Next
            Dim Files_dhm = IO.Directory.GetFiles(FolderPodZ, "*dhm.csv")
            For Each F_p In Files_dhm
              fSreader.ParseName(Path.GetFileName(F_p))
              fSreader.CopyHere(F_p, System.Reflection.Missing.Value)
            Next
          End If
        Else
          chyba = "Cesta k uložení majetku do zařízení nenalezena."
        End If
      End If

    Catch ex As Exception
      chyba = "Nahlášena chyba: " + ex.Message
    End Try

  End Sub
  ''' <summary>
  ''' With isShell set, a path exists when Shell NameSpace returns a folder object; otherwise
  ''' Directory.Exists decides.
  ''' </summary>
  Private Function Test_dir(path1 As String, isShell As Boolean) As Boolean
    Dim Vysledek As Boolean = False
    If isShell Then
      Dim objShell As New Shell32.Shell()
      Dim fo_sreader As Shell32.Folder = objShell.NameSpace(path1)
      Vysledek = Not IsNothing(fo_sreader)
    Else
      Vysledek = System.IO.Directory.Exists(path1)
    End If
    Return Vysledek
  End Function
  Private Sub CopyFile(ByVal folderZ As String, ByVal folderKam As String, fileName As String)
    Try
      If File.Exists(folderZ & "\" & fileName) Then
        ' The existing target is deleted first, because File.Copy without an overwrite flag fails
        ' when the target exists.
        If File.Exists(folderKam & "\" & fileName) Then File.Delete(folderKam & "\" & fileName)
        File.Copy(folderZ & "\" & fileName, folderKam & "\" & fileName)
      End If
    Catch ex As Exception
      chyba = "Nahlášena chyba: " + ex.Message
    End Try
  End Sub
  ''' <summary>
  ''' This runs after DoWork returns, including after its Catch has set chyba.
  ''' </summary>
  Private Sub BGW1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
    progress.PB.Style = ProgressBarStyle.Blocks
    progress.Close()
    If chyba <> "" Then
      MessageBox.Show(chyba, "Chyba exportu", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Else
      MessageBox.Show("Dokončeno.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If
    Hlavni.Enabled = True
    Hlavni.Activate()
  End Sub

  Public Sub OdesliMajetek()
    Dim objNastaveni As New ObsluhaNastaveni

    ' And evaluates both checks; if either returns False, nothing is disabled or shown.
    If Not (objNastaveni.Kontr_nastaveni() And objNastaveni.Kontr_ostatni()) Then
      Exit Sub
    End If

    Hlavni.Enabled = False

    progress.ShowIn(ProgressBarStyle.Marquee, "Odeslání majetku", "Odeslání dat majetku a drobného majetku.", "", "")

    ' "*m.csv" covers both dm and dhm names, but also, for example, "xm.csv"; such a file starts
    ' the worker even though nothing gets copied.
    Dim Files_MDM = Directory.GetFileSystemEntries(Directory.GetCurrentDirectory + "\data", "*m.csv")

    Dim obsah(3) As String
    If Files_MDM.Length > 0 Then
      obsah(0) = "SMajetek"
      obsah(1) = Hlavni.LPathSReader.Text
      obsah(2) = Hlavni.LPathSreaderNice.Text
      obsah(3) = Hlavni.RBDropBox.Checked

      BGW1.RunWorkerAsync(obsah)
    Else
      MessageBox.Show("Nenalezen soubor s připraveným seznamem majetku " & ControlChars.NewLine & "- data\*dm.csv ani data\*dhm.csv", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
      ' The worker never starts here, so the progress window opened above has to be closed in this
      ' branch.
      progress.Close()
      Hlavni.Enabled = True
      Hlavni.Activate()
      Exit Sub
    End If

  End Sub
End Class
