Imports System.Xml.Linq
Imports ZALNOVIA

''' <summary>
''' The library's calls to the accounting program, each run from a form as its caller runs it,
''' against the pohoda.exe stand-in (stubs/Pohoda) with agenda files written here.
''' </summary>
Public Class PohodaTests
    ''' <summary>
    ''' Declares every prefix that the agenda files and the helpers below use, so each written
    ''' agenda parses as namespaced XML with the declarations on its &lt;agenda&gt; root.
    ''' </summary>
    Const Ns As String = "xmlns:lStk=""http://www.stormware.cz/schema/version_2/list_stock.xsd"" xmlns:stk=""http://www.stormware.cz/schema/version_2/stock.xsd"" " &
        "xmlns:typ=""http://www.stormware.cz/schema/version_2/type.xsd"" xmlns:lst=""http://www.stormware.cz/schema/version_2/list.xsd"" " &
        "xmlns:lAdb=""http://www.stormware.cz/schema/version_2/list_addBook.xsd"" xmlns:adb=""http://www.stormware.cz/schema/version_2/addressbook.xsd"" " &
        "xmlns:sto=""http://www.stormware.cz/schema/version_2/store.xsd"" xmlns:lCon=""http://www.stormware.cz/schema/version_2/list_contract.xsd"" " &
        "xmlns:con=""http://www.stormware.cz/schema/version_2/contract.xsd"" xmlns:vyd=""http://www.stormware.cz/schema/version_2/vydejka.xsd"" " &
        "xmlns:inv=""http://www.stormware.cz/schema/version_2/invoice.xsd"" xmlns:vch=""http://www.stormware.cz/schema/version_2/voucher.xsd"" " &
        "xmlns:pro=""http://www.stormware.cz/schema/version_2/prodejka.xsd"""

    ''' <summary>
    ''' Makes the work folders, and a Pohoda folder holding pohoda.exe and the database "firma" with
    ''' the agenda files given as name, items, name, items...
    ''' </summary>
    Private Shared Function Pohoda(ParamArray agendy As String()) As String
        ' The request, response and data folders are made relative to the current directory, where
        ' the library reads and writes them, as the later tests on "xml" and "data" paths show.
        For Each d In {"xml", "xml/response", "data"}
            Directory.CreateDirectory(d)
        Next
        ' A new folder on each call, so each test gets its own program folder.
        Dim cesta = Ui.NovaSlozka()
        ' pohoda.exe is copied from the test output folder, so the library finds the program in
        ' the folder it is given.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pohoda.exe"), Path.Combine(cesta, "pohoda.exe"))
        Dim db = Path.Combine(cesta, "Data", "firma")
        Directory.CreateDirectory(db)
        ' The arguments come in pairs, so Pohoda("stock", x) writes Data/firma/stock.xml as
        ' <agenda …>x</agenda>. An odd count would throw on agendy(i + 1).
        For i = 0 To agendy.Length - 1 Step 2
            File.WriteAllText(Path.Combine(db, agendy(i) & ".xml"), "<agenda " & Ns & ">" & agendy(i + 1) & "</agenda>")
        Next
        Return cesta
    End Function

    ''' <summary>
    ''' One stock card. The supplier id is always 7, which the address and movement tests use as the
    ''' supplier.
    ''' </summary>
    Private Shared Function Karta(id As Integer, kod As String, nazev As String, sklad As String, pocet As Integer) As String
        Return $"<lStk:stock><stk:stockHeader><stk:id>{id}</stk:id><stk:code>{kod}</stk:code><stk:name>{nazev}</stk:name>" &
            $"<stk:storage><typ:ids>{sklad}</typ:ids></stk:storage><stk:supplier><typ:id>7</typ:id></stk:supplier><stk:count>{pocet}</stk:count></stk:stockHeader></lStk:stock>"
    End Function

    ''' <summary>
    ''' One document of kind druh with prefix p, holding one item for stock card 1 in store sklad.
    ''' Its fixed date lies inside the range later passed to dejPohyby.
    ''' </summary>
    Private Shared Function Doklad(p As String, druh As String, sklad As String, mnozstvi As Integer) As String
        Return $"<{p}:{druh}><{p}:{druh}Header><{p}:date>2024-03-05</{p}:date></{p}:{druh}Header><{p}:{druh}Detail><{p}:{druh}Item>" &
            $"<{p}:text>{druh}</{p}:text><{p}:quantity>{mnozstvi}</{p}:quantity><{p}:stockItem><typ:store><typ:ids>{sklad}</typ:ids></typ:store>" &
            $"<typ:stockItem><typ:id>1</typ:id></typ:stockItem></{p}:stockItem></{p}:{druh}Item></{p}:{druh}Detail></{p}:{druh}>"
    End Function

    ''' <summary>
    ''' One accounting row written as attributes. The accounting, debit and credit values are the
    ''' same for every row; only id, code and agenda vary.
    ''' </summary>
    Private Shared Function Ucet(id As Integer, kod As String, agenda As String) As String
        Return $"<lst:itemAccounting id=""{id}"" code=""{kod}"" accounting=""311/604"" debit=""311"" credit=""604"" agenda=""{agenda}""/>"
    End Function

    <Fact>
    Public Sub DejZas_CardsOfTheStore_UnknownDatabaseOrNoXmlFolderGivesNote()
        Ui.Spust(Sub(slozka)
                     ' Card 1 is in store HL and card 2 in VED, so asking for HL must return card
                     ' 1 only.
                     Dim poh = Pohoda("stock", Karta(1, "A1", "Šroub", "HL", 12) & Karta(2, "B2", "Matice", "VED", 5))
                     ' chyba starts as Nothing because success reports "", and the waits below
                     ' look for any value other than Nothing.
                     Dim zas As New DejZas, karty As List(Of DataZasoby) = Nothing, chyba As String = Nothing
                     AddHandler zas.EndDejZas, Sub(z, ch)
                                                   karty = z
                                                   chyba = ch
                                               End Sub
                     ' The call returns before the result. EndDejZas later delivers the cards and
                     ' the message, and Ui.Cekej waits for them.
                     zas.dejZasoby(poh, "12345678", "firma", "admin", "tajné heslo", "HL", Nothing, Nothing)
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     Assert.Equal("", chyba)
                     ' Each card is shown as Id|Kod|Name|Sklad|Mnozstvi|IdDod, where the last
                     ' field is the supplier id from the card.
                     Assert.Equal({"1|A1|Šroub|HL|12|7"}, karty.Select(Function(k) String.Join("|", k.Id, k.Kod, k.Name, k.Sklad, k.Mnozstvi, k.IdDod)))

                     chyba = Nothing
                     ' An unknown database gives a note naming it, plus an empty list rather than
                     ' Nothing, since Assert.Empty would throw on Nothing.
                     zas.dejZasoby(poh, "12345678", "jina", "admin", "", "", Nothing, Nothing)
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     Assert.Contains("Databáze jina nenalezena.", chyba)
                     ' karty still held the previous list, so an empty one shows that the handler
                     ' replaced it.
                     Assert.Empty(karty)

                     ' The request can't be written without the xml folder: the note comes, no crash.
                     chyba = Nothing
                     Directory.Delete("xml", True)
                     zas.dejZasoby(poh, "12345678", "firma", "admin", "", "", Nothing, Nothing)
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     Assert.Contains("xml", chyba)
                     Assert.Empty(karty)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DejZas_ArrayOfCodes_OneStringIsOneCode()
        Ui.Spust(Sub(slozka)
                     Dim poh = Pohoda("stock", Karta(1, "A1", "Šroub", "HL", 12) & Karta(2, "B2", "Matice", "HL", 5) & Karta(3, "C3", "Kolo", "HL", 1))
                     Dim zas As New DejZas, karty As List(Of DataZasoby) = Nothing
                     ' Only the list is kept; this test does not check the message.
                     AddHandler zas.EndDejZas, Sub(z, ch) karty = z
                     ' karty is reset before each call, so the wait can only end on that call's
                     ' result.
                     Dim kody = Function(pole As Object)
                                    karty = Nothing
                                    zas.dejZasoby(poh, "12345678", "firma", "admin", "", "", pole, Nothing)
                                    Ui.Cekej(Function() karty IsNot Nothing)
                                    Return karty.Select(Function(k) k.Kod).ToArray()
                                End Function
                     ' An array of codes returns just those cards.
                     Assert.Equal({"A1", "C3"}, kody({"A1", "C3"}))
                     ' A List(Of String) works the same way as an array.
                     Assert.Equal({"B2"}, kody(New List(Of String) From {"B2"}))
                     ' A single String counts as one whole code, not as a sequence of characters,
                     ' so "A1" returns card A1 only.
                     Assert.Equal({"A1"}, kody("A1"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub DejPohyby_FourKindsFilteredByStoreWithCardAndSupplier_NoDates_NoXmlFolder()
        Ui.Spust(Sub(slozka)
                     ' Four agendas with one HL document each, plus a second issue slip in VED
                     ' that the store filter must drop. Quantities 1 to 4 show which document each
                     ' movement came from.
                     Dim poh = Pohoda("vydejka", Doklad("vyd", "vydejka", "HL", 1) & Doklad("vyd", "vydejka", "VED", 9),
                                      "invoice", Doklad("inv", "invoice", "HL", 2), "voucher", Doklad("vch", "voucher", "HL", 3),
                                      "prodejka", Doklad("pro", "prodejka", "HL", 4))
                     ' Card 1 supplies the name, the stock count 12 and the supplier 7 that each
                     ' movement is joined with.
                     Dim zasoby As New List(Of DataZasoby) From {New DataZasoby With {.Id = "1", .Name = "Šroub", .Mnozstvi = "12", .IdDod = "7"}}
                     ' A 2 by 1 array: adresy(0, 0) is the supplier id and adresy(1, 0) is its
                     ' name, matched against the card's IdDod.
                     Dim adresy(,) As String = {{"7"}, {"Dodavatel s.r.o."}}
                     Dim poh2 As New DejPohyby, pohyby As List(Of DataPohybu) = Nothing, chyba As String = Nothing
                     AddHandler poh2.EndDejPohyby, Sub(p, ch)
                                                       pohyby = p
                                                       chyba = ch
                                                   End Sub
                     ' The kinds string and the count 4 name the four agendas, and the date range
                     ' spans the documents' date.
                     poh2.dejPohyby(poh, "12345678", "firma", "admin", "", "HL", "VYD;FAV;POK;PRO", 4, #3/1/2024#, #3/31/2024#, zasoby, adresy)
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     Assert.Equal("", chyba)
                     ' Each movement is shown as quantity|store|card name|stock count|supplier
                     ' name. The VED slip (quantity 9) is absent, and the order follows the order
                     ' of kinds in the request.
                     Assert.Equal({"1|HL|Šroub|12|Dodavatel s.r.o.", "2|HL|Šroub|12|Dodavatel s.r.o.", "3|HL|Šroub|12|Dodavatel s.r.o.", "4|HL|Šroub|12|Dodavatel s.r.o."},
                                  pohyby.Select(Function(p) String.Join("|", p.Mnozstvi, p.IdsSklad, p.Nazev, p.StavZas, p.NazDod)))

                     ' No dates: no date filter, the same movements.
                     chyba = Nothing
                     ' Nothing for a Date parameter is the default Date value, which dejPohyby
                     ' treats as no date filter, so the same four movements come back.
                     poh2.dejPohyby(poh, "12345678", "firma", "admin", "", "HL", "VYD;FAV;POK;PRO", 4, Nothing, Nothing, zasoby, adresy)
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     ' Putting the message in front checks both in one assert: "" and then
                     ' quantities 1 to 4.
                     Assert.Equal({"", "1", "2", "3", "4"}, {chyba}.Concat(pohyby.Select(Function(p) p.Mnozstvi)))

                     ' The request can't be written without the xml folder: the note comes, no crash.
                     chyba = Nothing
                     Directory.Delete("xml", True)
                     ' Only the issue slips are asked for; what must be reported is the missing
                     ' request folder.
                     poh2.dejPohyby(poh, "12345678", "firma", "admin", "", "HL", "VYD", 1, Nothing, Nothing, zasoby, adresy)
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     Assert.Contains("xml", chyba)
                     ' Even on this failure the handler sends an empty list rather than Nothing.
                     Assert.Empty(pohyby)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NactiAdrSkl_AddressesStoresAndStorageTree()
        Ui.Spust(Sub(slozka)
                     ' One address, one store, and a storage tree in which A holds B.
                     Dim poh = Pohoda("addressBook", "<lAdb:addressbook><adb:addressbookHeader><adb:id>7</adb:id><adb:identity><typ:address><typ:company>Dodavatel s.r.o.</typ:company>" &
                                      "<typ:name>Jan Novák</typ:name><typ:city>Brno</typ:city><typ:street>Hlavní 1</typ:street><typ:ico>12345678</typ:ico></typ:address></adb:identity></adb:addressbookHeader></lAdb:addressbook>",
                                      "store", "<lst:store><sto:id>1</sto:id><sto:name>HL</sto:name><sto:text>Hlavní sklad</sto:text></lst:store>",
                                      "storage", "<lst:itemStorage id=""1"" code=""A""><lst:subStorages><lst:itemStorage id=""2"" code=""B""/></lst:subStorages></lst:itemStorage>")
                     Dim nacti As New NactiAdrSkl, adresy As Object = Nothing, sklady As Object = Nothing, cleneni As Object = Nothing, ok As String = Nothing
                     AddHandler nacti.DejData, Sub(a, s, c, o)
                                                   adresy = a : sklady = s : cleneni = c : ok = o
                                               End Sub
                     ' With the first three flags True, addresses, stores and the storage tree all
                     ' come back in one DejData call.
                     nacti.Nacti(poh, "12345678", "firma", "admin", "", True, True, True, False)
                     Ui.Cekej(Function() ok IsNot Nothing)
                     Assert.Equal("", ok)
                     ' The result arrays are field-first: adresy(r, 0) is field r of the first
                     ' address, in the order id, company, name, IČ, street and city.
                     Assert.Equal({"7", "Dodavatel s.r.o.", "Jan Novák", "12345678", "Hlavní 1", "Brno"}, Enumerable.Range(0, 6).Select(Function(r) CStr(adresy(r, 0))))
                     Assert.Equal({"1", "HL", "Hlavní sklad"}, Enumerable.Range(0, 3).Select(Function(r) CStr(sklady(r, 0))))
                     ' The storage tree comes back flattened into paths, with a child joined to
                     ' its parent by "/".
                     Assert.Equal({"A", "A/B"}, DirectCast(cleneni, String()))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NactiAdrSkl_FailedAddressesReported_StoreWithoutTextKeepsNoOldText()
        Ui.Spust(Sub(slozka)
                     ' The address agenda can't be read, so that export fails; the stores' export runs after it.
                     Dim poh = Pohoda("addressBook", "<lAdb:addressbook>", "store", "<lst:store><sto:id>1</sto:id><sto:name>HL</sto:name><sto:text>Hlavní sklad</sto:text></lst:store>" &
                                      "<lst:store><sto:id>2</sto:id><sto:name>VED</sto:name></lst:store>")
                     ' The second store written above has no text element.
                     Dim nacti As New NactiAdrSkl, sklady As Object = Nothing, ok As String = Nothing
                     AddHandler nacti.DejData, Sub(a, s, c, o)
                                                   sklady = s : ok = o
                                               End Sub
                     nacti.Nacti(poh, "12345678", "firma", "admin", "", True, True, False, False)
                     Ui.Cekej(Function() ok IsNot Nothing)
                     ' The note names the failed address export, yet the stores still come back.
                     Assert.Contains("adresy", ok)
                     ' sklady(r, 1) is the second store. Its text is "", not the first store's
                     ' "Hlavní sklad".
                     Assert.Equal({"2", "VED", ""}, Enumerable.Range(0, 3).Select(Function(r) CStr(sklady(r, 1))))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NactiAdrSkl_NactiCleneniDPH_NactiPredkontace_MissingXmlFolderGivesNote()
        Ui.Spust(Sub(slozka)
                     ' adresy starts as "", so Assert.Null proves that the handler set it to
                     ' Nothing.
                     Dim adr As New NactiAdrSkl, dph As New NactiCleneniDPH, pred As New NactiPredkontace, adresy As Object = "", ok As String = Nothing, ok2 As String = Nothing, ok3 As String = Nothing
                     AddHandler adr.DejData, Sub(a, s, c, o)
                                                 adresy = a : ok = o
                                             End Sub
                     AddHandler dph.DejData, Sub(p, o) ok2 = o
                     AddHandler pred.DejData, Sub(p, o) ok3 = o
                     ' slozka holds no program, and Pohoda() was never called, so the xml folder
                     ' does not exist; all three loaders must send a note naming it.
                     adr.Nacti(slozka, "12345678", "firma", "admin", "", True, False, False, False)
                     dph.Nacti(slozka, "12345678", "firma", "admin", "", False, "issuedInvoice")
                     pred.DejPredkontace(slozka, "12345678", "firma", "admin", "", False, "issuedInvoice")
                     ' The wait ends only when each of the three handlers has answered.
                     Ui.Cekej(Function() ok IsNot Nothing AndAlso ok2 IsNot Nothing AndAlso ok3 IsNot Nothing)
                     Assert.Null(adresy)
                     Assert.Contains("xml", ok)
                     Assert.Contains("xml", ok2)
                     Assert.Contains("xml", ok3)
                 End Sub)
    End Sub

    <Fact>
    Public Sub NactiStrZak_CentresAndContracts()
        Ui.Spust(Sub(slozka)
                     ' Centres are read from attributes and contracts from elements, with the
                     ' contract number taken from numberRequested.
                     Dim poh = Pohoda("centre", "<lst:itemCentre id=""1"" code=""S1"" name=""Výroba""/>",
                                      "contract", "<lCon:contract><con:contractDesc><con:id>5</con:id><con:number><typ:numberRequested>Z01</typ:numberRequested></con:number>" &
                                      "<con:text>Stavba haly</con:text></con:contractDesc></lCon:contract>")
                     Dim nacti As New NactiStrZak, str As Object = Nothing, zak As Object = Nothing, ok As String = Nothing
                     AddHandler nacti.DejData, Sub(s, z, o)
                                                   str = s : zak = z : ok = o
                                               End Sub
                     nacti.Nacti(poh, "12345678", "firma", "admin", "", False)
                     Ui.Cekej(Function() ok IsNot Nothing)
                     Assert.Equal("", ok)
                     ' Rows 0 to 2 of column 0 hold the id, code and name of the first centre, and
                     ' likewise of the first contract.
                     Assert.Equal({"1", "S1", "Výroba"}, Enumerable.Range(0, 3).Select(Function(r) CStr(str(r, 0))))
                     Assert.Equal({"5", "Z01", "Stavba haly"}, Enumerable.Range(0, 3).Select(Function(r) CStr(zak(r, 0))))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NactiStrZak_FailedCentresReportedWhenContractsLoad()
        Ui.Spust(Sub(slozka)
                     ' The centre agenda is cut off inside its first element, so only the
                     ' contracts can be read.
                     Dim poh = Pohoda("centre", "<lst:itemCentre", "contract", "<lCon:contract><con:contractDesc><con:id>5</con:id></con:contractDesc></lCon:contract>")
                     Dim nacti As New NactiStrZak, zak As Object = Nothing, ok As String = Nothing
                     AddHandler nacti.DejData, Sub(s, z, o)
                                                   zak = z : ok = o
                                               End Sub
                     nacti.Nacti(poh, "12345678", "firma", "admin", "", False)
                     Ui.Cekej(Function() ok IsNot Nothing)
                     ' The note names the centres even though the contracts loaded.
                     Assert.Contains("strediska", ok)
                     ' The contract's id arrives even though the contract has no number or text.
                     Assert.Equal("5", zak(0, 0))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NactiCleneniDPH_ItemsOfTheAgenda_WithAndWithoutMultiLicence()
        Ui.Spust(Sub(slozka)
                     ' Two rows of different agendas; asking for issuedInvoice must keep only the
                     ' UD row.
                     Dim poh = Pohoda("classificationVAT", Ucet(1, "UD", "issuedInvoice") & Ucet(2, "PD", "receivedInvoice"))
                     Dim nacti As New NactiCleneniDPH, pole As Object = Nothing, ok As String = Nothing
                     AddHandler nacti.DejData, Sub(p, o)
                                                   pole = p : ok = o
                                               End Sub
                     ' The same object asked again with the licence on must keep finding its file.
                     For Each mLicence In {False, True, True}
                         ok = Nothing
                         nacti.Nacti(poh, "12345678", "firma", "admin", "", mLicence, "issuedInvoice")
                         Ui.Cekej(Function() ok IsNot Nothing)
                         Assert.Equal("", ok)
                         ' An upper bound of 0 in the second dimension means one row, and pole(1,
                         ' 0) is its code.
                         Assert.Equal(0, pole.GetUpperBound(1))
                         Assert.Equal("UD", pole(1, 0))
                     Next
                     ' The loaded list is also kept in a data file named after the customer
                     ' number.
                     Assert.True(File.Exists("data/12345678_cleneni_dph.xml"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NactiPredkontace_ItemsOfTheAgenda()
        Ui.Spust(Sub(slozka)
                     ' Two issuedInvoice rows and one receivedInvoice row; asking for
                     ' receivedInvoice keeps only id 2.
                     Dim poh = Pohoda("accountingDoubleEntry", Ucet(1, "1Fv", "issuedInvoice") & Ucet(2, "1Fp", "receivedInvoice") & Ucet(3, "2Fv", "issuedInvoice"))
                     Dim nacti As New NactiPredkontace, pole As Object = Nothing, ok As String = Nothing
                     AddHandler nacti.DejData, Sub(p, o)
                                                   pole = p : ok = o
                                               End Sub
                     nacti.DejPredkontace(poh, "12345678", "firma", "admin", "", False, "receivedInvoice")
                     Ui.Cekej(Function() ok IsNot Nothing)
                     Assert.Equal("", ok)
                     ' The six fields of the kept row, in attribute order: id, code, accounting,
                     ' debit, credit and agenda.
                     Assert.Equal({"2", "1Fp", "311/604", "311", "604", "receivedInvoice"}, Enumerable.Range(0, 6).Select(Function(r) CStr(pole(r, 0))))
                     Assert.Equal(0, pole.GetUpperBound(1))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ZalozKarty_CreatesOnlyMissingCards_RefusedCodeGivesNote()
        Ui.Spust(Sub(slozka)
                     ' The stock starts with card A1 only.
                     Dim poh = Pohoda("stock", Karta(1, "A1", "Šroub", "HL", 12))
                     Dim zal As New ZalozKarty, chyba As String = Nothing
                     AddHandler zal.EndZalozKarty, Sub(ch) chyba = ch
                     ' New cards need only a code, a name and a store here.
                     Dim nova = Function(kod As String) New DataZasoby With {.Kod = kod, .Name = "Karta " & kod, .Sklad = "HL"}
                     ' A1 already exists, so only B2 is created, and "" in chyba means success.
                     zal.ZalKarty(poh, "12345678", "firma", "admin", "", "HL", New List(Of DataZasoby) From {nova("A1"), nova("B2")}, "7", "Prodejní")
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     Assert.Equal("", chyba)
                     ' The codes are read back from the database's stock.xml, so the test sees
                     ' what actually reached the agenda file.
                     Dim kody = Function() XDocument.Load(Path.Combine(poh, "Data", "firma", "stock.xml")).Descendants().Where(Function(x) x.Name.LocalName = "code").Select(Function(x) x.Value).ToList()
                     Assert.Equal({"A1", "B2"}, kody())

                     chyba = Nothing
                     ' Two cards share the same new code: the first is created and the second is
                     ' reported as already existing.
                     zal.ZalKarty(poh, "12345678", "firma", "admin", "", "HL", New List(Of DataZasoby) From {nova("C3"), nova("C3")}, "7", "Prodejní")
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     Assert.Contains("již existuje", chyba)
                     ' C3 appears only once.
                     Assert.Equal({"A1", "B2", "C3"}, kody())
                 End Sub)
    End Sub

    <Fact>
    Public Sub ZalozKarty_FailedStockReadCreatesNothing()
        Ui.Spust(Sub(slozka)
                     Dim poh = Pohoda("stock", Karta(1, "A1", "Šroub", "HL", 12))
                     Dim zal As New ZalozKarty, chyba As String = Nothing
                     AddHandler zal.EndZalozKarty, Sub(ch) chyba = ch
                     ' The unknown database makes the stock read fail, so the call stops before
                     ' anything is created.
                     zal.ZalKarty(poh, "12345678", "jina", "admin", "", "HL", New List(Of DataZasoby) From {New DataZasoby With {.Kod = "A1", .Name = "Šroub"}}, "7", "Prodejní")
                     Ui.Cekej(Function() chyba IsNot Nothing)
                     ' The note names the failed stock read.
                     Assert.Contains("dejZasoby", chyba)
                     ' No card request file was written.
                     Assert.False(File.Exists("xml/zalKarty.xml"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ZalohaPohoda_CopiesTheDatabase_WhileProcessesComeAndGo()
        Ui.Spust(Sub(slozka)
                     Dim poh = Pohoda("stock", Karta(1, "A1", "Šroub", "HL", 12))
                     ' ok is nullable so the wait can tell "no answer yet" apart from a False
                     ' result.
                     Dim zal As New ZalohaPohoda, ok As Boolean? = Nothing
                     AddHandler zal.DejVysl, Sub(v) ok = v
                     ' Short processes keep ending while the running-program check reads the list.
                     Dim konec = False
                     ' Each loop starts a short sleep process and waits for it to end, so
                     ' processes keep appearing and vanishing while the backups run.
                     Dim spoustec As New Threading.Thread(Sub()
                                                              While Not konec
                                                                  Process.Start(New ProcessStartInfo("sleep", "0.01") With {.UseShellExecute = False}).WaitForExit()
                                                              End While
                                                          End Sub)
                     spoustec.Start()
                     Try
                         ' Five backups in a row, each one awaited, so several reads of the
                         ' process list meet processes that are ending.
                         For i = 1 To 5
                             ok = Nothing
                             zal.Zaloha(poh, "firma", "", "", "", False, True)
                             Ui.Cekej(Function() ok.HasValue)
                             ' Every backup must report True.
                             Assert.True(ok.Value)
                         Next
                     Finally
                         ' Set in the Finally so the thread's loop stops even when an assert
                         ' fails.
                         konec = True
                     End Try
                     ' Backups are made next to the database as firma_zaloha_*, and First takes
                     ' whichever one the listing returns first.
                     Dim zaloha = Directory.GetDirectories(Path.Combine(poh, "Data"), "firma_zaloha_*").First()
                     ' The copy holds the agenda file.
                     Assert.True(File.Exists(Path.Combine(zaloha, "stock.xml")))
                 End Sub)
    End Sub
End Class
