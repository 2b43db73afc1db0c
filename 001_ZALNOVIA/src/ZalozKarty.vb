' Creates stock cards in Pohoda for the requested items it does not already hold. ZalKarty stores
' its arguments in the fields ending in 2 and asks DejZas for the current stock. When DejZas
' answers, DejZas_EndDejZas keeps only the missing items. If any remain, it starts BGW1 with the
' fields packed into an array. DoWork writes xml\zalKarty.xml under the current directory, hands
' its name to kontrXml and keeps the returned text in chyba. Each path shown ends by raising
' EndZalozKarty, with an empty string when nothing had to be created.
Imports System.Xml
Imports System.ComponentModel

Public Class ZalozKarty

    WithEvents BGW1 As New BackgroundWorker

    ''' <summary>
    ''' DoWork writes this field and RunWorkerCompleted reads it, and RunWorkerCompleted runs only
    ''' after DoWork has finished. DoWork assigns it on every run, either from VolejPohodu or from
    ''' an exception message.
    ''' </summary>
    Dim chyba As String = ""
    Dim Progress As New ZALNOVIA.Progress
    Dim kontrXml As New ZALNOVIA.KontrolaXml
    ''' <summary>
    ''' These fields carry the ZalKarty arguments across the asynchronous DejZas call to
    ''' DejZas_EndDejZas, which copies them into the worker's argument array.
    ''' </summary>
    Dim pathPohoda2 As String = ""
    Dim icZak2 As String = ""
    Dim database2 As String = ""
    Dim nameUziv2 As String = ""
    Dim passUziv2 As String = ""
    Dim sklad2 As String = ""
    ''' <summary>
    ''' Holds the requested items until DejZas answers, then is replaced by the filtered list of
    ''' missing items.
    ''' </summary>
    Dim poleZas2 As List(Of DataZasoby)
    Dim idAdresa2 As String = ""
    Dim idsCenSkp2 As String = ""

    WithEvents DejZas As ZALNOVIA.DejZas = New ZALNOVIA.DejZas
    Dim cis As New ZALNOVIA.Cisla

    ''' <summary>
    ''' Returns the items of poleZas2 (the request) that match no entry of zasoby (the existing
    ''' stock). A match is an equal non-empty Kod or an equal non-empty Ean on the same existing
    ''' entry, and the first match stops the search. Items with both Kod and Ean empty are never
    ''' returned. Example: request Kod "A1" against existing Kod "A1" is dropped; request Kod "" Ean
    ''' "111" against existing Ean "111" is dropped; request Kod "B2" with no equal Kod or Ean is
    ''' returned.
    ''' </summary>
    Private Function DejNenalezeneKarty(ByVal zasoby As List(Of DataZasoby)) As List(Of DataZasoby)
        Dim ret As New List(Of DataZasoby)
        For i As Integer = 0 To poleZas2.Count - 1
            Dim neni As Boolean = True
            If poleZas2(i).Kod = "" And poleZas2(i).Ean = "" Then
                neni = False
            Else
                For j As Integer = 0 To zasoby.Count - 1
                    If Not poleZas2(i).Kod = "" Then
                        If poleZas2(i).Kod = zasoby(j).Kod Then
                            neni = False
                            Exit For
                        End If
                    End If
                    If Not poleZas2(i).Ean = "" Then
                        If poleZas2(i).Ean = zasoby(j).Ean Then
                            neni = False
                            Exit For
                        End If
                    End If
                Next
            End If
            If neni Then
                ret.Add(poleZas2(i))
            End If
        Next
        Return ret
    End Function

    Private Sub BGW1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork

        Dim Name_File As String = "zalKarty"
        ' e.Argument is the Object array built in DejZas_EndDejZas. Its indexes 0–8 are read here
        ' by late binding, so both orders must match.
        Dim pathPohoda As String = e.Argument(0)
        Dim icZak As String = e.Argument(1)
        Dim database As String = e.Argument(2)
        Dim nameUziv As String = e.Argument(3)
        Dim passUziv As String = e.Argument(4)
        Dim sklad As String = e.Argument(5)
        Dim poleZas As List(Of DataZasoby) = e.Argument(6)
        Dim idAdresa As String = e.Argument(7)
        Dim idsCenSkp As String = e.Argument(8)

        Try
            Dim xmlSettings As New XmlWriterSettings()
            xmlSettings.Indent = True
            Dim datum As String = DateTime.Now.Year & "-" & DateTime.Now.Month.ToString("D2") & "-" & DateTime.Now.Day.ToString("D2")

            ' The file is overwritten on each run. The xml folder must already exist under the
            ' current working directory, or Create throws and the message ends up in chyba.
            Using xmlWriter As XmlWriter = XmlWriter.Create(System.IO.Directory.GetCurrentDirectory & "\xml\" & Name_File & ".xml", xmlSettings)
                '  Begin writing.
                xmlWriter.WriteStartDocument()
                ' The root dataPack declares the dat, typ and stk prefixes used by every element
                ' below, and its ico attribute carries icZak.
                xmlWriter.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                xmlWriter.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                xmlWriter.WriteAttributeString("xmlns", "stk", Nothing, "http://www.stormware.cz/schema/version_2/stock.xsd")
                xmlWriter.WriteAttributeString("xmlns", "dat", Nothing, "http://www.stormware.cz/schema/version_2/data.xsd")
                xmlWriter.WriteAttributeString("note", "Založení karet")
                xmlWriter.WriteAttributeString("version", "2.0")
                xmlWriter.WriteAttributeString("application", Application.ProductName)
                xmlWriter.WriteAttributeString("ico", icZak)
                xmlWriter.WriteAttributeString("id", "ZalKar")

                For j As Integer = 0 To poleZas.Count - 1
                    xmlWriter.WriteStartElement("dat", "dataPackItem", Nothing)
                    xmlWriter.WriteAttributeString("version", "2.0")
                    ' Item ids come from the loop index padded to two digits, e.g. j = 3 gives
                    ' ZalKar03 and j = 120 gives ZalKar120.
                    xmlWriter.WriteAttributeString("id", "ZalKar" & j.ToString("D2"))

                    xmlWriter.WriteStartElement("stk", "stock", Nothing)
                    xmlWriter.WriteAttributeString("version", "2.0")

                    xmlWriter.WriteStartElement("stk", "stockHeader", Nothing)

                    xmlWriter.WriteStartElement("stk", "stockType", Nothing)
                    xmlWriter.WriteValue("card")
                    xmlWriter.WriteEndElement() ' Zavře WriteStartElement stockType

                    If Not poleZas(j).Kod = "" Then
                        xmlWriter.WriteStartElement("stk", "code", Nothing)
                        xmlWriter.WriteValue(poleZas(j).Kod)
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement code
                    End If

                    If Not poleZas(j).Ean = "" Then
                        xmlWriter.WriteStartElement("stk", "EAN", Nothing)
                        xmlWriter.WriteValue(poleZas(j).Ean)
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement EAN
                    End If

                    If Not poleZas(j).Name = "" Then
                        xmlWriter.WriteStartElement("stk", "name", Nothing)
                        xmlWriter.WriteValue(poleZas(j).Name)
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement name
                    End If

                    ' Unlike the optional fields, both VAT rates are always written, with "high"
                    ' when the item gives none.
                    If Not poleZas(j).DPHNakup = "" Then
                        xmlWriter.WriteStartElement("stk", "purchasingRateVAT", Nothing)
                        xmlWriter.WriteValue(poleZas(j).DPHNakup)
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement purchasingRateVAT
                    Else
                        xmlWriter.WriteStartElement("stk", "purchasingRateVAT", Nothing)
                        xmlWriter.WriteValue("high")
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement purchasingRateVAT
                    End If

                    ' Prices go through cis.DejCisloPohoda before writing; the raw string is not
                    ' written.
                    If Not poleZas(j).CenaZaMjNakup = "" Then
                        xmlWriter.WriteStartElement("stk", "purchasingPrice", Nothing)
                        xmlWriter.WriteValue(cis.DejCisloPohoda(poleZas(j).CenaZaMjNakup))
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement purchasingPrice
                    End If

                    If Not poleZas(j).DPHProdej = "" Then
                        xmlWriter.WriteStartElement("stk", "sellingRateVAT", Nothing)
                        xmlWriter.WriteValue(poleZas(j).DPHProdej)
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement sellingRateVAT
                    Else
                        xmlWriter.WriteStartElement("stk", "sellingRateVAT", Nothing)
                        xmlWriter.WriteValue("high")
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement sellingRateVAT
                    End If

                    If Not poleZas(j).CenaZaMjProdej = "" Then
                        xmlWriter.WriteStartElement("stk", "sellingPrice", Nothing)
                        xmlWriter.WriteValue(cis.DejCisloPohoda(poleZas(j).CenaZaMjProdej))
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement sellingPrice
                    End If

                    ' The unit is fixed to ks for every card.
                    xmlWriter.WriteStartElement("stk", "unit", Nothing)
                    xmlWriter.WriteValue("ks")
                    xmlWriter.WriteEndElement() ' Zavře WriteStartElement unit

                    ' Storage comes from each item's own Sklad. The sklad argument of ZalKarty is
                    ' used only for the DejZas stock read.
                    If Not poleZas(j).Sklad = "" Then
                        xmlWriter.WriteStartElement("stk", "storage", Nothing)
                        xmlWriter.WriteStartElement("typ", "ids", Nothing)
                        xmlWriter.WriteValue(poleZas(j).Sklad)
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement ids
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement storage
                    End If

                    ' The supplier link is written only when idAdresa is non-empty, and then the
                    ' same link goes to every item.
                    If Not idAdresa = "" Then
                        xmlWriter.WriteStartElement("stk", "supplier", Nothing)
                        xmlWriter.WriteStartElement("typ", "id", Nothing)
                        xmlWriter.WriteValue(idAdresa)
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement id
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement supplier
                    End If

                    ' typePrice is always written, even when idsCenSkp is empty.
                    xmlWriter.WriteStartElement("stk", "typePrice", Nothing)
                    xmlWriter.WriteStartElement("typ", "ids", Nothing)
                    xmlWriter.WriteValue(idsCenSkp)
                    xmlWriter.WriteEndElement() ' Zavře WriteStartElement ids
                    xmlWriter.WriteEndElement() ' Zavře WriteStartElement typePrice

                    xmlWriter.WriteStartElement("stk", "note", Nothing)
                    xmlWriter.WriteValue("Vytvořeno: " & Application.ProductName)
                    xmlWriter.WriteEndElement() ' Zavře WriteStartElement note

                    If Not poleZas(j).ObjNazev = "" Then
                        xmlWriter.WriteStartElement("stk", "orderName", Nothing)
                        xmlWriter.WriteValue(poleZas(j).ObjNazev)
                        xmlWriter.WriteEndElement() ' Zavře WriteStartElement orderName
                    End If

                    ' The three closes must stay in this order, stockHeader, stock, dataPackItem,
                    ' to match the opens above.
                    xmlWriter.WriteEndElement() ' Zavře WriteStartElement stockHeader

                    xmlWriter.WriteEndElement() ' Zavře WriteStartElement stock

                    xmlWriter.WriteEndElement() ' Zavře WriteStartElement dataPackItem
                Next

                ' End tag and document.
                xmlWriter.WriteEndElement() ' Zavře WriteStartElement dataPack
                xmlWriter.WriteEndDocument()
                xmlWriter.Flush()
            End Using
            ' These calls come after the Using block, so the XML file is complete and closed
            ' before kontrXml receives its name.
            kontrXml.DejIni(Name_File, database)
            ' Whatever text VolejPohodu returns becomes the result reported through EndZalozKarty.
            chyba = kontrXml.VolejPohodu(Name_File, pathPohoda, nameUziv, passUziv, False)
        Catch ex As Exception
            ' Any failure while writing the file or calling Pohoda is kept as its message instead
            ' of being thrown.
            chyba = ex.Message
        End Try
    End Sub

    Private Sub BGW1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        ' Hides the progress form shown in DejZas_EndDejZas before chyba is reported.
        Progress.Hide()
        RaiseEvent EndZalozKarty(chyba)
    End Sub

    ''' <summary>
    ''' Only starts the work. The result arrives later through EndZalozKarty, after DejZas answers
    ''' and, when needed, the worker finishes.
    ''' </summary>
    Sub ZalKarty(ByVal pathPohoda As String, ByVal icZak As String, ByVal database As String, ByVal nameUziv As String, ByVal passUziv As String, ByVal sklad As String, ByVal poleZas As List(Of DataZasoby), ByVal idAdresa As String, ByVal idsCenSkp As String)
        pathPohoda2 = pathPohoda
        icZak2 = icZak
        database2 = database
        nameUziv2 = nameUziv
        passUziv2 = passUziv
        sklad2 = sklad
        poleZas2 = poleZas
        idAdresa2 = idAdresa
        idsCenSkp2 = idsCenSkp

        ' Reads the current stock with the same connection data; the last two arguments are passed
        ' as Nothing.
        DejZas.dejZasoby(pathPohoda, icZak, database, nameUziv, passUziv, sklad, Nothing, Nothing)
    End Sub

    Private Sub DejZas_EndDejZas(zasoby As List(Of DataZasoby), chyba As String) Handles DejZas.EndDejZas
        ' A failed read of the existing stock ends here with its text; every card would look missing.
        If Not chyba = "" Then
            RaiseEvent EndZalozKarty(chyba)
            Return
        End If
        ' Replaces the requested list with only the missing items, so the worker sends no card
        ' that already exists.
        poleZas2 = DejNenalezeneKarty(zasoby)

        ' When every item already exists, or no item has a Kod or Ean, the event is raised with an
        ' empty string and no XML is written.
        If poleZas2.Count > 0 Then
            Progress.ShowIn(ProgressBarStyle.Marquee, "Založení karet", "Probíhá zakládání karet.", "", "")
            ' Only indexes 0–8 are filled, the same positions DoWork reads.
            Dim args(9) As Object
            args(0) = pathPohoda2
            args(1) = icZak2
            args(2) = database2
            args(3) = nameUziv2
            args(4) = passUziv2
            args(5) = sklad2
            args(6) = poleZas2
            args(7) = idAdresa2
            args(8) = idsCenSkp2

            ' Throws if BGW1 is still busy from an earlier call.
            BGW1.RunWorkerAsync(args)
        Else
            RaiseEvent EndZalozKarty("")
        End If
    End Sub

    Public Event EndZalozKarty(ByVal chyba As String)


End Class
