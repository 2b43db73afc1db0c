''' <summary>
''' Unit tests for the small helpers: the Crypt round trip and its empty-string results on failure,
''' number and date formatting in Cisla and DateWork, and ListViewColumnSorter on a real ListView.
''' </summary>
Public Class HelperTests
    <Fact>
    Public Sub Crypt_InCryptADeCryptVratiText()
        Dim c As New ZALNOVIA.Crypt
        ' The diacritics check that the round trip keeps non-ASCII characters intact.
        Dim sifra = c.InCrypt("heslo Žluťoučký", "ScanMajetek")
        Assert.NotEqual("", sifra)
        Assert.NotEqual("heslo Žluťoučký", sifra)
        Assert.Equal("heslo Žluťoučký", c.DeCrypt(sifra, "ScanMajetek"))
    End Sub

    <Fact>
    Public Sub Crypt_VraciPrazdnyKdyzNejde()
        Dim c As New ZALNOVIA.Crypt
        ' Both failures return an empty string rather than throwing: input that is not Base64 to
        ' DeCrypt, and a 200-character text to InCrypt.
        Assert.Equal("", c.DeCrypt("není base64!", "ScanMajetek"))
        Assert.Equal("", c.InCrypt(New String("x"c, 200), "ScanMajetek"))
    End Sub

    <Fact>
    Public Sub Cisla_DejCisloADatumProPohodu()
        Dim c As New ZALNOVIA.Cisla
        ' DejCisloPohoda strips spaces and units and writes a dot decimal, and a whole number gets
        ' ".0". DejCisloVypocet gives a comma decimal instead, such as "12,5" and "7,0".
        Assert.Equal("-1234.5", c.DejCisloPohoda("-1 234,5 ks"))
        Assert.Equal("12.0", c.DejCisloPohoda(12))
        Assert.Equal("12,5", c.DejCisloVypocet("12.5 Kč"))
        Assert.Equal("7,0", c.DejCisloVypocet("7"))
        Assert.Equal("2020-09-05", c.DejDatumPohoda(New Date(2020, 9, 5)))
    End Sub

    <Fact>
    Public Sub DateWork_DejDatCisOtociDatum()
        Dim d As New ZALNOVIA.DateWork
        Assert.Equal("20200919", d.Dej_dat_cis("19.09.2020"))
        ' Input that is not two-digit dd.MM.yyyy comes back unchanged.
        Assert.Equal("1.9.2020", d.Dej_dat_cis("1.9.2020"))
    End Sub

    <Fact>
    Public Sub ListViewColumnSorter_SloupecNulaJakoCislaOstatniJakoText()
        Ui.Spust(Sub(slozka)
                     Dim f As New Form, lv As New ListView With {.View = View.Details}, s As New ZALNOVIA.ListViewColumnSorter
                     f.Controls.Add(lv)
                     lv.Columns.Add("Id") : lv.Columns.Add("Název")
                     For Each r In {New String() {"10", "beta"}, New String() {"9", "Gama"}, New String() {"100", "alfa"}}
                         lv.Items.Add(New ListViewItem(r))
                     Next
                     f.Show()
                     lv.ListViewItemSorter = s
                     s.Order = SortOrder.Ascending
                     ' Column 0 is compared as numbers, giving 9, 10, 100; compared as text, the
                     ' order would be 10, 100, 9.
                     lv.Sort()
                     Assert.Equal("9,10,100", String.Join(",", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
                     s.SortColumn = 1
                     s.Order = SortOrder.Descending
                     ' Column 1 is compared as text without regard to case, so descending order
                     ' puts "Gama" before "beta" and "alfa".
                     lv.Sort()
                     Assert.Equal("Gama,beta,alfa", String.Join(",", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text)))
                 End Sub)
    End Sub
End Class
