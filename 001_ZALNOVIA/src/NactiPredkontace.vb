' Asks for a list of accounting items for one agenda in the background and hands it back through
' the DejData event. The public Sub DejPredkontace packs its arguments and starts BGW2. DoWork
' then writes a listAccountingDoubleEntryRequest XML file into the xml folder, passes that file's
' name to kontrXml, and keeps the returned text in chyba. The completed handler reads the data
' folder file through the DejPredkontace function, filtered by agenda, and raises DejData with
' that array and chyba. BackgroundWorker throws if it is started while busy, so only one request
' can run at a time.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Public Class NactiPredkontace
    ''' <summary>
    ''' DoWork sets this on the worker thread and RunWorkerCompleted reads it, so it holds the
    ''' current request's text only once the worker has finished.
    ''' </summary>
    Dim chyba As String = ""
    Dim kontrXml As New KontrolaXml

    Public Delegate Sub DejDataEventHandler(ByVal predkontace As Object, ByVal ok As String)
    Public Event DejData As DejDataEventHandler

    Private WithEvents BGW2 As New BackgroundWorker

    ''' <summary>
    ''' Mirrors the file naming in DoWork, which adds the icZak_ prefix only when mLicence is set,
    ''' so with mLicence False the reader looks for the plain predkontace.xml.
    ''' </summary>
    Private Function DejIc(ByVal mLicence As Boolean, ByVal ic As String) As String
        If mLicence Then
            Return ic
        End If
        Return ""
    End Function

    Private Sub BGW2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW2.DoWork
        ' The indices follow the array built in the public Sub DejPredkontace, where index 5 was
        ' stored as the string "True" or "False" and is converted back to Boolean below.
        Dim pathPohoda As String = e.Argument(0)
        Dim icZak As String = e.Argument(1)
        Dim database As String = e.Argument(2)
        Dim nameUziv As String = e.Argument(3)
        Dim passUziv As String = e.Argument(4)
        Dim mLicence As Boolean = e.Argument(5)
        Dim agenda As String = e.Argument(6)

        Dim file As String = "predkontace"
        ' For example, icZak "12345678" with mLicence set gives 12345678_predkontace.xml, and
        ' kontrXml receives the same base name.
        If mLicence Then file = icZak & "_" & file
        Dim settings As New XmlWriterSettings
        settings.Indent = True
        ' The path is relative to the current working directory, and an existing file with the
        ' same name is overwritten.
        Using writer As XmlWriter = XmlWriter.Create(Directory.GetCurrentDirectory() & "\xml\" & file & ".xml", settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
            writer.WriteAttributeString("xmlns", "lst", Nothing, "http://www.stormware.cz/schema/version_2/list.xsd")
            writer.WriteAttributeString("note", "Žádost o předkontace")
            writer.WriteAttributeString("version", "2.0")
            writer.WriteAttributeString("application", Application.ProductName)
            writer.WriteAttributeString("ico", icZak)
            writer.WriteAttributeString("id", "P001")

            writer.WriteStartElement("dat", "dataPackItem", Nothing)
            writer.WriteAttributeString("id", "001")
            writer.WriteAttributeString("version", "2.0")

            writer.WriteStartElement("lst", "listAccountingDoubleEntryRequest", Nothing)
            writer.WriteAttributeString("version", "1.1")
            writer.WriteEndElement() 'listAccountingDoubleEntry
            writer.WriteEndElement() 'dataPackItem
            writer.WriteEndDocument()
            writer.Flush()
        End Using

        kontrXml.DejIni(file, database)
        ' This runs synchronously on the worker thread, and whatever it returns becomes the second
        ' argument of DejData.
        chyba = kontrXml.VolejPohodu(file, pathPohoda, nameUziv, passUziv, True)

        ' Slots 1 and 2 stay Nothing because the completed handler reads only slots 0, 3 and 4.
        Dim vysledek(4) As Object
        vysledek(0) = agenda
        vysledek(3) = mLicence
        vysledek(4) = icZak
        e.Result = vysledek

    End Sub
    Public Function DejPredkontace(ByVal icZak As String, ByVal agenda As String) As Object
        ' Items are stored as columns because ReDim Preserve can only grow the last dimension.
        ' Without a file or a match the result is still one column of Nothing values, not an empty
        ' array.
        Dim pom(5, 0) As String
        Dim cesta As String = Directory.GetCurrentDirectory() & "\data\"
        ' An empty icZak selects the shared predkontace.xml.
        If (Not icZak.Equals("")) Then cesta &= icZak & "_"
        cesta &= "predkontace.xml"
        If (File.Exists(cesta)) Then
            Using reader As XmlReader = XmlReader.Create(cesta)
                Dim pomID As String = ""
                Dim pomCode As String = ""
                Dim pomAccounting As String = ""
                Dim pomDebit As String = ""
                Dim pomCredit As String = ""
                Dim pomAgenda As String = ""
                Dim predkontaceCitac As Integer = 0
                While reader.Read()
                    If reader.NodeType = XmlNodeType.Element Then
                        ' The attributes are captured from the start tag, but the item is kept
                        ' only when its end tag arrives.
                        If reader.Name = "lst:itemAccounting" Then
                            pomID = reader.GetAttribute("id")
                            pomCode = reader.GetAttribute("code")
                            pomAccounting = reader.GetAttribute("accounting")
                            pomDebit = reader.GetAttribute("debit")
                            pomCredit = reader.GetAttribute("credit")
                            pomAgenda = reader.GetAttribute("agenda")
                        End If
                    ElseIf reader.NodeType = XmlNodeType.EndElement Then
                        If reader.Name = "lst:itemAccounting" Then
                            If pomAgenda.Equals(agenda) Then
                                ' For the third matching item the counter is 2, so the array grows
                                ' to columns 0 to 2 and the earlier columns keep their values.
                                ReDim Preserve pom(5, predkontaceCitac)
                                pom(0, predkontaceCitac) = pomID
                                pom(1, predkontaceCitac) = pomCode
                                pom(2, predkontaceCitac) = pomAccounting
                                pom(3, predkontaceCitac) = pomDebit
                                pom(4, predkontaceCitac) = pomCredit
                                pom(5, predkontaceCitac) = pomAgenda
                                predkontaceCitac += 1
                            End If
                        End If

                        ' Clearing the fields after every end tag stops one item's values from
                        ' carrying over into the next.
                        pomID = ""
                        pomCode = ""
                        pomAccounting = ""
                        pomDebit = ""
                        pomCredit = ""
                        pomAgenda = ""
                    End If
                End While
            End Using
        End If
        Return pom
    End Function
    ''' <summary>
    ''' This runs on the thread that started the worker, so DejData reaches the caller there
    ''' together with chyba set in DoWork. If DoWork threw, DejData carries its message and no data.
    ''' </summary>
    Private Sub BGW2_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW2.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            RaiseEvent DejData(Nothing, e.Error.Message)
            Return
        End If
        Dim agenda As String = e.Result(0)
        Dim mLicence As Boolean = e.Result(3)
        Dim icZak As String = e.Result(4)

        Dim pole As Object = DejPredkontace(DejIc(mLicence, icZak), agenda)

        RaiseEvent DejData(pole, chyba)
    End Sub

    Public Sub DejPredkontace(ByVal pathPohoda As String, ByVal icZak As String, ByVal database As String, ByVal nameUziv As String, ByVal passUziv As String, ByVal mLicence As Boolean, ByVal agenda As String)
        ' With an empty path nothing is started and DejData is never raised.
        If Not pathPohoda = "" Then
            Dim pom(8) As String
            pom(0) = pathPohoda
            pom(1) = icZak
            pom(2) = database
            pom(3) = nameUziv
            pom(4) = passUziv
            pom(5) = mLicence
            pom(6) = agenda

            ' This throws InvalidOperationException if a previous request is still running.
            BGW2.RunWorkerAsync(pom)
        End If
    End Sub

End Class
