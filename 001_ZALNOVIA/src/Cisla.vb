Public Class Cisla
    ''' <summary>
    ''' Keeps only digits, minus, comma and dot, then makes the dot the decimal mark. For example "1
    ''' 234,5 ks" gives "1234.5" and "12" gives "12.0". Nothing or text with no kept character gives
    ''' "".
    ''' </summary>
    Public Function DejCisloPohoda(number As Object) As String
        Dim control As String = ""
        If Not IsNothing(number) Then
            Dim nt As String = number.ToString
            For index = 0 To nt.ToString.Length - 1
                If IsNumeric(nt.Substring(index, 1)) = True Or nt.Substring(index, 1) = "-" Or nt.Substring(index, 1) = "," Or nt.Substring(index, 1) = "." Then
                    control &= nt.Substring(index, 1)
                End If
            Next
        End If
        control = Replace(control, " ", "")
        control = Replace(control, ",", ".")
        If Not control = "" Then
            If Not control.Contains(".") Then
                ' A dot is always present in non-empty output, so whole numbers still show a
                ' decimal part.
                control &= ".0"
            End If
        End If
        Return control
    End Function
    ''' <summary>
    ''' Same filter as DejCisloPohoda, but the comma is the decimal mark: "12.5" gives "12,5" and
    ''' "7" gives "7,0".
    ''' </summary>
    Public Function DejCisloVypocet(number As Object) As String
        Dim control As String = ""
        If Not IsNothing(number) Then
            Dim nt As String = number.ToString
            For index = 0 To nt.Length - 1
                If IsNumeric(nt.Substring(index, 1)) = True Or nt.Substring(index, 1) = "-" Or nt.Substring(index, 1) = "," Or nt.Substring(index, 1) = "." Then
                    control &= nt.Substring(index, 1)
                End If
            Next
        End If
        control = Replace(control, " ", "")
        control = Replace(control, ".", ",")
        If Not control = "" Then
            If Not control.Contains(",") Then
                control &= ",0"
            End If
        End If
        Return control
    End Function
    Public Function DejDatumPohoda(datum As Date) As String
        ' Built from parts, so the output does not depend on the current culture's date format.
        ' For example 19 Sep 2020 gives "2020-09-19".
        Dim control As String = datum.Year & "-" & datum.Month.ToString("D2") & "-" & datum.Day.ToString("D2")
        Return control
    End Function
End Class
