' Stand-in for the maker's licence file reader. The project holds no licence format or key, so
' this refuses every licence file and changes nothing.
Public Class KodujMini

    ''' <summary>
    ''' "" when the licence file was read; here always the error text, since no file can be read.
    ''' </summary>
    Public Function NactiLic(soubor As String, produkt As String, icZak As String, platnost As Date, neomezeno As Boolean, editSabl As Boolean, skrytSql As Boolean, zalKarty As Boolean, pocZar As Integer, vytvoreno As String, multiLicence As Boolean) As String
        Return "Licenční soubor " & IO.Path.GetFileName(soubor) & " nelze ověřit."
    End Function

End Class
