' Loads, saves and checks the program settings held on the form Hlavni. NactiNast copies two
' arrays obtained from ZpracNast into form fields by fixed index. LoadNastOstatni and
' SaveNastOstatni keep the remaining options as one semicolon-separated line in nastav.csv, so
' both must use the same field order. Kontr_nastaveni and Kontr_ostatni gather every missing value
' through Dopln_text into a single error message and return False when anything is missing.
' PathMDB finds where a Pohoda .mdb data file actually lies.
Imports ZALNOVIA
Imports System.IO

Public Class ObsluhaNastaveni

#Region "Nastaveni - nacteni, ulozeni, kontrola"
    'načtení nastavení
    Public Sub NactiNast()
        Try
            With Hlavni
                Dim zpracNast As New ZpracNast

                ' Each index below fixes which setting a slot holds. Any exception, such as an
                ' array too short for an index, goes to the catch, and fields assigned before the
                ' failure keep their new values.
                .PoleNast = zpracNast.LoadNast()
                .PoleIni = zpracNast.LoadIni(False)

                .PathPohoda = .PoleNast(0)
                .ServerName = .PoleNast(1)
                .Database = .PoleNast(2)
                .NameAdmin = .PoleNast(3)
                .NameUziv = .PoleNast(4)
                .NotMicrosoftPass = .PoleNast(5)
                .BezZalohy = .PoleNast(6)

                .IcZak = .PoleIni(0)
                .PassAdmin = .PoleIni(1)
                .PassUziv = .PoleIni(2)
                .EditSabl = .PoleIni(3)
                .DatPlatnosti = .PoleIni(4)
                .PlatNeomezovat = .PoleIni(5)
                .SkrytSQL = .PoleIni(6)
                .PovolitZalKarty = .PoleIni(7)
                .MultiLicence = .PoleIni(10)
                ' BFirmy is shown only when MultiLicence is true.
                .BFirmy.Visible = .MultiLicence
            End With
        Catch ex As Exception
            MessageBox.Show("Nepodařilo se načíst nastavení." & Chr(13) & Chr(10) & "Zkuste smazat soubor nastav.txt, nastav.ini a nastav.csv a zkuste to znovu.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Public Sub LoadNastOstatni()
        Dim src As String = "nastav.csv"
        ' A missing file or an empty first line leaves every control unchanged, and only the first
        ' line is ever read.
        If File.Exists(src) Then
            Using sr As New StreamReader(src)
                Dim temp As String = sr.ReadLine
                If Not temp = "" Then
                    Dim pole = temp.Split(";")
                    With Hlavni
                        Dim pocet As Int32 = pole.Length

                        ' A field is applied only if the line contains it, so a shorter line still
                        ' loads and the later controls keep their current values; check box fields
                        ' are converted from the text True or False.
                        If pocet > 0 Then .ChBAutomat.Checked = pole(0)
                        If pocet > 1 Then .ChBArchiv.Checked = pole(1)
                        If pocet > 2 Then .ChBCheckZar.Checked = pole(2)
                        If pocet > 3 Then .CBSablona.Text = pole(3)
                        If pocet > 4 Then .ChBVolParam.Checked = pole(4)
                        If pocet > 5 Then .TBVolParam1.Text = pole(5)
                        If pocet > 6 Then .TBVolParam2.Text = pole(6)
                    End With
                End If
            End Using
        End If
    End Sub

    Public Sub SaveNastOstatni()
        Using sw As New StreamWriter("nastav.csv")
            Dim pole$ = ""
            With Hlavni

                ' The field order here must match the indexes that LoadNastOstatni reads back.
                pole = .ChBAutomat.Checked.ToString & ";" & .ChBArchiv.Checked.ToString & ";" & .ChBCheckZar.Checked.ToString & ";" & _
                .CBSablona.Text & ";" & .ChBVolParam.Checked & ";" & .TBVolParam1.Text & ";" & .TBVolParam2.Text
            End With
            sw.WriteLine(pole)
            sw.Flush()
        End Using

    End Sub

    ''' <summary>
    ''' The first call starts the message with a header and a blank line, and each later call adds a
    ''' line break before the new item. For example, two missing items give the header, an empty
    ''' line, then one item per line.
    ''' </summary>
    Private Function Dopln_text(text$, newText$) As String
        If Not text = "" Then
            text = text & Chr(13) & Chr(10)
        Else
            text = "Nenastaveny tyto parametry:" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        End If
        text = text & newText
        Return text
    End Function

    'kontrola celkového nastavení
    Public Function Kontr_nastaveni() As Boolean
        ' The result stays True unless some required value is found missing.
        Kontr_nastaveni = True
        Dim text As String = ""
        With Hlavni

            If .PathPohoda = "" Then text = Dopln_text(text, "Cesta do software Pohoda")
            If .IcZak = "" Then text = Dopln_text(text, "IČ zákazníka")
            If .Database = "" Then text = Dopln_text(text, "Název Databáze")
            If .NameUziv = "" Then text = Dopln_text(text, "Přihlašovací jméno uživatele v sw Pohoda")

            ' A database name without .mdb is treated as SQL Server, so a server name is then
            ' required. The admin name and password are required only when NotMicrosoftPass is
            ' set.
            If Not .Database = "" AndAlso Not .Database.Contains(".mdb") Then
                If .ServerName = "" Then text = Dopln_text(text, "Jméno SQL Serveru")
                If .NotMicrosoftPass And .NameAdmin = "" Then text = Dopln_text(text, "Přihlašovací jméno uživatele do datáze SQL")
                If .NotMicrosoftPass And .PassAdmin = "" Then text = Dopln_text(text, "Přihlašovací heslo uživatele do datáze SQL")
            End If

        End With
        If Not text = "" Then
            MessageBox.Show(text, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
    End Function

    Public Function Kontr_ostatni() As Boolean
        Kontr_ostatni = True
        Dim text As String = ""

        ' Only the communication path label is checked here.
        If Hlavni.LPathSReader.Text = "" Then text = Dopln_text(text, "Není vybrána cesta pro komunikaci")
        If Not text = "" Then
            MessageBox.Show(text, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Tries three folders in turn and returns the first path that exists, or an empty string if
    ''' none does. For example, path1 D:\Pohoda with database x.mdb checks D:\Pohoda\Data\x.mdb,
    ''' then D:\ProgramData\STORMWARE\POHODA\Data\x.mdb, then the same path under C:.
    ''' </summary>
    Public Function PathMDB(path1$, database$) As String
        PathMDB = path1 & "\Data\" & database

        If Not File.Exists(PathMDB) Then
            PathMDB = Path.GetPathRoot(path1) & "ProgramData\STORMWARE\POHODA\Data\" & database
            If Not File.Exists(PathMDB) Then
                PathMDB = "C:\ProgramData\STORMWARE\POHODA\Data\" & database

                If Not File.Exists(PathMDB) Then
                    PathMDB = ""
                End If
            End If
        End If

    End Function
#End Region
End Class
