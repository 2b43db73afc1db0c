' Stand-in for the maker's licence info sender. It sends nothing: it writes what it would send
' as one line into info.txt in the given folder.
Public Class Info

    Public Sub PosliInfo(icZak As String, polozky() As String, cesta As String)
        IO.File.AppendAllText(IO.Path.Combine(cesta, "info.txt"), Now.ToString("s") & ";" & icZak & ";" & String.Join(";", polozky) & vbCrLf)
    End Sub

End Class
