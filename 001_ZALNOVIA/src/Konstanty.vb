''' <summary>
''' DataZasoby holds one stock record with each data field kept as a String, Konstanty exposes
''' punctuation and spacing fragments as settable instance properties, and KonstantySablon keeps the
''' template field separator as a true constant.
''' </summary>
Public Class DataZasoby
    Public Property Id As String
    Public Property Kod As String
    Public Property Ean As String
    Public Property Typ As String
    Public Property Name As String
    Public Property Sklad As String
    Public Property ObjNazev As String
    Public Property CenaZaMjNakup As String
    Public Property DPHNakup As String
    Public Property CenaZaMjProdej As String
    Public Property DPHProdej As String
    Public Property Mnozstvi As String
    Public Property IdDod As String
    ''' <summary>
    ''' Defaults to 13, which matches the thirteen String properties above, but it is settable and
    ''' nothing here keeps it in step with them.
    ''' </summary>
    Public Property count As Integer = 13

End Class
Public Class Konstanty

    Public Property strednik As String = ";"
    ''' <summary>
    ''' VB string literals have no escape sequences, so this is a single backslash character.
    ''' </summary>
    Public Property separator As String = "\"
    Public Property lomeno As String = "/"
    Public Property podtrzitko As String = "_"
    ''' <summary>
    ''' pomlcka and carka carry their own surrounding spaces, so callers join with them directly.
    ''' </summary>
    Public Property pomlcka As String = " - "
    Public Property mezera As String = " "
    Public Property dvojtecka As String = ":"
    Public Property carka As String = ", "
    Public Property zav_kul_zac As String = "("
    Public Property zav_kul_konec As String = ")"
    Public Property tri_hvezdy As String = " *** "

End Class
Public Module KonstantySablon
    ''' <summary>
    ''' Separates the fields of a template line (see ObsluhaSablona.DejRetezSablona).
    ''' </summary>
    Public Const cDost As String = ";"
End Module
