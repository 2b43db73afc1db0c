''' <summary>
''' Works with text files that hold one record a line, its fields split by ";" and keyed by the
''' first field (e.g. data\firmy.txt: IČ;name;database). In every member, hlasit tells the user
''' what went wrong, and vytvorit makes a missing file (with its folder) first.
''' </summary>
Public Class FileWork

    ''' <summary>
    ''' True when no line of the file has key as its first field. A missing file holds no keys.
    ''' </summary>
    Public Function isNewKey(key As String, file As String, hlasit As Boolean, vytvorit As Boolean) As Boolean
        If vytvorit Then Vytvor(file)
        If Not IO.File.Exists(file) Then Return True
        For Each radek In IO.File.ReadAllLines(file)
            If radek <> "" AndAlso Get_pole(radek)(0) = key Then
                If hlasit Then MessageBox.Show("Záznam s číslem " & key & " již existuje.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Joins the fields into one line.
    ''' </summary>
    Public Function Get_retez(pole As List(Of String)) As String
        Return String.Join(";", pole)
    End Function

    ''' <summary>
    ''' Splits a line into its fields.
    ''' </summary>
    Public Function Get_pole(radek As String) As String()
        Return radek.Split(";"c)
    End Function

    ''' <summary>
    ''' Adds the line at the end of the file.
    ''' </summary>
    Public Sub Save_to_file(file As String, radek As String, hlasit As Boolean, vytvorit As Boolean)
        Try
            If vytvorit Then Vytvor(file)
            IO.File.AppendAllText(file, radek & vbCrLf)
        Catch ex As Exception
            Chyba(ex, hlasit)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the line in place of the lines whose first field is key.
    ''' </summary>
    Public Sub Replace_to_file(file As String, key As String, radek As String, hlasit As Boolean)
        Prepis(file, key, radek, hlasit)
    End Sub

    ''' <summary>
    ''' Removes the lines whose first field is key.
    ''' </summary>
    Public Sub Delete_row(file As String, key As String, hlasit As Boolean)
        Prepis(file, key, Nothing, hlasit)
    End Sub

    ''' <summary>
    ''' True when the file is missing or holds no text.
    ''' </summary>
    Public Function EmptyFile(file As String) As Boolean
        Return Not IO.File.Exists(file) OrElse IO.File.ReadAllText(file).Trim() = ""
    End Function

    ''' <summary>
    ''' Reads an identification from a scanner file name: the name without its extension is split
    ''' by "_", and the text after the marker of the segment that starts with it is given back
    ''' ("20201019101010_#reader1_$12345678.dat" gives "12345678" for "$"), "" where there is none.
    ''' </summary>
    Public Function DejIdentifikaci(nazFile As String, znak As Char) As String
        Dim udaj As String = ""
        For Each cast In IO.Path.GetFileNameWithoutExtension(nazFile).Split("_"c)
            If cast.Length > 0 AndAlso cast(0) = znak Then udaj = cast.Substring(1)
        Next
        Return udaj
    End Function

    Private Sub Prepis(file As String, key As String, radek As String, hlasit As Boolean)
        Try
            Dim radky As New List(Of String)
            For Each r In IO.File.ReadAllLines(file)
                If r <> "" AndAlso Get_pole(r)(0) = key Then
                    If radek IsNot Nothing Then radky.Add(radek)
                Else
                    radky.Add(r)
                End If
            Next
            IO.File.WriteAllLines(file, radky)
        Catch ex As Exception
            Chyba(ex, hlasit)
        End Try
    End Sub

    Private Sub Vytvor(file As String)
        If Not IO.File.Exists(file) Then
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
            IO.File.WriteAllText(file, "")
        End If
    End Sub

    Private Sub Chyba(ex As Exception, hlasit As Boolean)
        If hlasit Then MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
