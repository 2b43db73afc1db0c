' Fetches stock movements of chosen types from an external program and returns those that belong
' to one warehouse. dejPohyby packs its arguments and starts a BackgroundWorker. The worker's
' DoWork writes one XML list request per movement type, has KontrolaXml send it, and then parses
' the response files. DejPolePohybu reads each response with a forward-only XmlReader, and
' doplnZKarty adds stock-card and supplier data. The completion handler hides the progress window
' and raises EndDejPohyby with the list and the error text left in the shared field chyba.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Public Class DejPohyby

    ''' <summary>
    ''' Raised once per run, from the completion handler on the thread that started the worker. It
    ''' carries the filtered movements, and an error string that is empty when nothing failed.
    ''' </summary>
    Public Event EndDejPohyby(ByVal pohyby As List(Of DataPohybu), ByVal chyba As String)

    Dim WithEvents BGW2 As New BackgroundWorker
    ''' <summary>
    ''' Shared between DoWork, DejPolePohybu and the completion handler. It is written on the worker
    ''' thread and read only after the worker has finished.
    ''' </summary>
    Dim chyba As String = ""
    Dim kontrXml As New KontrolaXml
    Private Progress As New Progress

    ''' <summary>
    ''' Enriches each movement in place and returns the same list. For each movement it scans every
    ''' stock card with an equal Id; if several match, the last one wins. It then scans the supplier
    ''' table for the IdDod just set. The cost grows as movements times (cards plus suppliers).
    ''' </summary>
    Private Function doplnZKarty(ByVal pohyby As List(Of DataPohybu), ByVal zasoby As List(Of DataZasoby), ByVal adresy As Object) As List(Of DataPohybu)
        Dim i, j As Integer

        For i = 0 To pohyby.Count - 1
            For j = 0 To zasoby.Count - 1
                If pohyby(i).Id = zasoby(j).Id Then
                    pohyby(i).Nazev = zasoby(j).Name
                    pohyby(i).StavZas = zasoby(j).Mnozstvi
                    pohyby(i).IdDod = zasoby(j).IdDod
                End If
            Next
            'doplňení názvů dodavatelů
            For k = 0 To adresy.getLength(1) - 1
                If adresy(0, k) = pohyby(i).IdDod Then
                    ' A movement with no matching card or supplier keeps whatever Nazev, IdDod or
                    ' NazDod it already had.
                    pohyby(i).NazDod = CStr(adresy(1, k))
                End If
            Next
        Next
        Return pohyby
    End Function

    ''' <summary>
    ''' Reads one response file per type and returns only the items whose store ids equal sklad. For
    ''' example, typPohybu "VYD;PRO" with pocPoh 2 reads xml\response\dejPohybyVYD.xml and then
    ''' dejPohybyPRO.xml. pocPoh must not exceed the number of semicolon-separated codes, or
    ''' pohyb(typ) goes out of range.
    ''' </summary>
    Private Function DejPolePohybu(ByVal xlname As String, typPohybu As String, ByVal pocPoh As Integer, ByVal zasoby As List(Of DataZasoby), ByVal sklad As String, ByVal adresy As Object) As List(Of DataPohybu)
        Dim navrat As New List(Of DataPohybu)
        Dim item As New DataPohybu
        Dim pole(item.Count, 0) As String
        Dim radek As Integer = 0
        Dim pohyb
        pohyb = typPohybu.Split(";")
        For typ As Integer = 0 To pocPoh - 1
            Dim typVyd As Boolean = pohyb(typ) = "VYD"
            Dim typFav As Boolean = pohyb(typ) = "FAV"
            Dim typPok As Boolean = pohyb(typ) = "POK"
            Dim typPro As Boolean = pohyb(typ) = "PRO"

            ' The element prefix used inside items of this file: VYD→vyd, FAV→inv, POK→vch,
            ' PRO→pro. An unknown code leaves it empty, so no text, quantity or stockItem element
            ' can match.
            Dim zkratka As String = ""
            If typVyd Then zkratka = "vyd"
            If typFav Then zkratka = "inv"
            If typPok Then zkratka = "vch"
            If typPro Then zkratka = "pro"

            ' The path is relative to the current working directory, not to the executable, and
            ' must match the request ids written in DoWork.
            Dim souborPohybu As String = System.IO.Directory.GetCurrentDirectory() & "\xml\response\" & xlname & pohyb(typ) & ".xml"
            ' A missing file only sets chyba and skips that type. The other types are still read,
            ' and this message replaces any earlier error text.
            If File.Exists(souborPohybu) Then
                Dim idSklad As String = ""
                Dim idsSklad As String = ""
                Dim id As String = ""
                Dim ids As String = ""
                Dim mnozstvi As String = ""
                Dim nazev As String = ""
                Dim vraciStore As Boolean = False
                Dim vraciIdSklad As Boolean = False
                Dim vraciIdsSklad As Boolean = False
                Dim vraciMnozstvi As Boolean = False
                Dim vraciPohyb As Boolean = False
                Dim VraciStockItem As Boolean = False
                Dim vraciStockVyd As Boolean = False
                Dim vraciId As Boolean = False
                Dim vraciIds As Boolean = False
                Dim vraciText As Boolean = False
                ' Each flag means the reader is inside a given element, and a text node is copied
                ' into whichever capture variable is flagged. The nesting followed is item →
                ' prefix:stockItem → typ:store → typ:id/typ:ids for the warehouse, and item →
                ' prefix:stockItem → typ:stockItem → typ:id/typ:ids for the stock item.
                Using reader As XmlReader = XmlReader.Create(souborPohybu)
                    While reader.Read()
                        If reader.NodeType = XmlNodeType.Text Then
                            If vraciIdSklad Then idSklad = reader.Value
                            If vraciIdsSklad Then idsSklad = reader.Value
                            If vraciId Then id = reader.Value
                            If vraciIds Then ids = reader.Value
                            If vraciMnozstvi Then mnozstvi = reader.Value
                            If vraciText Then nazev = reader.Value
                        End If
                        If reader.NodeType = XmlNodeType.Element Then
                            If reader.Name = "vyd:vydejkaItem" Then
                                vraciPohyb = True
                            End If
                            If reader.Name = "inv:invoiceItem" Then
                                vraciPohyb = True
                            End If
                            If reader.Name = "pro:prodejkaItem" Then
                                vraciPohyb = True
                            End If
                            If reader.Name = "vch:voucherItem" Then
                                vraciPohyb = True
                            End If
                            ' Text and quantity are only picked up after an item element has
                            ' opened, so header elements with the same names outside items are
                            ' ignored.
                            If vraciPohyb And reader.Name = zkratka & ":text" Then
                                vraciText = True
                            End If
                            If vraciPohyb And reader.Name = zkratka & ":quantity" Then
                                vraciMnozstvi = True
                            End If
                            If vraciPohyb And reader.Name = zkratka & ":stockItem" Then
                                VraciStockItem = True
                            End If
                            'hlavička výdej, faktury, pokladny
                            If VraciStockItem And reader.Name = "typ:store" Then
                                vraciStore = True
                            End If
                            If vraciStore And reader.Name = "typ:id" Then
                                vraciIdSklad = True
                            End If
                            If vraciStore And reader.Name = "typ:ids" Then
                                vraciIdsSklad = True
                            End If
                            'položky prodejek
                            If VraciStockItem And reader.Name = "typ:stockItem" Then
                                vraciStockVyd = True
                            End If
                            If vraciStockVyd And reader.Name = "typ:id" Then
                                vraciId = True
                            End If
                            If vraciStockVyd And reader.Name = "typ:ids" Then
                                vraciIds = True
                            End If
                            If vraciPohyb And vraciStore And reader.Name = "typ:ids" Then
                                vraciIdsSklad = True
                            End If

                        End If
                        If reader.NodeType = XmlNodeType.EndElement Then
                            If vraciPohyb And reader.Name = zkratka & ":text" Then
                                vraciText = False
                            End If
                            If vraciPohyb And reader.Name = zkratka & ":quantity" Then
                                vraciMnozstvi = False
                            End If
                            If vraciPohyb And reader.Name = zkratka & ":stockItem" Then
                                VraciStockItem = False
                            End If
                            'hlavička výdej, faktury, pokladny
                            If VraciStockItem And reader.Name = "typ:store" Then
                                vraciStore = False
                            End If
                            If vraciStore And reader.Name = "typ:id" Then
                                vraciIdSklad = False
                            End If
                            If vraciStore And reader.Name = "typ:ids" Then
                                vraciIdsSklad = False
                            End If
                            'položky prodejky
                            If VraciStockItem And reader.Name = "typ:stockItem" Then
                                vraciStockVyd = False
                            End If
                            If vraciStockVyd And reader.Name = "typ:id" Then
                                vraciId = False
                            End If
                            If vraciStockVyd And reader.Name = "typ:ids" Then
                                vraciIds = False
                            End If
                            'konec záznamu
                            If reader.Name = "vyd:vydejkaItem" Or reader.Name = "inv:invoiceItem" Or reader.Name = "pro:prodejkaItem" Or reader.Name = "vch:voucherItem" Then
                                vraciPohyb = False
                                ReDim Preserve pole(item.Count, radek)
                                Dim itemPol As New DataPohybu
                                itemPol.Id = id
                                itemPol.Ids = ids
                                itemPol.IdSklad = idSklad
                                itemPol.IdsSklad = idsSklad
                                itemPol.Mnozstvi = mnozstvi
                                itemPol.Nazev = nazev
                                ' The comparison is as text. Items with no store ids are kept only
                                ' if sklad is empty.
                                If idsSklad = sklad Then
                                    navrat.Add(itemPol)
                                End If
                                radek += 1
                                idSklad = ""
                                idsSklad = ""
                                id = ""
                                ids = ""
                                mnozstvi = ""
                                nazev = ""
                            End If
                        End If
                    End While
                End Using
            Else : chyba = "Nenalezen soubor s vyexportovanými zásobami."
            End If

        Next
        ' Enrichment runs once over the records kept from all types together.
        navrat = doplnZKarty(navrat, zasoby, adresy)
        Return navrat
    End Function

    ''' <summary>
    ''' Runs on a worker thread. e.Argument is the Object array built by dejPohyby, read by
    ''' position, so indexes 0–11 must stay in the same order in both methods.
    ''' </summary>
    Private Sub BGW2_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles BGW2.DoWork
        Dim xDecSettings As New XmlWriterSettings
        Dim pathPohoda As String = e.Argument(0)
        Dim ICO As String = e.Argument(1)
        Dim Database As String = e.Argument(2)
        Dim nameUziv As String = e.Argument(3)
        Dim passUziv As String = e.Argument(4)
        Dim sklad As String = e.Argument(5)
        Dim typPohybu As String = e.Argument(6)
        Dim datumOd As String = e.Argument(7)
        Dim datumDo As String = e.Argument(8)
        Dim zasoby As List(Of DataZasoby) = e.Argument(9)
        Dim adresy As Object = e.Argument(10)
        Dim pocPohybu As Object = e.Argument(11)
        Dim zkratka As String = "dejPohyby"
        xDecSettings.Indent = True
        ' For each type, a request file is written to xml\dejPohyby<code>.xml and then sent before
        ' the next type is handled.
        Dim pohybArr As Object = typPohybu.Split(";")
        For j As Integer = 0 To pocPohybu - 1
            Dim typVyd As Boolean = pohybArr(j) = "VYD"
            Dim typFav As Boolean = pohybArr(j) = "FAV"
            Dim typPok As Boolean = pohybArr(j) = "POK"
            Dim typPro As Boolean = pohybArr(j) = "PRO"
            Dim zkratkapohybu As String = ""
            If typVyd Then zkratkapohybu = "výdej"
            If typFav Then zkratkapohybu = "faktury vydané"
            If typPok Then zkratkapohybu = "pokladna"
            If typPro Then zkratkapohybu = "prodejka"
            Dim idPohybu As String = zkratka & pohybArr(j)
            Using writer As XmlWriter = XmlWriter.Create(System.IO.Directory.GetCurrentDirectory() & "\xml\" & idPohybu & ".xml", xDecSettings)
                writer.WriteStartDocument()
                ' The prefixes ftr, lst and typ are declared on the root here. Child elements
                ' written with a Nothing namespace then resolve their prefix from these
                ' declarations; without them, XmlWriter cannot map those prefixes.
                writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                writer.WriteAttributeString("xmlns", "ftr", Nothing, "http://www.stormware.cz/schema/version_2/filter.xsd")
                writer.WriteAttributeString("xmlns", "lst", Nothing, "http://www.stormware.cz/schema/version_2/list.xsd")
                writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                writer.WriteAttributeString("id", idPohybu)
                writer.WriteAttributeString("ico", ICO)
                writer.WriteAttributeString("application", Application.ProductName)
                writer.WriteAttributeString("version", "2.0")
                writer.WriteAttributeString("note", "Získání seznamu pohybů - " & zkratkapohybu)

                writer.WriteStartElement("dat", "dataPackItem", Nothing)
                writer.WriteAttributeString("id", idPohybu)
                writer.WriteAttributeString("version", "2.0")

                ' Only one of the four flags can be true, so exactly one list request element is
                ' opened for a known code.
                If typVyd Then
                    writer.WriteStartElement("lst", "listVydejkaRequest", Nothing)
                    writer.WriteAttributeString("version", "2.0")
                    writer.WriteAttributeString("vydejkaVersion", "2.0")
                End If
                If typFav Then
                    writer.WriteStartElement("lst", "listInvoiceRequest", Nothing)
                    writer.WriteAttributeString("version", "2.0")
                    writer.WriteAttributeString("invoiceType", "issuedInvoice")
                    writer.WriteAttributeString("invoiceVersion", "2.0")
                End If
                If typPro Then
                    writer.WriteStartElement("lst", "listProdejkaRequest", Nothing)
                    writer.WriteAttributeString("version", "2.0")
                    writer.WriteAttributeString("prodejkaVersion", "2.0")
                End If
                If typPok Then
                    writer.WriteStartElement("lst", "listVoucherRequest", Nothing)
                    writer.WriteAttributeString("version", "2.0")
                    writer.WriteAttributeString("voucherVersion", "2.0")
                End If

                If typVyd Then
                    writer.WriteStartElement("lst", "requestVydejka", Nothing)
                End If
                If typFav Then
                    writer.WriteStartElement("lst", "requestInvoice", Nothing)
                End If
                If typPro Then
                    writer.WriteStartElement("lst", "requestProdejka", Nothing)
                End If
                If typPok Then
                    writer.WriteStartElement("lst", "requestVoucher", Nothing)
                End If

                ' The date filter is written only when both bounds are present. A single bound
                ' produces no filter at all, and all records are requested.
                If datumOd <> "" And datumDo <> "" Then
                    writer.WriteStartElement("ftr", "filter", Nothing)
                    writer.WriteStartElement("ftr", "dateFrom", Nothing)
                    writer.WriteValue(datumOd)
                    writer.WriteEndElement()
                    writer.WriteStartElement("ftr", "dateTill", Nothing)
                    writer.WriteValue(datumDo)
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                End If
                ' These four ends close the request element, the list request, dataPackItem and
                ' dataPack, in that order, matching the four elements opened for a known code.
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Close()
            End Using
            ' DejIni is called with the request id and database before each VolejPohodu call for
            ' the same id.
            kontrXml.DejIni(idPohybu, Database)
            ' VolejPohodu returns error text, and an empty string means the call succeeded.
            chyba = kontrXml.VolejPohodu(idPohybu, pathPohoda, nameUziv, passUziv, False)
            ' The first failure stops further requests, but parsing below still runs for every
            ' type and reads whatever response files exist.
            If chyba <> "" Then Exit For

        Next
        ' The list becomes e.Result, which the completion handler passes to EndDejPohyby.
        e.Result = DejPolePohybu(zkratka, typPohybu, pocPohybu, zasoby, sklad, adresy)
    End Sub

    ''' <summary>
    ''' When DoWork threw, the event carries an empty list and the error's message. The progress
    ''' window is hidden first either way.
    ''' </summary>
    Private Sub BGW2_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BGW2.RunWorkerCompleted
        Progress.Hide()
        If e.Error IsNot Nothing Then
            RaiseEvent EndDejPohyby(New List(Of DataPohybu), e.Error.Message)
        Else
            ' chyba holds the last error text assigned during the run: either VolejPohodu's result
            ' or the missing-file message.
            RaiseEvent EndDejPohyby(e.Result, chyba)
        End If
    End Sub

    ''' <summary>
    ''' Starts the export and returns at once; results arrive through EndDejPohyby. Calling it again
    ''' while the worker is still busy makes RunWorkerAsync throw InvalidOperationException.
    ''' </summary>
    Public Sub dejPohyby(ByVal pathPohoda As String, ByVal icZak As String, ByVal database As String, ByVal nameUziv As String, ByVal passUziv As String, ByVal sklad As String, typPohybu As String, ByVal pocPohybu As Integer, ByVal datumOd As Date, ByVal datumDo As Date, ByVal zasoby As List(Of DataZasoby), ByVal adresy As Object)
        ' The marquee window stays up until the completion handler hides it, including when DoWork
        ' throws.
        Progress.ShowIn(ProgressBarStyle.Marquee, "Načítám pohyby", "Načítám seznam pohybů ze software Pohoda.", "", "")
        Dim cisla As New Cisla
        ' Twelve slots, indexes 0 to 11, in the order DoWork unpacks them.
        Dim parameters(11) As Object
        parameters(0) = pathPohoda
        parameters(1) = icZak
        parameters(2) = database
        parameters(3) = nameUziv
        parameters(4) = passUziv
        parameters(5) = sklad
        parameters(6) = typPohybu
        ' A date left at its default (Nothing) means no date filter.
        If datumOd <> Nothing Then
            ' Dates are converted to text before the worker starts. An empty string is what DoWork
            ' tests to leave the filter out.
            parameters(7) = cisla.DejDatumPohoda(datumOd)
        Else : parameters(7) = ""
        End If
        If datumDo <> Nothing Then
            parameters(8) = cisla.DejDatumPohoda(datumDo)
        Else : parameters(8) = ""
        End If
        parameters(9) = zasoby
        parameters(10) = adresy
        parameters(11) = pocPohybu
        ' The array is passed as the worker's argument, so DoWork receives this same object in
        ' e.Argument.
        BGW2.RunWorkerAsync(parameters)
    End Sub

End Class
