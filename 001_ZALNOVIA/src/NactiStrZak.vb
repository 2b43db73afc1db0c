' Fetches the lists of cost centres and contracts from the accounting system on a background
' thread and hands them to the caller through the DejData event. Nacti packs its arguments into a
' string array and starts BGW2. BGW2_DoWork writes one request XML per list into the xml folder
' under the current directory and passes each to kontrXml, collecting any error text in chyba.
' When the worker finishes, BGW2_RunWorkerCompleted reads the matching files from the data folder
' with NactiStrediska and NactiZak and raises DejData with both arrays and the error text. With
' the licence flag set, every file name is prefixed with the company ID and an underscore.
Imports System.ComponentModel
Imports System.Xml
Imports System.IO

Public Class NactiStrZak
    WithEvents BGW2 As New BackgroundWorker
    Dim Progress As New Progress
    ''' <summary>
    ''' Shared between the worker and the completion handler. The centre step in BGW2_DoWork assigns
    ''' it, replacing text left by an earlier run, and the contract step appends to it.
    ''' </summary>
    Dim chyba As String = ""
    ''' <summary>
    ''' One instance serves both requests. Each step calls DejIni with the file name and database
    ''' before VolejPohodu processes that same file.
    ''' </summary>
    Dim kontrXml As New KontrolaXml

    ''' <summary>
    ''' strediska and zakazky are string arrays with three rows and one column per record. ok is the
    ''' collected error text, which is empty when neither step reported anything.
    ''' </summary>
    Public Event DejData(ByVal strediska As Object, ByVal zakazky As Object, ByVal ok As String)

    ''' <summary>
    ''' Gives the file-name prefix used when reading results. For example, DejIc(False, "123") gives
    ''' "" and DejIc(True, "123") gives "123".
    ''' </summary>
    Private Function DejIc(ByVal mLIcence As Boolean, ByVal ic As String) As String
        If Not mLicence Then
            Return ""
        Else
            Return ic
        End If
    End Function

    ''' <summary>
    ''' Runs on the worker thread. The order of arguments is fixed by Nacti: path, company ID, database,
    ''' user name, password, licence flag.
    ''' </summary>
    Private Sub BGW2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGW2.DoWork

        Dim pathPohoda As String = e.Argument(0)
        Dim ic As String = e.Argument(1)
        Dim databaze As String = e.Argument(2)
        Dim name As String = e.Argument(3)
        Dim pass As String = e.Argument(4)
        ' The flag arrives as the text "True" or "False" because Nacti packs everything into a String
        ' array. It converts back to Boolean where it is tested.
        Dim mLicence As String = e.Argument(5)
        Dim subor As String = "strediska"

        ' With the flag "True" and ic "123", subor becomes "123_strediska", so the request is
        ' written to xml\123_strediska.xml.
        If mLicence Then subor = ic + "_" + subor


        Dim settingsStr As New XmlWriterSettings()
        settingsStr.Indent = True
        Try
            ' The Using block closes the request file before the accounting system is asked to
            ' process it.
            Using writerStr As XmlWriter = XmlWriter.Create(Directory.GetCurrentDirectory + "\xml\" + subor + ".xml", settingsStr)
                writerStr.WriteStartDocument()
                writerStr.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                ' The lst prefix is declared here, before any element uses it. The elements
                ' below pass Nothing as their namespace and resolve the prefix from what is already
                ' in scope.
                writerStr.WriteAttributeString("xmlns", "lst", Nothing, "http://www.stormware.cz/schema/version_2/list.xsd")
                writerStr.WriteAttributeString("note", "Export Středisek")
                writerStr.WriteAttributeString("version", "2.0")
                writerStr.WriteAttributeString("application", "ImportPolozkovychDokladu")
                ' The company ID is sent in the ico attribute whether or not the licence flag is
                ' set. Only the file name depends on the flag.
                writerStr.WriteAttributeString("ico", ic)
                writerStr.WriteAttributeString("id", "str001")
                writerStr.WriteStartElement("dat", "dataPackItem", Nothing)
                writerStr.WriteAttributeString("id", "str01")
                writerStr.WriteAttributeString("version", "2.0")
                ' listCentreRequest is written with only a version attribute and no child
                ' elements.
                writerStr.WriteStartElement("lst", "listCentreRequest", Nothing)
                writerStr.WriteAttributeString("version", "1.1")
                writerStr.WriteEndElement()
                writerStr.WriteEndElement()
                writerStr.WriteEndDocument()
                writerStr.Flush()
            End Using
            kontrXml.DejIni(subor, databaze)
            chyba = kontrXml.VolejPohodu(subor, pathPohoda, name, pass, True)
        Catch ex As Exception
            ' Any exception while writing or sending replaces chyba with this step's message. The
            ' contract step below still runs.
            chyba = "Import neproběhl: " + subor + " " + ex.Message
        End Try

        subor = "zakazky"
        If mLicence Then subor = ic + "_" + subor
        Dim settingsZak = New XmlWriterSettings()
        settingsZak.Indent = True
        Try
            Using writerZak As XmlWriter = XmlWriter.Create(Directory.GetCurrentDirectory + "\xml\" + subor + ".xml", settingsZak)
                writerZak.WriteStartDocument()
                writerZak.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                ' The typ, ftr and lCon prefixes are declared on the root. This lets the nested
                ' lCon elements, which pass Nothing as their namespace, resolve their prefix.
                writerZak.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                writerZak.WriteAttributeString("xmlns", "ftr", Nothing, "http://www.stormware.cz/schema/version_2/filter.xsd")
                writerZak.WriteAttributeString("xmlns", "lCon", Nothing, "http://www.stormware.cz/schema/version_2/list_contract.xsd")
                writerZak.WriteAttributeString("note", "Export Zakázek")
                writerZak.WriteAttributeString("version", "2.0")
                writerZak.WriteAttributeString("application", "ImportPolozkovychDokladu")
                writerZak.WriteAttributeString("ico", ic)
                writerZak.WriteAttributeString("id", "Zak001")
                writerZak.WriteStartElement("dat", "dataPackItem", Nothing)
                writerZak.WriteAttributeString("id", "zak01")
                writerZak.WriteAttributeString("version", "2.0")
                writerZak.WriteStartElement("lCon", "listContractRequest", Nothing)

                writerZak.WriteAttributeString("version", "2.0")
                writerZak.WriteAttributeString("contractVersion", "2.0")
                writerZak.WriteStartElement("lCon", "requestContract", Nothing)

                ' The three WriteEndElement calls close requestContract, listContractRequest and
                ' dataPackItem in that order. WriteEndDocument then closes dataPack.
                writerZak.WriteEndElement()
                writerZak.WriteEndElement()
                writerZak.WriteEndElement()
                writerZak.WriteEndDocument()
                writerZak.Flush()

            End Using

            kontrXml.DejIni(subor, databaze)
            ' The contract step's text is added to the centre step's, so the caller learns of
            ' either failure.
            chyba = (chyba + vbNewLine + kontrXml.VolejPohodu(subor, pathPohoda, name, pass, True)).Trim()
        Catch ex As Exception
            ' Trim drops the leading line break when the centre step left chyba empty: "" plus a
            ' newline plus the message becomes just the message.
            chyba = (chyba + vbNewLine + "Import neproběhl: " + subor + " " + ex.Message).Trim()
        End Try

        ' The completion handler cannot see e.Argument, so the licence flag (still the text "True"
        ' or "False") and the company ID are passed on through e.Result.
        e.Result = New Object() {mLicence, ic}
    End Sub

    Function NactiStrediska(ByVal icZak As String)
        ' The array starts with one column. A missing file or one with no centres therefore
        ' returns a 3x1 array of Nothing rather than an empty array.
        Dim strediska(2, 0) As String
        Dim nZaz As Integer = 0
        Dim subor As String = "strediska"

        ' An empty icZak selects the unprefixed file name.
        If Not icZak.Equals("") Then subor = icZak + "_" + subor

        If System.IO.File.Exists(Directory.GetCurrentDirectory + "\data\" + subor + ".xml") Then
            Using reader As XmlReader = XmlReader.Create(Directory.GetCurrentDirectory + "\data\" + subor + ".xml")
                While reader.Read()
                    If reader.NodeType = XmlNodeType.Element Then
                        ' The match is on the qualified name, so the file must use the lst prefix.
                        ' A missing id, code or name attribute leaves Nothing in that row.
                        If reader.Name = "lst:itemCentre" Then
                            ' ReDim Preserve can only grow the last dimension, so records are
                            ' columns. With two centres, the first match keeps (2,0) and the
                            ' second grows the array to (2,1), giving 3x2.
                            ReDim Preserve strediska(2, nZaz)
                            strediska(0, nZaz) = reader.GetAttribute("id")
                            strediska(1, nZaz) = reader.GetAttribute("code")
                            strediska(2, nZaz) = reader.GetAttribute("name")
                            nZaz += 1
                        End If
                    End If
                End While
            End Using
        End If
        Return strediska
    End Function

    ''' <summary>
    ''' Streams the contract file and uses flags to remember which element's text comes next. Each
    ''' con:contractDesc yields one column of id, requested number and text, with the same 3x1
    ''' fallback as NactiStrediska.
    ''' </summary>
    Function NactiZak(ByVal icZak As String)
        Dim zakazky(2, 0) As String
        Dim nZaz As Integer = 0
        Dim subor As String = "zakazky"

        If Not icZak.Equals("") Then subor = icZak + "_" + subor

        If System.IO.File.Exists(Directory.GetCurrentDirectory + "\data\" + subor + ".xml") Then
            Using reader As XmlReader = XmlReader.Create(Directory.GetCurrentDirectory + "\data\" + subor + ".xml")
                Dim bnumber As Boolean = False
                Dim bcontractDesc As Boolean = False
                Dim bnumberRequested As Boolean = False
                Dim bid As Boolean = False
                Dim btext As Boolean = False
                Dim idZak As String = ""
                Dim cisloZak As String = ""
                Dim popis As String = ""
                While reader.Read()
                    If reader.NodeType = XmlNodeType.Element Then
                        If reader.Name = "con:number" Then
                            bnumber = True
                        End If
                        If reader.Name = "con:contractDesc" Then
                            bcontractDesc = True
                        End If

                        ' Only an id inside contractDesc is taken as the contract id.
                        If reader.Name = "con:id" And bcontractDesc Then
                            bid = True
                        End If

                        If reader.Name = "typ:numberRequested" Then
                            bnumberRequested = True
                        End If

                        If reader.Name = "con:text" Then
                            btext = True
                        End If

                    ElseIf reader.NodeType = XmlNodeType.Text And bcontractDesc And bid Then
                        idZak = reader.Value
                        bcontractDesc = False
                        bid = False
                    ElseIf reader.NodeType = XmlNodeType.Text And bnumberRequested Then
                        cisloZak = reader.Value
                        bnumber = False
                        bnumberRequested = False
                    ElseIf reader.NodeType = XmlNodeType.Text And btext Then
                        popis = reader.Value
                        btext = False

                    ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "con:contractDesc" Then
                        ReDim Preserve zakazky(2, nZaz)
                        zakazky(0, nZaz) = idZak
                        zakazky(1, nZaz) = cisloZak
                        zakazky(2, nZaz) = popis
                        nZaz += 1
                        idZak = ""
                        cisloZak = ""
                        popis = ""
                        bnumber = False
                        bcontractDesc = False
                        bnumberRequested = False
                        bid = False
                        btext = False
                    End If
                End While
            End Using
        End If
        Return zakazky
    End Function

    Private Sub BGW2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW2.RunWorkerCompleted
        ' The text "True" or "False" from BGW2_DoWork converts back to Boolean here.
        Dim mLicence As Boolean = e.Result(0)
        Dim ic As String = e.Result(1)
        ' DejIc gives "" without the licence, so the unprefixed file names are read, matching the
        ' names of the requests in BGW2_DoWork.
        Dim strediska = NactiStrediska(DejIc(mLicence, ic))
        Dim zakazky = NactiZak(DejIc(mLicence, ic))
        RaiseEvent DejData(strediska, zakazky, chyba)
    End Sub

    Sub Nacti(ByVal pathPohoda As String,
          ByVal icZak As String,
          ByVal database As String,
          ByVal nameUziv As String,
          ByVal passUziv As String,
          ByVal mLicence As Boolean)


        ' An empty path starts no work, so DejData is not raised.
        If Not pathPohoda = "" Then
            Dim data() As String = {pathPohoda, icZak, database, nameUziv, passUziv, mLicence}
            ' RunWorkerAsync throws InvalidOperationException if BGW2 is still busy from an
            ' earlier call.
            BGW2.RunWorkerAsync(data)
        End If
    End Sub

End Class
