''' <summary>
''' Dialog that either renames a template or copies it under a new name, in the same file that
''' SablNast uses. ShowIn must be called first: it stores the action, type and old name, fills the
''' text box and opens the form modally. On OK, renaming rewrites every line through the scratch
''' file with field 1 replaced. Copying scans for the old record, rebuilds it with the new name and
''' passes it to SablNast.SaveSablona. Success raises CloseFormOk with the new name before closing,
''' and every close raises CloseForm.
''' </summary>
Public Class SablRename
    Dim akce As String
    Dim oldName As String
    Dim typ As String

    Dim soubor As String = "\data\nast_imp.txt"
    Dim soubor2 As String = "\data\2nast_imp.txt"


    ''' <summary>
    ''' Raised only on success, and before Me.Close, so listeners see it ahead of CloseForm.
    ''' </summary>
    Public Event CloseFormOk(newNameSablony As String) 'událost, která se vyvolá když se uzavře formulář
    Public Event CloseForm() 'událost, která se vyvolá když se uzavře formulář

    Public Sub ShowIn(proved As String, typSabl As String, nameSabl As String)
        akce = proved
        TBNewName.Text = nameSabl
        oldName = nameSabl
        typ = typSabl
        ' ShowDialog blocks until the form closes, so ShowIn returns only after any events have
        ' fired.
        Me.ShowDialog()
    End Sub

    Private Sub SablRename_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        RaiseEvent CloseForm()
    End Sub

    Private Sub BStorno_Click(sender As Object, e As EventArgs) Handles BStorno.Click
        Me.Close()
    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        If TBNewName.Text <> "" Then
            Dim soubor As String = IO.Directory.GetCurrentDirectory & Me.soubor
            Dim soubor2 As String = IO.Directory.GetCurrentDirectory & Me.soubor2
            Dim sablona As New SablNast
            ' When the file is absent, the click does nothing and the form stays open.
            If IO.File.Exists(soubor) Then
                If akce = "renam" Then
                    ' Keeping the old name is allowed and just rewrites the file unchanged. Any
                    ' other name already stored for this type is refused.
                    If TBNewName.Text <> oldName And Not sablona.SablonaNeni(typ, TBNewName.Text) Then
                        MessageBox.Show("Šablona s tímto názvem již existuje, nelze ji uložit.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Close()
                    ElseIf Not TBNewName.Text.Contains(cDost) Then
                        Using sr = New IO.StreamReader(soubor)
                            Using sw As New IO.StreamWriter(soubor2)
                                While Not sr.EndOfStream
                                    Dim zaz As String = sr.ReadLine
                                    Dim rozd = zaz.Split(cDost)
                                    If rozd(1) = oldName And rozd(0) = typ Then
                                        rozd(1) = TBNewName.Text
                                    End If
                                    zaz = ""
                                    ' Joins the fields back with cDost between them. A line split
                                    ' into three fields gets two separators again, so fields
                                    ' beyond the name survive.
                                    For x As Integer = 0 To rozd.length - 1 Step 1
                                        zaz = zaz & rozd(x)
                                        If rozd.length - 1 <> x Then
                                            zaz = zaz & cDost
                                        End If
                                    Next

                                    sw.WriteLine(zaz)
                                End While
                            End Using

                        End Using
                        IO.File.Delete(soubor)
                        Rename(soubor2, soubor)
                        MessageBox.Show("Název šablony byl změněn.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        RaiseEvent CloseFormOk(TBNewName.Text)
                        Me.Close()
                    Else
                        MessageBox.Show("Šablona obsahuje nepovolený znak '" & cDost & "'.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Close()
                    End If
                End If


                ' This is checked after the rename branch too, but akce holds one value, so at
                ' most one branch acts.
                If akce = "kopie" Then
                    If TBNewName.Text <> "" Then
                        Dim veta As String = ""
                        Dim jeIden As Boolean = False
                        Using sr = New IO.StreamReader(soubor)
                            While Not sr.EndOfStream
                                Dim zaz As String = sr.ReadLine
                                Dim rozd = zaz.Split(cDost)
                                ' Typing the old name itself also sets jeIden, because the old
                                ' record matches too, so a copy to the same name is refused.
                                If rozd(1) = TBNewName.Text And rozd(0) = typ Then
                                    jeIden = True
                                End If
                                If rozd(1) = oldName And rozd(0) = typ Then
                                    rozd(1) = TBNewName.Text
                                    zaz = ""
                                    For x As Integer = 0 To rozd.length - 1 Step 1
                                        If x <> 0 Then zaz = zaz & cDost
                                        zaz = zaz & rozd(x)
                                    Next

                                    veta = zaz
                                End If
                            End While
                        End Using

                        If jeIden Then
                            MessageBox.Show("Šablona s tímto názvem již existuje, nelze ji uložit.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            ' If no line held the old name, veta stays empty and the form closes
                            ' with no message and no event.
                            If veta <> "" Then
                                sablona.SaveSablona(sablona.typ, TBNewName.Text, akce, veta)
                                RaiseEvent CloseFormOk(TBNewName.Text)
                            End If
                        End If
                        Me.Close()
                    Else
                        MessageBox.Show("Nebyl zadán mázev nové šablony.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Close()
                    End If
                End If

            End If
        Else
            MessageBox.Show("Není zadán nový název šablony.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End If

    End Sub
End Class
