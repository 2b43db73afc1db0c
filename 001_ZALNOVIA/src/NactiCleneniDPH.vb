' Requests a VAT classification list in the background and hands the entries for one agenda back
' through the DejData event. The seven-argument Nacti starts BGW2. DoWork writes the request XML
' under xml\, passes it to kontrXml and keeps the returned text in chyba. RunWorkerCompleted then
' parses data\[ic_]cleneni_dph.xml with the two-argument Nacti and raises DejData with the array
' and chyba. chyba is written on the worker thread and read only after completion, and starting
' again while BGW2 is busy makes RunWorkerAsync throw.
Imports System.ComponentModel

Public Class NactiCleneniDPH

    Private WithEvents BGW2 As New BackgroundWorker
    Private chyba As String = ""
    Private kontrXml As New KontrolaXml
    Private xlname As String = "cleneni_dph"

    ''' <summary>
    ''' Gives the file-name prefix: ic only when mLicence is set, otherwise an empty string, which
    ''' Nacti treats as no prefix.
    ''' </summary>
    Private Function DejIc(ByVal mLicence As Boolean, ByVal ic As String) As String
        If mLicence Then
            Return ic
        End If
        Return ""
    End Function

    Private Sub BGW2_DoWork(sender As Object, e As DoWorkEventArgs) Handles BGW2.DoWork
        Dim pathPohoda As String = e.Argument(0)
        Dim ic As String = e.Argument(1)
        Dim database As String = e.Argument(2)
        Dim uziv As String = e.Argument(3)
        Dim heslo As String = e.Argument(4)
        ' Slot 5 arrives as the string made by CStr(mLicence), such as "True", and is converted
        ' back to Boolean here.
        Dim mLicence As Boolean = e.Argument(5)
        Dim agenda As String = e.Argument(6)
        ' The local copy shadows the field, so the prefix added below never accumulates across
        ' runs; ic 12345678 with a licence gives 12345678_cleneni_dph.
        Dim xlname As String = Me.xlname

        If mLicence Then
            xlname = ic & "_" & xlname
        End If

        Dim settings As New System.Xml.XmlWriterSettings With {
        .Indent = True
    }
        ' The request goes to the xml subfolder of the current directory, which must already
        ' exist, while Nacti reads from the data subfolder.
        Using writer = System.Xml.XmlWriter.Create(System.IO.Directory.GetCurrentDirectory & "\xml\" & xlname & ".xml", settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
            writer.WriteAttributeString("xmlns", "lst", Nothing, "http://www.stormware.cz/schema/version_2/list.xsd")
            writer.WriteAttributeString("note", "Žádost o členění DPH")
            writer.WriteAttributeString("version", "2.0")
            writer.WriteAttributeString("application", Application.ProductName)
            writer.WriteAttributeString("ico", ic)
            writer.WriteAttributeString("id", "CGPH001")
            writer.WriteStartElement("dat", "dataPackItem", Nothing)
            writer.WriteAttributeString("id", "CDPH001")
            writer.WriteAttributeString("version", "2.0")
            writer.WriteStartElement("lst", "listClassificationVATRequest", Nothing)
            writer.WriteAttributeString("version", "2.0")
            writer.WriteAttributeString("classificationVATVersion", "2.0")
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Flush()
        End Using

        kontrXml.DejIni(xlname, database)
        chyba = kontrXml.VolejPohodu(xlname, pathPohoda, uziv, heslo, True)

        ' Slots 1 and 2 stay empty; RunWorkerCompleted reads only agenda, mLicence and ic.
        e.Result = New Object() {agenda, Nothing, Nothing, mLicence, ic}
    End Sub

    Public Event DejData(pole As Object, ok As String)

    Public Function Nacti(ByVal icZak As String, ByVal agenda As String) As Object
        ' Items are stored as columns because ReDim Preserve can only grow the last dimension;
        ' rows 0 to 5 hold id, code, accounting, debit, credit and agenda. With no file or no
        ' match, the single column stays all Nothing.
        Dim poleXmlAgenda(5, 0) As String
        Dim xmlPohoda As String = System.IO.Directory.GetCurrentDirectory & "\data\"
        If Not icZak.Equals("") Then
            xmlPohoda &= icZak & "_"
        End If
        xmlPohoda &= xlname & ".xml"

        If System.IO.File.Exists(xmlPohoda) Then
            Using reader = System.Xml.XmlReader.Create(xmlPohoda)
                Dim itemId As String = ""
                Dim code As String = ""
                Dim accounting As String = ""
                Dim debit As String = ""
                Dim credit As String = ""
                Dim agendaXml As String = ""
                Dim x As Integer = 0
                While reader.Read()
                    If reader.NodeType = Xml.XmlNodeType.Element Then
                        ' Attributes are captured at the opening tag and stored only at an
                        ' itemAccounting end tag, and only when the item's agenda equals the
                        ' requested one.
                        If (reader.Name = "lst:itemAccounting") Then
                            itemId = reader.GetAttribute("id")
                            code = reader.GetAttribute("code")
                            accounting = reader.GetAttribute("accounting")
                            debit = reader.GetAttribute("debit")
                            credit = reader.GetAttribute("credit")
                            agendaXml = reader.GetAttribute("agenda")
                        End If
                    End If
                    If reader.NodeType = Xml.XmlNodeType.EndElement Then
                        If (reader.Name = "lst:itemAccounting") Then
                            If agendaXml.Equals(agenda) Then
                                ReDim Preserve poleXmlAgenda(5, x)
                                poleXmlAgenda(0, x) = itemId
                                poleXmlAgenda(1, x) = code
                                poleXmlAgenda(2, x) = accounting
                                poleXmlAgenda(3, x) = debit
                                poleXmlAgenda(4, x) = credit
                                poleXmlAgenda(5, x) = agendaXml

                                x += 1
                            End If
                        End If
                        ' Clearing at every end tag keeps one item's values from carrying into the
                        ' next.
                        itemId = ""
                        code = ""
                        accounting = ""
                        debit = ""
                        credit = ""
                        agendaXml = ""
                    End If
                End While
            End Using
        End If
        Return poleXmlAgenda
    End Function

    Private Sub BGW2_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGW2.RunWorkerCompleted
        ' If DoWork threw, DejData carries its message and no data.
        If e.Error IsNot Nothing Then
            RaiseEvent DejData(Nothing, e.Error.Message)
            Return
        End If
        Dim agenda As String = e.Result(0)
        Dim mlicence As Boolean = e.Result(3)
        Dim ic As String = e.Result(4)


        ' Uses the same prefix rule as DoWork, so the file read carries the ic prefix only when
        ' licensed.
        Dim pole As Object = Nacti(DejIc(mlicence, ic), agenda)

        RaiseEvent DejData(pole, chyba)
    End Sub

    Public Sub Nacti(ByVal pathPohoda As String, ByVal icZak As String, ByVal database As String, ByVal nameUziv As String, ByVal passUziv As String, ByVal mLicence As Boolean, ByVal agenda As String)
        ' With an empty path nothing starts and DejData is never raised.
        If Not pathPohoda = "" Then
            BGW2.RunWorkerAsync(New String() {pathPohoda, icZak, database, nameUziv, passUziv, CStr(mLicence), agenda, Nothing, Nothing})
        End If
    End Sub
End Class
