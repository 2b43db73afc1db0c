Imports System.ComponentModel
Imports System.IO
Imports System.Xml

''' <summary>
''' Requests a stock list in the background. The worker writes a request XML file and passes it on
''' through kontrXml. It then parses the response file into DataZasoby objects, which reach callers
''' through the EndDejZas event.
''' </summary>
Public Class DejZas

    ''' <summary>
    ''' All file and XML work runs on this worker, off the calling thread. Its DoWork and
    ''' RunWorkerCompleted handlers are wired through WithEvents, so a run needs no AddHandler.
    ''' </summary>
    Private WithEvents BGW1 As New BackgroundWorker
    ''' <summary>
    ''' Error text shared between threads. DoWork fills it on the worker thread, first from
    ''' VolejPohodu; DejPoleZasob may then replace it with the missing-file message.
    ''' RunWorkerCompleted reads it only after the worker has ended.
    ''' </summary>
    Dim chyba As String = ""
    Dim kontrXml As New KontrolaXml
    Dim Progress As New Progress

    ''' <summary>
    ''' Raised once per started run with the parsed list and the error text. When the worker threw,
    ''' the list is empty and the text is the exception message.
    ''' </summary>
    Public Event EndDejZas(ByVal zasoby As List(Of DataZasoby), ByVal chyba As String)

    ''' <summary>
    ''' Reads the response file forward-only with an XmlReader and turns each closed stk:stockHeader
    ''' element into one DataZasoby. If the file is missing, it returns an empty list and sets
    ''' chyba.
    ''' </summary>
    Private Function DejPoleZasob(ByVal xlname As String) As List(Of DataZasoby)
        '----------------------------
        'získání vyexportovaného poli
        '----------------------------
        Dim poleZas As New List(Of DataZasoby)


        ' Example: xlname "dejZasoby" gives <current directory>\xml\response\dejZasoby.xml, so the
        ' path depends on the process's current directory at call time.
        Dim sFileName As String = Directory.GetCurrentDirectory & "\xml\response\" & xlname & ".xml"
        Dim pocetZas As Integer = 0

        If File.Exists(sFileName) Then
            Dim Id As String = ""
            Dim Kod As String = ""
            Dim Ean As String = ""
            Dim Typ As String = ""
            Dim Name As String = ""
            Dim Sklad As String = ""
            Dim ObjNazev As String = ""
            Dim Mnoz As String = ""
            Dim IdDod As String = ""


            ' Each flag is True while the reader is inside the element of that name, so the next
            ' Text node lands in the matching variable. bStorage and bDodavatel only scope the
            ' nested typ:ids and typ:id. bStockHeader gates all the others, so same-named elements
            ' outside a header set no flag.
            Dim bId, bKod, bEan, bTyp, bName, bDodavatel, bSklad, bIdDod As Boolean
            Dim bMnoz, bStorage, bObjNazev, bStockHeader As Boolean
            bId = False
            bKod = False
            bEan = False
            bTyp = False
            bName = False
            bDodavatel = False
            bSklad = False
            bIdDod = False
            bMnoz = False
            bStorage = False
            bObjNazev = False
            bStockHeader = False


            Using reader As XmlReader = XmlReader.Create(sFileName)
                'prochazet cely dokument
                While reader.Read

                    'TEXT
                    If reader.NodeType = XmlNodeType.Text Then
                        ' Only Text nodes are captured. Later text overwrites earlier text while a
                        ' flag is True, so the value kept is the last text seen inside that
                        ' element; CDATA nodes have another node type and are not stored.
                        If bId = True Then Id = reader.Value
                        If bKod = True Then Kod = reader.Value
                        If bEan = True Then Ean = reader.Value
                        If bName = True Then Name = reader.Value
                        If bTyp = True Then Typ = reader.Value
                        If bSklad = True Then Sklad = reader.Value
                        If bObjNazev = True Then ObjNazev = reader.Value
                        If bMnoz = True Then Mnoz = reader.Value
                        If bIdDod = True Then IdDod = reader.Value
                    End If

                    'ELEMENTY
                    If reader.NodeType = XmlNodeType.Element Then
                        'STK-ID
                        If bStockHeader And reader.Name = "stk:id" Then bId = True
                        'STK-CODE
                        If bStockHeader And reader.Name = "stk:code" Then bKod = True
                        'STK-EAN
                        If bStockHeader And reader.Name = "stk:EAN" Then bEan = True
                        'STK-stockType
                        If bStockHeader And reader.Name = "stk:stockType" Then bTyp = True

                        'STK-name
                        If bStockHeader And reader.Name = "stk:name" Then bName = True

                        'STK-storage
                        If bStockHeader And reader.Name = "stk:storage" Then bStorage = True
                        'TYP-ids
                        If bStockHeader And bStorage And reader.Name = "typ:ids" Then bSklad = True

                        'STK-supplier = dodavatel
                        If bStockHeader And reader.Name = "stk:supplier" Then bDodavatel = True
                        'TYP-id
                        If bStockHeader And bDodavatel And reader.Name = "typ:id" Then bIdDod = True

                        'STK-orderName
                        If bStockHeader And reader.Name = "stk:orderName" Then bObjNazev = True
                        'STK-count
                        If bStockHeader And reader.Name = "stk:count" Then bMnoz = True

                        'STK-stockHeader
                        If reader.Name = "stk:stockHeader" Then bStockHeader = True
                    End If

                    'ELEMENTY KONEC
                    If reader.NodeType = XmlNodeType.EndElement Then
                        'STK-code
                        If reader.Name = "stk:code" Then bKod = False
                        'STK-EAN
                        If reader.Name = "stk:EAN" Then bEan = False
                        'STK-Id
                        If reader.Name = "stk:id" Then bId = False
                        'STK-stockType
                        If reader.Name = "stk:stockType" Then bTyp = False
                        'STK-name
                        If reader.Name = "stk:name" Then bName = False
                        'TYP-id
                        If reader.Name = "typ:ids" And bStorage Then bSklad = False
                        'STK-storage
                        If reader.Name = "stk:storage" Then bStorage = False
                        'TYP-id
                        If reader.Name = "typ:id" And bDodavatel Then bIdDod = False
                        'TYP-dodavatel
                        If reader.Name = "stk:supplier" Then bDodavatel = False
                        'STK-orderName
                        If reader.Name = "stk:orderName" Then bObjNazev = False
                        'STK-count
                        If reader.Name = "stk:count" Then bMnoz = False

                        'stock header
                        If reader.Name = "stk:stockHeader" Then
                            'definování objektu
                            bStockHeader = False
                            ' A header has closed, so its collected values become one record. The
                            ' reset below makes any field whose element was absent in this header
                            ' stay "" instead of keeping the previous record's value.
                            Dim zasoba As New DataZasoby

                            'naplnění objektu
                            zasoba.Id = Id
                            zasoba.Kod = Kod
                            zasoba.Ean = Ean
                            zasoba.Typ = Typ
                            zasoba.Name = Name
                            zasoba.Sklad = Sklad
                            zasoba.ObjNazev = ObjNazev
                            ' The quantity is stored as the raw text, not parsed as a number.
                            zasoba.Mnozstvi = Mnoz
                            zasoba.IdDod = IdDod

                            'přidání do pole
                            poleZas.Add(zasoba)

                            pocetZas = pocetZas + 1

                            'vymazat proměnné
                            Id = "" : Kod = "" : Ean = "" : Typ = "" : Name = "" : Sklad = "" : ObjNazev = "" : Mnoz = "" : IdDod = ""
                        End If
                    End If
                End While
            End Using

        Else
            ' The returned list is empty in this case. Inside DoWork, this message replaces
            ' whatever VolejPohodu returned.
            chyba = "Nenalezen soubor s vyexportovanými zásobami."
        End If

        Return poleZas
    End Function


    ''' <summary>
    ''' Runs on the worker thread. It writes xml\dejZasoby.xml as a listStockRequest, hands it to
    ''' kontrXml (DejIni, then VolejPohodu), and parses the response of the same name. The parsed
    ''' list becomes e.Result.
    ''' </summary>
    Private Sub BGW1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BGW1.DoWork
        '--------------------------------
        'metoda pro spuštění druhotného vlákna
        '--------------------------------
        Dim sett As New XmlWriterSettings
        ' e.Argument is the eight-item Object array built in dejZasoby, read late-bound by
        ' position. The order must match: 0 pathPohoda, 1 icZak, 2 database, 3 nameUziv, 4
        ' passUziv, 5 sklad, 6 codes, 7 EANs.
        Dim pathPohoda As String = e.Argument(0)
        Dim ZakIc As String = e.Argument(1)
        Dim database As String = e.Argument(2)
        Dim nameUziv As String = e.Argument(3)
        Dim passUziv As String = e.Argument(4)
        Dim sklad As String = e.Argument(5)
        ' dejZasoby puts "" in slots 6 and 7 when no list was passed, so from that path DejPole
        ' gets a string or a collection, never Nothing.
        Dim kod As String() = DejPole(e.Argument(6))
        Dim ean As String() = DejPole(e.Argument(7))

        ' The same name serves the request file, both kontrXml calls and the response file read at
        ' the end, so all three must agree.
        Dim xlName = "dejZasoby"
        Dim doData = False

        'nastavení / začátek tvoření souboru
        sett.Indent = True
        ' Output is indented, and an existing file of that name is overwritten. The xml folder
        ' must already exist under the current directory, or Create throws.
        Using writer As XmlWriter = XmlWriter.Create(Directory.GetCurrentDirectory() & "\xml\" & xlName & ".xml", sett)
            'DEKLARACE
            writer.WriteStartDocument()

            'HLAVICKA
            'část 1 - začátek
            writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
            ' ftr, lStk and typ are declared on the root so that later WriteStartElement calls
            ' passing a prefix with Nothing as namespace resolve to these URIs.
            writer.WriteAttributeString("xmlns", "ftr", Nothing, "http://www.stormware.cz/schema/version_2/filter.xsd")
            writer.WriteAttributeString("xmlns", "lStk", Nothing, "http://www.stormware.cz/schema/version_2/list_stock.xsd")
            writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
            writer.WriteAttributeString("id", "dejZasoby")
            writer.WriteAttributeString("ico", ZakIc)
            writer.WriteAttributeString("application", Application.ProductName)
            writer.WriteAttributeString("version", "2.0")
            writer.WriteAttributeString("note", "Získání seznamu zásob")

            'část 1 - začátek
            writer.WriteStartElement("dat", "dataPackItem", Nothing)
            writer.WriteAttributeString("id", "dejZasoby")
            writer.WriteAttributeString("version", "2.0")

            'část 2 - začátek
            writer.WriteStartElement("lStk", "listStockRequest", Nothing)
            writer.WriteAttributeString("version", "2.0")
            writer.WriteAttributeString("stockVersion", "2.0")


            ' Codes take priority: when any code is given, EANs are ignored. Each code gets its
            ' own requestStock block, so {"A1","B2"} yields two blocks, each filtering by one code
            ' and, if sklad is not "", also by that store.
            If kod.Length > 0 Then
                'podle kódu
                For i = 0 To kod.Length - 1
                    writer.WriteStartElement("lStk", "requestStock", Nothing)
                    writer.WriteStartElement("ftr", "filter", Nothing)
                    writer.WriteStartElement("ftr", "code", Nothing)
                    writer.WriteValue(kod(i))
                    writer.WriteEndElement()
                    ' An empty sklad leaves the store filter out of the block.
                    If Not sklad = "" Then
                        writer.WriteStartElement("ftr", "store", Nothing)
                        writer.WriteStartElement("typ", "ids", Nothing)
                        writer.WriteValue(sklad)
                        writer.WriteEndElement()
                        writer.WriteEndElement()
                    End If
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                Next
            ElseIf ean.Length > 0 Then
                'podle eanu
                For i = 0 To ean.Length - 1
                    ' This EAN branch runs only when no codes were given; it uses the same layout
                    ' with ftr:EAN in place of ftr:code.
                    writer.WriteStartElement("lStk", "requestStock", Nothing)
                    writer.WriteStartElement("ftr", "filter", Nothing)
                    writer.WriteStartElement("ftr", "EAN", Nothing)
                    writer.WriteValue(ean(i))
                    writer.WriteEndElement()
                    If Not sklad = "" Then
                        writer.WriteStartElement("ftr", "store", Nothing)
                        writer.WriteStartElement("typ", "ids", Nothing)
                        writer.WriteValue(sklad)
                        writer.WriteEndElement()
                        writer.WriteEndElement()
                    End If
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                Next
            Else
                'bez kódu / eanu
                writer.WriteStartElement("lStk", "requestStock", Nothing)
                ' With no codes and no EANs there is one request whose filter holds only the
                ' store, or is empty when sklad is "".
                writer.WriteStartElement("ftr", "filter", Nothing)
                If Not sklad = "" Then
                    writer.WriteStartElement("ftr", "store", Nothing)
                    writer.WriteStartElement("typ", "ids", Nothing)
                    writer.WriteValue(sklad)
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                End If
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If

            ' These close, in order, listStockRequest, dataPackItem and dataPack.
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndElement()

            'KONEC
            writer.WriteEndDocument()
            ' The file is closed here, before DejIni and VolejPohodu are called, so the complete
            ' request is already on disk when they run.
            writer.Close()
        End Using
        ' DejIni gets the request name and database first; only then is VolejPohodu called with
        ' the path and credentials, with doData False.
        kontrXml.DejIni(xlName, database)
        chyba = kontrXml.VolejPohodu(xlName, pathPohoda, nameUziv, passUziv, doData)

        'vrací pole
        e.Result = DejPoleZasob(xlName)
    End Sub


    ''' <summary>The codes (or EANs) as an array: one string is one item, "" gives none.</summary>
    Private Shared Function DejPole(ByVal pole As Object) As String()
        ' A single string is one item, except "" which gives an empty array. Example: "A1" gives
        ' {"A1"}.
        If TypeOf pole Is String Then Return If(pole = "", New String() {}, New String() {pole})
        ' Any other value is cast to IEnumerable and each element is converted by CStr, so a
        ' String() or a List(Of String) both work. A non-enumerable value throws
        ' InvalidCastException, which reaches the caller through e.Error.
        Return (From p In CType(pole, IEnumerable) Select CStr(p)).ToArray
    End Function

    ''' <summary>
    ''' Runs after the worker ends, on the context RunWorkerAsync was called from, so the progress
    ''' window can be hidden here.
    ''' </summary>
    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        '--------------------------------
        'konec druh vlákna
        '--------------------------------
        'zkrytí progressbar
        Progress.Hide()

        'the worker threw: an empty list and the error's text
        If e.Error IsNot Nothing Then
            ' Reading e.Result while e.Error is set would rethrow, so this branch skips it and
            ' reports the message with an empty list.
            RaiseEvent EndDejZas(New List(Of DataZasoby), e.Error.Message)
        Else
            ' e.Result is the list from DejPoleZasob. chyba may hold text even when the list is
            ' not empty.
            RaiseEvent EndDejZas(e.Result, chyba)
        End If
    End Sub


    ''' <summary>
    ''' Starts one background run. It does nothing, and no EndDejZas follows, when pathPohoda is "".
    ''' Calling it again while a run is still busy makes RunWorkerAsync throw
    ''' InvalidOperationException.
    ''' </summary>
    Public Sub dejZasoby(ByVal pathPohoda As String, ByVal icZak As String, ByVal database As String, ByVal nameUziv As String, ByVal passUziv As String, ByVal sklad As String, ByVal poleKodu As Object, ByVal poleEan As Object)
        '---------------------------------------
        'nastartování druhého vlákna + progressbar
        '---------------------------------------
        If Not pathPohoda = "" Then
            'progressbar
            Progress.ShowIn(ProgressBarStyle.Marquee, "Načítám zásoby", "Načítám seznam zásob ze software Pohoda.", "", "")
            'background progress
            Dim poleArg(7) As Object
            poleArg(0) = pathPohoda 'cesta pohody
            poleArg(1) = icZak 'ičo zákazníka
            poleArg(2) = database 'název databaze
            poleArg(3) = nameUziv 'jméno uživatele
            poleArg(4) = passUziv 'heslo uživatele
            poleArg(5) = sklad 'výchozí sklad
            ' Nothing becomes "", so DejPole yields an empty array and that filter branch is
            ' skipped.
            If Not IsNothing(poleKodu) Then 'pole kódů
                poleArg(6) = poleKodu
            Else
                poleArg(6) = ""
            End If
            If Not IsNothing(poleEan) Then 'pole eanů
                poleArg(7) = poleEan
            Else
                poleArg(7) = ""
            End If
            ' The progress window is shown before the run starts. The array arrives in DoWork as
            ' e.Argument.
            BGW1.RunWorkerAsync(poleArg)
        End If
    End Sub

End Class
