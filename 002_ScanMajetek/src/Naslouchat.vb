Imports Shell32
''' <summary>
''' Watch window. A BackgroundWorker polls the device folder, and when a .dat file appears the
''' window closes and the main form starts an automatic import.
''' </summary>
Public Class Naslouchat
    Private konec As Boolean = False
    Private newFile As Boolean = False
    ''' <summary>
    ''' Sets newFile once any item name contains ".dat", ignoring case. It never clears the flag;
    ''' only Load, BKonec and the completion after a stop do.
    ''' </summary>
    Private Sub SeeFile()
        If path1 <> "" Then
            Try
                If dropBox Then
                    For i = 0 To System.IO.Directory.GetFiles(path1).Count - 1
                        Dim polozka As String = System.IO.Directory.GetFiles(path1).GetValue(i)
                        Dim soubor As String = polozka.Substring(polozka.LastIndexOf("\") + 1)
                        If soubor.ToLower.Contains(".dat") Then
                            newFile = True
                        End If
                    Next
                Else
                    Dim shell As New Shell32.Shell()
                    Dim sdilfolder As Shell32.Folder = shell.NameSpace(path1)
                    For Each item As FolderItem In sdilfolder.Items()
                        Dim soubor As String = item.Name
                        If soubor.ToLower.Contains(".dat") Then
                            newFile = True
                        End If
                    Next
                End If


            Catch ex As Exception
                MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Waits up to cas seconds in 100 ms steps, pulsing the label and polling for files. It ends
    ''' early when konec is set.
    ''' </summary>
    Private Sub Wait(ByVal cas As Integer)
        Dim ted As DateTime = DateTime.Now
        Dim konecCekani = ted.AddSeconds(cas)
        Dim velikost As Integer = 10
        Dim cykler As Integer = 1
        Dim zvetsovat As Boolean = True
        While ted < konecCekani
            ted = DateTime.Now
            System.Threading.Thread.Sleep(100)
            ' Every third 100 ms step (about 0.3 s) the font changes by one point between 10 and
            ' 30 and the folder is checked. One full grow-and-shrink cycle is 40 steps, about 12
            ' s.
            If cykler > 2 Then
                BGW1.ReportProgress(velikost)
                If zvetsovat Then
                    velikost = velikost + 1
                Else
                    velikost = velikost - 1
                End If
                If velikost = 30 Then zvetsovat = False
                SeeFile()
                If newFile Then konec = True
                If velikost = 10 Then zvetsovat = True
                cykler = 0
            End If
            cykler = cykler + 1
            If konec Then ted = konecCekani
        End While
    End Sub

    ''' <summary>
    ''' Clearing newFile makes the closing handler restore the user's settings instead of starting
    ''' an import. The cancel also clears a file that the worker finds after this click.
    ''' </summary>
    Private Sub BKonec_Click(sender As Object, e As EventArgs) Handles BKonec.Click
        konec = True
        newFile = False
        BGW1.CancelAsync()

    End Sub

    Private Sub Naslouchat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        newFile = False
        With Hlavni
            ' The user's checkbox state is saved only on a manual start. After an automatic import
            ' the earlier saved values stay, so they can be restored later.
            If Not .newFile Then
                .saveAutomat = .ChBAutomat.Checked
                .saveZarizeni = .ChBCheckZar.Checked

            Else
                Me.WindowState = FormWindowState.Minimized
                Dim dlgNewFile As New Message("Byla přenesena data ...")
                dlgNewFile.Show()

            End If
            konec = False
            Hlavni.newFile = False
            .WindowState = FormWindowState.Minimized
            .Visible = False
            Dim arguments(1) As String
            Dim cesta As String = .LPathSReader.Text


            If cesta.Substring(cesta.Length - 5, 5).ToLower <> "\data" Then
                cesta = cesta & "\data"
            End If
            arguments(0) = cesta
            ' The Boolean is stored as "True"/"False" in the string array and converted back in
            ' DoWork.
            arguments(1) = .RBDropBox.Checked
            BGW1.RunWorkerAsync(arguments)
        End With
    End Sub

    Private Sub Naslouchat_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        konec = True

        With Hlavni
            .Visible = True
            ' miniClose is set only when the worker closed the window. Together with a found file
            ' this forces automatic mode without device selection and starts the import at once.
            If miniClose And newFile Then
                'reakce na automatickou akci
                .ChBAutomat.Checked = True
                .ChBCheckZar.Checked = False
                'hned pusti nacitani dat
                ' PerformClick does nothing on a disabled form, and Mono keeps the owner of a modal
                ' dialog disabled until ShowDialog returns.
                .Enabled = True
                .BNacteniDat.PerformClick()
            Else
                'normální reakce
                .ChBAutomat.Checked = .saveAutomat
                .ChBCheckZar.Checked = .saveZarizeni
                .WindowState = FormWindowState.Maximized
                .newFile = False
            End If

        End With
        miniClose = False
    End Sub

    Private miniClose As Boolean = False
    Private WithEvents BGW1 As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
    Private path1 As String
    Private dropBox As Boolean
    Private Sub BGW1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
        path1 = e.Argument(0)
        dropBox = e.Argument(1)
        ' Each Wait lasts up to 100 s. The loop ends once konec is set, by a found file, the
        ' button or closing the window.
        While Not (konec)
            Wait(100)
        End While
    End Sub

    ''' <summary>
    ''' Runs on the UI thread: the label takes the font size that Wait reports, and the old font is
    ''' released.
    ''' </summary>
    Private Sub BGW1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BGW1.ProgressChanged
        Dim stary As Drawing.Font = LSledovat.Font
        LSledovat.Font = New Drawing.Font("Microsoft Sans Serif", e.ProgressPercentage, Drawing.FontStyle.Bold Or Drawing.FontStyle.Underline)
        stary.Dispose()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after polling stops. It hands the result to Hlavni before closing,
    ''' because the closing handler reads it. A stop pressed meanwhile wins over a found file.
    ''' </summary>
    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        If BGW1.CancellationPending Then newFile = False
        Hlavni.newFile = newFile
        miniClose = True
        Me.Close()
    End Sub
End Class
