Imports System.IO
Public Class ZpracNast
    Function LoadIni(hideSql As Boolean) As Object 'zpracuje data z *.ini souboru
        Dim line As String
        Dim radka As Integer = 0
        Dim referencness(10) As String 'pole pro data ze *.ini souboru
        Dim vysledek As Boolean 'test standardni 1x spotrebovani
        Dim sifra As Crypt

        ' The path is relative, so it resolves against the current working directory.
        If File.Exists("nastav.ini") Then 'kontrola existence souboru a overeni obsahu
            sifra = New Crypt 'de/kodovaci trida
            referencness(0) = "12345678"
            referencness(1) = ""
            referencness(2) = ""
            referencness(3) = "True"
            referencness(4) = ""
            referencness(5) = "True"
            ' The Boolean is stored as the text "True" or "False".
            referencness(6) = hideSql
            referencness(7) = "False"
            referencness(8) = "False"
            referencness(9) = ""
            referencness(10) = "False"
            'neni dulezite se zobrazenim chyb
            Using sr As New StreamReader("nastav.ini") 'otevreni a cteni dat souboru
                Do While sr.EndOfStream = False 'cita soubor dokud neni konec
                    line = sr.ReadLine 'nacitame radek ze souboru
                    If radka = 0 And line <> "" Then referencness(0) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 1 And line <> "" Then referencness(1) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 2 And line <> "" Then referencness(2) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 3 And line <> "" Then referencness(3) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 4 And line <> "" Then referencness(4) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 5 Then
                        If line <> "" Then
                            referencness(5) = sifra.DeCrypt(line, Application.ProductName)
                        Else
                            ' An empty sixth line is read as True, the same as its default.
                            referencness(5) = True
                        End If
                    End If
                    If radka = 6 And line <> "" Then referencness(6) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 7 And line <> "" Then referencness(7) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 8 And line <> "" Then referencness(8) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 9 And line <> "" Then referencness(9) = sifra.DeCrypt(line, Application.ProductName)
                    If radka = 10 And line <> "" Then referencness(10) = sifra.DeCrypt(line, Application.ProductName)
                    radka += 1 'pocitadlo radku
                Loop
            End Using
            ' The licence date check runs only when index 4 holds text. That text must parse with
            ' CDate and index 5 must parse with CBool.
            Dim kontLic As KontrLicence = New KontrLicence 'vytvoreni instaance testu licence a datumu
            'zmena,pridani po jednom uziti pro standard
            'kontr datumu nic neresi, uzivatel muze zmenit.
            If Not referencness(4).Equals("") Then vysledek = kontLic.TesDatumStanLic(CDate(referencness(4)), CBool(referencness(5)))
        End If
        ' If nastav.ini is missing, no defaults are set and every entry is Nothing.
        Return referencness
    End Function 'LoadIni

    Function LoadNast() As Object 'data z *.txt souboru nastaveni
        Dim nastaveni(10) As String 'zde jsou ulozena data uzivatele
        If File.Exists("nastav.txt") Then 'kontrola existence souboru
            Using sr As New StreamReader("nastav.txt")
                ' Only the first line of the file is read.
                Dim radek As String = sr.ReadLine
                If radek <> "" Then 'test zda radek obsahuje data
                    ' Values must not contain a semicolon, or later fields shift. For example,
                    ' "a;b;c" fills indexes 0 to 2, and the rest stay Nothing.
                    Dim polozky As String() = radek.Split(";")
                    Dim pocet As Integer = polozky.Length
                    If pocet > 0 Then nastaveni(0) = polozky(0)
                    If pocet > 1 Then nastaveni(1) = polozky(1)
                    If pocet > 2 Then nastaveni(2) = polozky(2)
                    If pocet > 3 Then nastaveni(3) = polozky(3)
                    If pocet > 4 Then nastaveni(4) = polozky(4)
                    If pocet > 5 Then nastaveni(5) = polozky(5)
                    If pocet > 6 Then nastaveni(6) = polozky(6)
                    If pocet > 7 Then nastaveni(7) = polozky(7)
                    If pocet > 8 Then nastaveni(8) = polozky(8)
                    If pocet > 9 Then nastaveni(9) = polozky(9)
                    If pocet > 10 Then nastaveni(10) = polozky(10)
                End If
            End Using
        End If
        Return nastaveni
    End Function 'LoadNast

    Sub SaveIni(ByVal pole As Object) 'uloz.nastaveni do souboru *.ini
        Dim sifra As Crypt
        sifra = New Crypt 'de/kodovaci trida
        Using sw As New StreamWriter("nastav.ini")
            For i As Object = 0 To pole.length - 1
                ' Each element goes on its own line in index order, because LoadIni matches values
                ' to slots by line position.
                sw.WriteLine(sifra.InCrypt(pole(i), Application.ProductName)) 'ulozi zasifrovanou radku
            Next
        End Using
    End Sub 'SaveIni

    Sub SaveNast(ByVal pole As Object) 'uloz nastaveni do souboru *txt
        Using sw As New StreamWriter("nastav.txt")
            Dim radek As String = ""
            For i As Integer = 0 To pole.length - 1
                ' Fields are joined with no trailing separator, so {"a","b"} is written as "a;b".
                radek = radek & pole(i)
                If i <> pole.length - 1 Then radek = radek & ";"
            Next
            sw.WriteLine(radek)
            sw.Flush()
        End Using
    End Sub 'SaveNast

End Class 'ZpracNast
