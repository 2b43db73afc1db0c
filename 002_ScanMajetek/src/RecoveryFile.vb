' Restores a file archived under import\archiv back to the import folder. Hlavni.selFile is
' cleared before the ViewFile dialog and read after it closes, and an empty value means nothing is
' restored. The form stays disabled until the end.
Imports System.IO
Imports System.Data.SqlClient
Imports ZALNOVIA

Public Class RecoveryFile
    Public Sub Recovery()
        Hlavni.Enabled = False
        Dim foldArch = Directory.GetCurrentDirectory() & "\import\archiv"
        Dim foldImp = Directory.GetCurrentDirectory() & "\import"
        Hlavni.selFile = ""
        Dim lc As New LoadData
        Dim vf As New ViewFile(lc.DejSpecFile(foldArch, ".dat", False), False)

        vf.ShowDialog()

        If Not Hlavni.selFile = "" Then
            For i = 0 To Directory.GetFiles(foldArch).Count - 1
                Dim actuFile = CStr(Directory.GetFiles(foldArch).GetValue(i))
                actuFile = IO.Path.GetFileName(actuFile)
                If actuFile = Hlavni.selFile Then
                    Dim destFile = Hlavni.selFile
                    ' The name is cut after its first underscore, so 20_data.dat is restored as
                    ' data.dat, while a name without one is kept unchanged.
                    If destFile.Contains("_") Then destFile = destFile.Substring(destFile.IndexOf("_") + 1)
                    Try
                        ' An existing file of that name in import is replaced. A failure in the
                        ' delete or the copy is shown to the user, and the loop carries on.
                        If File.Exists(foldImp & "\" & destFile) Then File.Delete(foldImp & "\" & destFile)
                        File.Copy(foldArch & "\" & actuFile, foldImp & "\" & destFile)
                        MessageBox.Show("Soubor " & destFile & " byl obnoven. Lze ho znovu načíst.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Catch ex As Exception
                        MessageBox.Show("Chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End If
            Next
        End If

        ' Cleared again so that a later call does not start with a stale choice.
        Hlavni.selFile = ""
        Hlavni.Enabled = True
        Hlavni.Activate()
    End Sub
End Class
