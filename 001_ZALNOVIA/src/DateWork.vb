''' <summary>
''' Reorders a ten-character day.month.year date by fixed positions, and passes other lengths
''' through unchanged.
''' </summary>
Public Class DateWork
    Public Function Dej_dat_cis(dat As String) As String
        'vrátí číselný string 20200919 z textového stringu 19.09.2020
        If dat.Length = 10 Then
            Return dat.Substring(6) & dat.Substring(3, 2) & dat.Substring(0, 2)
        Else
            Return dat
        End If
    End Function
End Class
