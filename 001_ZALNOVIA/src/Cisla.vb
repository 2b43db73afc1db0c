''' <summary>
''' Turns values into number and date text in two forms: the Pohoda form uses a dot as the decimal
''' separator and yyyy-MM-dd dates, and the Vypocet form uses a comma. The number methods call
''' ToString, keep only single digits, '-', ',' and '.', unify the separator and add a zero decimal
''' if none is present. For example, 42 gives "42.0" or "42,0", and "-3,5" gives "-3.5". Nothing
''' yields an empty string without the suffix. Dates get zero-padded months and days, so 9 March
''' 2021 gives "2021-03-09".
''' </summary>
Public Class Cisla
    Public Function DejCisloPohoda(number As Object) As String
        Dim vysledek As String = ""
        If Not IsNothing(number) Then
            Dim nt As String = number.ToString
            For index = 0 To nt.Length - 1
                If IsNumeric(nt.Substring(index, 1)) = True Or nt.Substring(index, 1) = "-" Or nt.Substring(index, 1) = "," Or nt.Substring(index, 1) = "." Then
                    vysledek &= nt.Substring(index, 1)
                End If
            Next
        End If
        vysledek = Replace(vysledek, " ", "")
        vysledek = Replace(vysledek, ",", ".")
        If Not vysledek = "" Then
            If Not vysledek.Contains(".") Then
                vysledek &= ".0"
            End If
        End If
        Return vysledek
    End Function
    Public Function DejCisloVypocet(number As Object) As String
        Dim vysledek As String = ""
        If Not IsNothing(number) Then
            Dim nt As String = number.ToString
            For index = 0 To nt.Length - 1
                If IsNumeric(nt.Substring(index, 1)) = True Or nt.Substring(index, 1) = "-" Or nt.Substring(index, 1) = "," Or nt.Substring(index, 1) = "." Then
                    vysledek &= nt.Substring(index, 1)
                End If
            Next
        End If
        vysledek = Replace(vysledek, " ", "")
        vysledek = Replace(vysledek, ".", ",")
        If Not vysledek = "" Then
            If Not vysledek.Contains(",") Then
                vysledek &= ",0"
            End If
        End If
        Return vysledek
    End Function
    Public Function DejDatumPohoda(datum As Date) As String
        Dim vysledek As String = datum.Year & "-" & datum.Month.ToString("D2") & "-" & datum.Day.ToString("D2")
        Return vysledek
    End Function
End Class
