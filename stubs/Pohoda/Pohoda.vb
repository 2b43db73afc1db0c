' Stand-in for the accounting program pohoda.exe, as ZALNOVIA calls it (KontrolaXml.VolejPohodu and
' ZalohaPohoda). Each accounting database is a folder <this exe's folder>\Data\<database>, holding one
' XML file per agenda (stock.xml, addressBook.xml, ...): a root element whose children are the items.
'   pohoda.exe /XML "user" "password" "<ini>"  answers the request named in the ini (input_xml) with a
'                                              responsePack of the same file name in response_dir.
'   pohoda.exe "<database> /Z"                 copies the database folder to <database>_zaloha_<time>.
Imports System.IO
Imports <xmlns:rsp="http://www.stormware.cz/schema/version_2/response.xsd">
Imports <xmlns:dat="http://www.stormware.cz/schema/version_2/data.xsd">

Module Pohoda

    Function Main(args As String()) As Integer
        Dim radek As String = String.Join(" ", args)
        If args.Length >= 4 AndAlso args(0).ToUpperInvariant() = "/XML" Then Return Xml(args(3))
        If radek.ToUpperInvariant().EndsWith(" /Z") Then Return Zaloha(radek.Substring(0, radek.Length - 3).Trim())
        Console.Error.WriteLine("pohoda.exe /XML ""user"" ""password"" ""<ini>""  |  pohoda.exe ""<database> /Z""")
        Return 2
    End Function

    ''' <summary>The folder of a database, or Nothing when there is none.</summary>
    Function Databaze(jmeno As String) As String
        ' Started as "<folder>\pohoda.exe", Mono's base directory stops at the last "/"; the exe's
        ' own path, cut at its last separator of either kind, gives its folder.
        Dim exe As String = Reflection.Assembly.GetEntryAssembly().Location
        Dim slozka As String = Path.Combine(exe.Substring(0, exe.LastIndexOfAny({"\"c, "/"c})), "Data", jmeno)
        If jmeno = "" OrElse Not Directory.Exists(slozka) Then Return Nothing
        Return slozka
    End Function

    Function Zaloha(jmeno As String) As Integer
        Dim slozka As String = Databaze(jmeno)
        If slozka Is Nothing Then
            Console.Error.WriteLine("Databáze " & jmeno & " nenalezena.")
            Return 1
        End If
        Kopiruj(slozka, slozka & "_zaloha_" & DateTime.Now.ToString("yyyyMMdd_HHmmss"))
        Return 0
    End Function

    Sub Kopiruj(zdroj As String, cil As String)
        Directory.CreateDirectory(cil)
        For Each f As String In Directory.GetFiles(zdroj)
            File.Copy(f, Path.Combine(cil, Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(zdroj)
            Kopiruj(d, Path.Combine(cil, Path.GetFileName(d)))
        Next
    End Sub

    Function Xml(iniSoubor As String) As Integer
        Dim ini As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each radek As String In File.ReadAllLines(iniSoubor)
            Dim i As Integer = radek.IndexOf("="c)
            If i > 0 Then ini(radek.Substring(0, i).Trim()) = radek.Substring(i + 1).Trim()
        Next
        Dim vstup As String = ini("input_xml")
        ' The paths come written with "\" (or "/"); the response keeps the request's file name.
        Dim jmeno As String = vstup.Substring(vstup.LastIndexOfAny({"\"c, "/"c}) + 1)
        Dim zadost As XElement = XDocument.Load(vstup).Root
        Dim odpoved As XElement = <rsp:responsePack version="2.0" id=<%= zadost.@id %> state="ok"/>
        ' The request's namespace declarations keep the prefixes of the list elements written back.
        PridejDeklarace(odpoved, zadost)

        Dim db As String = If(ini.ContainsKey("database"), ini("database"), "")
        Dim slozka As String = Databaze(db)
        If slozka Is Nothing Then
            odpoved.@state = "error"
            odpoved.@note = "Databáze " & db & " nenalezena."
        Else
            For Each polozka As XElement In zadost.<dat:dataPackItem>
                odpoved.Add(Zpracuj(polozka, slozka, zadost))
            Next
        End If
        odpoved.Save(Path.Combine(ini("response_dir"), jmeno))
        Return 0
    End Function

    Sub PridejDeklarace(cil As XElement, zdroj As XElement)
        For Each a As XAttribute In zdroj.Attributes()
            If a.IsNamespaceDeclaration AndAlso cil.Attribute(a.Name) Is Nothing Then cil.Add(New XAttribute(a))
        Next
    End Sub

    Function Zpracuj(polozka As XElement, slozka As String, zadost As XElement) As XElement
        Dim vysledek As XElement = <rsp:responsePackItem version="2.0" id=<%= polozka.@id %> state="ok"/>
        Dim pozadavek As XElement = polozka.Elements().FirstOrDefault()
        Dim nazev As String = If(pozadavek Is Nothing, "", pozadavek.Name.LocalName)
        Dim chyba As String = ""
        If nazev.StartsWith("list") AndAlso nazev.EndsWith("Request") Then
            vysledek.Add(Seznam(pozadavek, slozka))
        ElseIf nazev = "stock" Then
            chyba = PridejKartu(pozadavek, slozka, zadost)
        Else
            chyba = "Nepodporovaný požadavek: " & nazev
        End If
        If chyba <> "" Then
            vysledek.@state = "error"
            vysledek.@note = chyba
        End If
        Return vysledek
    End Function

    Function Dite(el As XElement, jmeno As String) As XElement
        If el Is Nothing Then Return Nothing
        Return el.Elements().FirstOrDefault(Function(x) x.Name.LocalName = jmeno)
    End Function

    ''' <summary>
    ''' Answers list&lt;Agenda&gt;Request from &lt;agenda&gt;.xml (first letter lower case) with
    ''' list&lt;Agenda&gt; in the request's namespace, holding the agenda's items that pass a filter.
    ''' </summary>
    Function Seznam(pozadavek As XElement, slozka As String) As XElement
        Dim nazev As String = pozadavek.Name.LocalName
        Dim agenda As String = nazev.Substring(4, nazev.Length - 11)
        Dim seznamEl As New XElement(pozadavek.Name.Namespace + nazev.Substring(0, nazev.Length - 7),
                                     New XAttribute("version", "2.0"), New XAttribute("state", "ok"))
        Dim soubor As String = Path.Combine(slozka, Char.ToLowerInvariant(agenda(0)) & agenda.Substring(1) & ".xml")
        If Not File.Exists(soubor) Then Return seznamEl

        Dim koren As XElement = XDocument.Load(soubor).Root
        PridejDeklarace(seznamEl, koren)
        Dim dotazy As List(Of XElement) = pozadavek.Elements().Where(Function(x) x.Name.LocalName.StartsWith("request")).ToList()
        For Each polozka As XElement In koren.Elements()
            If (dotazy.Count = 0 AndAlso Vyhovuje(polozka, Nothing, pozadavek)) OrElse
               dotazy.Any(Function(d) Vyhovuje(polozka, Dite(d, "filter"), pozadavek)) Then seznamEl.Add(polozka)
        Next
        ' Every element is written with its end tag; the readers act on end tags.
        For Each el As XElement In seznamEl.Descendants().Where(Function(x) x.IsEmpty).ToList()
            el.Value = ""
        Next
        Return seznamEl
    End Function

    ''' <summary>
    ''' Compares a filter with the item's header (its child named *Header, else the item itself):
    ''' code, EAN, store (the header's storage/ids), dateFrom/dateTill (the header's date, yyyy-MM-dd),
    ''' and the request's invoiceType with the header's invoiceType where the header has one.
    ''' </summary>
    Function Vyhovuje(polozka As XElement, filtr As XElement, pozadavek As XElement) As Boolean
        Dim hlavicka As XElement = If(polozka.Elements().FirstOrDefault(Function(x) x.Name.LocalName.EndsWith("Header")), polozka)
        Dim typ As String = CStr(Dite(hlavicka, "invoiceType"))
        If pozadavek.@invoiceType IsNot Nothing AndAlso typ IsNot Nothing AndAlso typ <> pozadavek.@invoiceType Then Return False
        If filtr Is Nothing Then Return True
        For Each f As XElement In filtr.Elements()
            Select Case f.Name.LocalName
                Case "code", "EAN"
                    If CStr(Dite(hlavicka, f.Name.LocalName)) <> f.Value Then Return False
                Case "store"
                    If CStr(Dite(Dite(hlavicka, "storage"), "ids")) <> f.Value Then Return False
                Case "dateFrom"
                    If String.CompareOrdinal(CStr(Dite(hlavicka, "date")), f.Value) < 0 Then Return False
                Case "dateTill"
                    If String.CompareOrdinal(CStr(Dite(hlavicka, "date")), f.Value) > 0 Then Return False
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' Adds a stock card (stk:stock) to stock.xml and gives it the next free id; a code already there
    ''' is refused with a note.
    ''' </summary>
    Function PridejKartu(karta As XElement, slozka As String, zadost As XElement) As String
        Dim soubor As String = Path.Combine(slozka, "stock.xml")
        Dim doc As XDocument = If(File.Exists(soubor), XDocument.Load(soubor), New XDocument(<agenda/>))
        Dim hlavicka As XElement = Dite(karta, "stockHeader")
        If hlavicka Is Nothing Then Return "Karta bez stockHeader."
        Dim kod As String = CStr(Dite(hlavicka, "code"))
        Dim maxId As Integer = 0
        For Each jina As XElement In doc.Root.Elements()
            Dim h As XElement = Dite(jina, "stockHeader")
            If kod IsNot Nothing AndAlso CStr(Dite(h, "code")) = kod Then Return "Zásoba s kódem " & kod & " již existuje."
            Dim id As Integer
            If Integer.TryParse(CStr(Dite(h, "id")), id) AndAlso id > maxId Then maxId = id
        Next
        Dim nova As New XElement(karta)
        Dim novaHlavicka As XElement = Dite(nova, "stockHeader")
        If Dite(novaHlavicka, "id") Is Nothing Then novaHlavicka.AddFirst(New XElement(novaHlavicka.Name.Namespace + "id", maxId + 1))
        PridejDeklarace(doc.Root, zadost)
        doc.Root.Add(nova)
        doc.Save(soubor)
        Return ""
    End Function

End Module
