''' <summary>
''' Stores named settings templates as lines of a text file in the data folder under the current
''' directory. cDost splits each line into a type in field 0, a template name in field 1 and any
''' further fields. Lookups read the file line by line and match on both of the first two fields.
''' Deletion and overwrite copy every line to a scratch file, skipping or replacing the matches,
''' then delete the original and rename the copy over it. SaveSablona checks existence with
''' SablonaNeni, then either appends the line or, after confirmation, overwrites it through
''' NahradRadek.
''' </summary>
Public Class SablNast

    ''' <summary>
    ''' Every method puts IO.Directory.GetCurrentDirectory in front of this path, so the file
    ''' follows the working directory rather than the program folder.
    ''' </summary>
    Dim soubor As String = "\data\nast_imp.txt"
    Dim soubor2 As String = "\data\2nast_imp.txt"

    Public Property typ As String

    Public Function DejNum(txt As String) As Integer
        Dim num As Integer = 0 'Set your integer to zero.
        ' IsNumeric accepts decimals and CInt rounds them to even, so "2.5" gives 2 and "3.5"
        ' gives 4; non-numeric text gives 0.
        If IsNumeric(txt) Then  'Check to see if TextBox contents are numeric.
            num = CInt(txt)   'Assign TextBox contents to Integer.
            Return num
        Else
            num = 0
            Return num
        End If
    End Function

    Public Sub DejTyp(txt As String)
        typ = txt
    End Sub

    ''' <summary>
    ''' Every line that matches both type and name is dropped, duplicates included. Nothing changes
    ''' if the user declines or the file is missing.
    ''' </summary>
    Public Sub DelSabl(typ As String, nameSablona As String)
        If DialogResult.Yes = MessageBox.Show("Opravdu si přejete smazat šablonu?", "Potvrzení", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
            Dim cesta As String = IO.Directory.GetCurrentDirectory & soubor
            Dim cesta2 As String = IO.Directory.GetCurrentDirectory & soubor2
            If IO.File.Exists(cesta) Then
                Using sr = New IO.StreamReader(cesta)
                    Using sw As New IO.StreamWriter(cesta2)
                        While Not sr.EndOfStream
                            Dim zaz As String = sr.ReadLine
                            Dim rozd = zaz.Split(cDost)
                            ' Each line needs at least one cDost, or reading rozd(1) throws.
                            If rozd(0) = typ And rozd(1) = nameSablona Then

                            Else
                                sw.WriteLine(zaz)
                            End If
                        End While
                    End Using
                End Using
                IO.File.Delete(cesta)
                Rename(cesta2, cesta)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The key comes from the first two fields of newRetez itself, so that string must carry the
    ''' type and name it replaces. Each matching line is swapped whole for it, and all other lines
    ''' are copied unchanged.
    ''' </summary>
    Private Sub NahradRadek(newRetez As String)
        Dim cesta As String = IO.Directory.GetCurrentDirectory & soubor
        Dim cesta2 As String = IO.Directory.GetCurrentDirectory & soubor2

        If IO.File.Exists(cesta) Then
            Using sr = New IO.StreamReader(cesta)
                Using sw As New IO.StreamWriter(cesta2)
                    While Not sr.EndOfStream
                        Dim zaz As String = sr.ReadLine
                        Dim rozd = zaz.Split(cDost)
                        Dim rozd2 = newRetez.Split(cDost)
                        If rozd(0) = rozd2(0) And rozd(1) = rozd2(1) Then
                            zaz = newRetez
                        End If
                        sw.WriteLine(zaz)
                    End While
                End Using
            End Using

            IO.File.Delete(cesta)
            Rename(cesta2, cesta)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when no line matches both type and name, and also when the file does not exist.
    ''' The loop keeps reading after a match.
    ''' </summary>
    Public Function SablonaNeni(typ As String, nameSablona As String) As Boolean
        Dim neni As Boolean = True
        Dim cesta As String = IO.Directory.GetCurrentDirectory & soubor
        If IO.File.Exists(cesta) Then
            Using sr = New IO.StreamReader(cesta)
                While Not sr.EndOfStream
                    Dim zaz As String = sr.ReadLine
                    Dim rozd = zaz.Split(cDost)
                    If rozd(0) = typ And rozd(1) = nameSablona Then
                        neni = False
                    End If
                End While
            End Using
        End If

        Return neni
    End Function

    ''' <summary>
    ''' Returns a String array of the names for the type, in file order. With no match, the one slot
    ''' from the declaration stays Nothing, so callers get length 1 rather than 0.
    ''' </summary>
    Public Function DejSeznamSablon(typ As String)
        Dim ulozeno = IO.Directory.GetCurrentDirectory & soubor
        Dim pom(0) As String
        Dim i As Integer = 0
        If IO.File.Exists(ulozeno) Then
            Using sr1 = New IO.StreamReader(ulozeno)
                While Not sr1.EndOfStream
                    Dim zaz As String = sr1.ReadLine
                    Dim rozd = zaz.Split(cDost)
                    If typ = rozd(0) Then
                        ReDim Preserve pom(i)
                        pom(i) = rozd(1)
                        i = i + 1
                    End If
                End While
            End Using
        End If
        Return pom
    End Function

    ''' <summary>
    ''' Returns the whole stored line, not only the settings. With duplicates the last match wins,
    ''' and an empty string means not found.
    ''' </summary>
    Public Function LoadSablona(typ As String, nameSablona As String) As String
        Dim ulozeno = IO.Directory.GetCurrentDirectory & soubor
        Dim retez As String = ""
        If IO.File.Exists(ulozeno) Then
            Using sr1 = New IO.StreamReader(ulozeno)
                While Not sr1.EndOfStream
                    Dim zaz As String = sr1.ReadLine
                    Dim rozd = zaz.Split(cDost)
                    If rozd(0) = typ And rozd(1) = nameSablona Then
                        retez = zaz
                    End If
                End While
            End Using
        End If
        Return retez
    End Function

    ''' <summary>
    ''' veta is written as given, while existence is checked with typ and nameSablona. The first two
    ''' fields of veta must equal those values for the overwrite path to find its line.
    ''' </summary>
    Public Sub SaveSablona(typ As String, nameSablona As String, akce As String, veta As String)
        Dim soubor As String = IO.Directory.GetCurrentDirectory & Me.soubor
        Try
            ' A name that holds cDost would split into an extra field and shift every later field
            ' when the line is read back.
            If Not nameSablona.Contains(cDost) Then
                If SablonaNeni(typ, nameSablona) Then
                    If akce = "kopie" Then

                    End If
                    Using sw1 As New IO.StreamWriter(soubor, True)
                        sw1.WriteLine(veta)
                    End Using
                    MessageBox.Show("Šablona uložena.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' A copy never overwrites: with akce "kopie", an existing name only reports an
                    ' error.
                    If akce <> "kopie" Then
                        Dim vysl As Integer = MessageBox.Show("Šablona již existuje, přejete si ji přepsat?", "Dotaz", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If vysl = vbYes Then
                            NahradRadek(veta)
                            MessageBox.Show("Šablona uložena.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show("Šablona nebyla uložena.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        MessageBox.Show("Šablona již existuje.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                End If
            Else
                MessageBox.Show("Šablona obsahuje nepovolený znak '" & cDost & "'", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception 'Všechny chryby
            ' Any exception from the file work ends here and is shown as a message instead of
            ' propagating.
            MessageBox.Show(ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub
End Class
