' Fetches up to three lists (address book, stores and the storage tree) through request files and
' reads the results back. Nacti packs its arguments into a string array and starts the background
' worker. DoWork writes one XML request per selected list into the xml folder, hands each file to
' kontrXml and collects error text in the chyba field. RunWorkerCompleted then parses the matching
' files in the data folder with NactiAdresy, NactiSklady and NactiCleneni and raises DejData. When
' the licence flag is set, both request and data file names carry the IC value plus an underscore
' as a prefix.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

''' <summary>
''' Nacte adresar
''' </summary>
Public Class NactiAdrSkl
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach DoWork and RunWorkerCompleted;
    ''' one worker per instance means only one load can run at a time.
    ''' </summary>
    Private WithEvents BGW2 As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Written on the worker thread during DoWork and read on completion, so it carries the
    ''' messages of the last run only; DoWork resets it at the start of each run.
    ''' </summary>
    Private chyba As String = ""
    ''' <summary>
    ''' One instance serves all three requests of a run; DejIni is always called on it right before
    ''' VolejPohodu for the same file.
    ''' </summary>
    Private kontrXml As New KontrolaXml

    ''' <summary>
    ''' Gives the prefix for data file names: the IC when licensed, otherwise an empty string, which
    ''' makes the Nacti* readers use the unprefixed file name. This mirrors how DoWork names its
    ''' request files.
    ''' </summary>
    Private Function DejIc(mLIcence As Boolean, ic As String) As String
        If mLIcence = True Then
            Return ic
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The argument is the String array built by Nacti, so the indexes here must match the order
    ''' used there. The Boolean items arrive as the strings "True" or "False" and are converted back
    ''' by the implicit casts.
    ''' </summary>
    Private Sub BGW2_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW2.DoWork
        Dim pathPohoda As String = e.Argument(0)
        Dim icUziv As String = e.Argument(1)
        Dim database As String = e.Argument(2)
        Dim name As String = e.Argument(3)
        Dim pass As String = e.Argument(4)
        Dim adresyB As Boolean = e.Argument(5)
        Dim sklady As Boolean = e.Argument(6)
        Dim skladyCleneni As Boolean = e.Argument(7)
        Dim mLicence As Boolean = e.Argument(8)
        Dim xmlFile As String = "adresy"
        chyba = ""

        ' With a licence and icUziv "123", the request file becomes xml\123_adresy.xml; without a
        ' licence it is xml\adresy.xml.
        If mLicence = True Then
            xmlFile = icUziv & "_" & xmlFile
        End If
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Indent = True

        If adresyB = True Then
            ' XmlWriter.Create replaces any existing file with the same name, so each run starts
            ' from a fresh request. The Using block disposes the writer, which closes the file
            ' before DejIni and VolejPohodu receive its name.
            Using writer As XmlWriter = XmlWriter.Create(Directory.GetCurrentDirectory & "\xml\" & xmlFile & ".xml", settings)
                writer.WriteStartDocument()
                writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                ' Declaring the typ, lAdb and ftr prefixes on the root lets the nested elements
                ' below pass Nothing as the namespace. XmlWriter then resolves the namespace from
                ' the prefix, and a prefix used without a declaration would throw.
                writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                writer.WriteAttributeString("xmlns", "lAdb", Nothing, "http://www.stormware.cz/schema/version_2/list_addBook.xsd")
                writer.WriteAttributeString("xmlns", "ftr", Nothing, "http://www.stormware.cz/schema/version_2/filter.xsd")
                writer.WriteAttributeString("note", "Zadost o Adresy")
                writer.WriteAttributeString("version", "2.0")
                writer.WriteAttributeString("application", Application.ProductName)
                writer.WriteAttributeString("ico", icUziv)
                writer.WriteAttributeString("id", "001")
                ' dataPackItem, listAddressBookRequest and requestAddressBook are nested in that
                ' order; the three WriteEndElement calls close them innermost first before
                ' WriteEndDocument closes the root.
                writer.WriteStartElement("dat", "dataPackItem", Nothing)
                writer.WriteAttributeString("id", "001")
                writer.WriteAttributeString("version", "2.0")
                writer.WriteStartElement("lAdb", "listAddressBookRequest", Nothing)
                writer.WriteAttributeString("version", "2.0")
                writer.WriteAttributeString("addressBookVersion", "2.0")
                writer.WriteStartElement("lAdb", "requestAddressBook", Nothing)
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Flush()
            End Using
            kontrXml.DejIni(xmlFile, database)
            ' Each request adds its message to chyba, so DejData carries the message of every
            ' request that failed.
            chyba = (chyba & vbNewLine & kontrXml.VolejPohodu(xmlFile, pathPohoda, name, pass, True)).Trim()
        End If

        ' The store request reuses xmlFile but recomputes it from scratch, so the prefix from the
        ' address request is not doubled.
        If sklady = True Then
            xmlFile = "sklady"
            If mLicence = True Then
                xmlFile = icUziv & "_" & xmlFile
            End If
            Dim settingsSkl As XmlWriterSettings = New XmlWriterSettings()
            settingsSkl.Indent = True

            ' The structure matches the address request, but it declares the lst prefix and nests
            ' listStoreRequest and requestStore under dataPackItem.
            Using writer As XmlWriter = XmlWriter.Create(Directory.GetCurrentDirectory & "\xml\" & xmlFile & ".xml", settingsSkl)
                writer.WriteStartDocument()
                writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                writer.WriteAttributeString("xmlns", "lst", Nothing, "http://www.stormware.cz/schema/version_2/list.xsd")
                writer.WriteAttributeString("note", "Zadost o Sklady")
                writer.WriteAttributeString("version", "2.0")
                writer.WriteAttributeString("application", Application.ProductName)
                writer.WriteAttributeString("ico", icUziv)
                writer.WriteAttributeString("id", "001")
                writer.WriteStartElement("dat", "dataPackItem", Nothing)
                writer.WriteAttributeString("id", "001")
                writer.WriteAttributeString("version", "2.0")
                writer.WriteStartElement("lst", "listStoreRequest", Nothing)
                writer.WriteAttributeString("version", "2.0")
                writer.WriteAttributeString("storeVersion", "2.0")
                writer.WriteStartElement("lst", "requestStore", Nothing)
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Flush()
            End Using
            kontrXml.DejIni(xmlFile, database)
            ' Same accumulation as for the addresses; with one failed request the leading newline
            ' is trimmed away, so chyba holds just that message.
            chyba = (chyba & vbNewLine & kontrXml.VolejPohodu(xmlFile, pathPohoda, name, pass, True)).Trim()

        End If

        If skladyCleneni = True Then
            xmlFile = "cleneni"
            If mLicence = True Then
                xmlFile = icUziv & "_" & xmlFile
            End If
            Dim settingsCleneni As XmlWriterSettings = New XmlWriterSettings()
            settingsCleneni.Indent = True

            ' In this request listStorageRequest has no child element, so only two WriteEndElement
            ' calls precede WriteEndDocument.
            Using writer As XmlWriter = XmlWriter.Create(Directory.GetCurrentDirectory & "\xml\" & xmlFile & ".xml", settingsCleneni)
                writer.WriteStartDocument()
                writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                writer.WriteAttributeString("xmlns", "lst", Nothing, "http://www.stormware.cz/schema/version_2/list.xsd")
                writer.WriteAttributeString("note", "Export Cleneni")
                writer.WriteAttributeString("version", "2.0")
                writer.WriteAttributeString("application", Application.ProductName)
                writer.WriteAttributeString("ico", icUziv)
                writer.WriteAttributeString("id", "001")
                writer.WriteStartElement("dat", "dataPackItem", Nothing)
                writer.WriteAttributeString("id", "001")
                writer.WriteAttributeString("version", "2.0")
                writer.WriteStartElement("lst", "listStorageRequest", Nothing)
                writer.WriteAttributeString("version", "1.0")
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Flush()
            End Using

            kontrXml.DejIni(xmlFile, database)
            chyba = (chyba & vbNewLine & kontrXml.VolejPohodu(xmlFile, pathPohoda, name, pass, True)).Trim()
        End If

        ' Only the flags and the IC go back through Result; the error text travels in the chyba
        ' field, and the completion handler decides from these flags which data files to read.
        e.Result = {adresyB, sklady, skladyCleneni, mLicence, icUziv}
    End Sub

    ''' <summary>
    ''' Builds slash-separated paths from nested lst:itemStorage elements and returns an Object
    ''' array: the path array and the longest path length times 7. cleneniStr acts as a stack of
    ''' codes. Each opening lst:subStorages appends "/", each closing itemStorage drops the last
    ''' code, and each closing subStorages drops the trailing "/". Example: code A holding sub-item
    ''' B gives "A", then "A/", then "A/B"; closing B leaves "A/"; closing subStorages leaves "A";
    ''' closing A leaves "". With no file or no items, the path array is one element holding Nothing
    ''' and the length is 0.
    ''' </summary>
    Public Function NactiCleneni(icZak As String)
        Dim cleneni(0) As String
        Dim maxDelka As Integer = 0
        Dim soubor = Directory.GetCurrentDirectory & "\data\"
        If icZak.Equals("") = False Then
            soubor &= icZak & "_"
        End If
        soubor &= "cleneni.xml"
        If File.Exists(soubor) Then
            Using reader As XmlReader = XmlReader.Create(soubor)
                Dim cleneniStr As String = ""
                Dim uroven As Integer = 0
                Dim idCleneni As Integer = 0
                Dim index As Integer = 0
                While reader.Read
                    If reader.NodeType = XmlNodeType.Element Then
                        If reader.Name = "lst:itemStorage" Then
                            ' The id attribute is converted to an Integer, and only items with an
                            ' id above zero are added to the list. Their codes still enter the
                            ' path, so their children get the full prefix.
                            idCleneni = reader.GetAttribute("id")
                            ' At level 0 the code replaces the path outright, so a top-level item
                            ' always starts a new path.
                            If uroven = 0 Then
                                cleneniStr = reader.GetAttribute("code")
                            Else
                                cleneniStr &= reader.GetAttribute("code")
                            End If
                            If idCleneni > 0 Then
                                ReDim Preserve cleneni(index)
                                cleneni(index) = cleneniStr
                                index += 1
                                ' For "A/B" (length 3) this gives 21; maxDelka keeps the largest
                                ' such value over all stored paths.
                                If maxDelka < cleneniStr.Length * 7 Then
                                    maxDelka = cleneniStr.Length * 7
                                End If
                            End If
                        End If
                        If reader.Name = "lst:subStorages" Then
                            cleneniStr &= "/"
                            uroven += 1
                        End If
                    ElseIf reader.NodeType = XmlNodeType.EndElement Then
                        If reader.Name = "lst:itemStorage" Then
                            If cleneniStr.Contains("/") = False Then
                                cleneniStr = ""
                            Else
                                ' poz becomes the number of characters after the last slash, so
                                ' the Substring keeps everything up to and including that slash.
                                ' For "A/B" the slash is at 1, poz = 3 - 1 - 1 = 1, and the result
                                ' is "A/".
                                Dim poz As Integer = cleneniStr.LastIndexOf("/")
                                poz = cleneniStr.Length - poz - 1
                                cleneniStr = cleneniStr.Substring(0, cleneniStr.Length - poz) 'odstran posledni adresar
                            End If
                        End If
                        If reader.Name = "lst:subStorages" Then
                            cleneniStr = cleneniStr.Substring(0, cleneniStr.Length - 1) 'odstran posledni adresar
                            uroven -= 1
                        End If
                    End If
                End While
            End Using
        End If
        Return {cleneni, maxDelka}
    End Function


    ''' <summary>
    ''' Returns a 3-by-n String array, with id, name and text in rows 0 to 2 and one column per
    ''' lst:store. The store index is the second dimension because ReDim Preserve can resize only
    ''' the last dimension. With no file or no stores, a single column of Nothing is returned.
    ''' </summary>
    Public Function NactiSklady(icZak As String)
        Dim sklady(2, 0) As String
        Dim soubor = Directory.GetCurrentDirectory & "\data\"
        If icZak.Equals("") = False Then
            soubor &= icZak & "_"
        End If
        soubor &= "sklady.xml"
        If File.Exists(soubor) Then
            Using reader As XmlReader = XmlReader.Create(soubor)
                Dim iName As Boolean = False
                Dim iId As Boolean = False
                Dim iAdr As Boolean = False
                Dim id As String = ""
                Dim name As String = ""
                Dim adr As String = ""
                Dim index As Integer = 0

                ' Each flag is raised at its opening element and consumed by the first text node
                ' that follows. Within one text node the checks run in the order id, text, name,
                ' so at most one field is filled per node.
                While reader.Read
                    If reader.NodeType = XmlNodeType.Element Then
                        If reader.Name = "sto:id" Then
                            iId = True
                        End If
                        If reader.Name = "sto:name" Then
                            iName = True
                        End If
                        If reader.Name = "sto:text" Then
                            iAdr = True
                        End If
                    Else
                        If reader.NodeType = XmlNodeType.EndElement And reader.Name = "sto:id" Then
                            iId = False
                        ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "sto:name" Then
                            iName = False
                        ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "sto:text" Then
                            iAdr = False
                        ElseIf reader.NodeType = XmlNodeType.Text And iId = True Then
                            id = reader.Value
                            iId = False
                        ElseIf reader.NodeType = XmlNodeType.Text And iAdr = True Then
                            adr = reader.Value
                            iAdr = False
                        ElseIf reader.NodeType = XmlNodeType.Text And iName = True Then
                            name = reader.Value
                            iName = False
                        Else
                            ' A store is saved only when lst:store ends, using the id, name and
                            ' text read since the previous store; they are cleared for the next one.
                            If reader.NodeType = XmlNodeType.EndElement And reader.Name = "lst:store" Then 'uloz-vse pri konci elementu
                                ReDim Preserve sklady(2, index)
                                sklady(0, index) = id
                                sklady(1, index) = name
                                sklady(2, index) = adr
                                index += 1
                                id = ""
                                name = ""
                                adr = ""
                            End If
                        End If
                    End If
                End While
            End Using
        End If
        Return sklady
    End Function

    ''' <summary>
    ''' Returns a 7-by-n String array with one column per address-book header: id, company, name,
    ''' ico, street and city in rows 0 to 5. Row 6 is allocated but not filled here. With no file or
    ''' no stored entries, a single column of Nothing is returned.
    ''' </summary>
    Public Function NactiAdresy(icZak As String)
        Dim adresy(6, 0) As String
        Dim soubor = Directory.GetCurrentDirectory & "\data\"
        If icZak.Equals("") = False Then
            soubor &= icZak & "_"
        End If
        soubor &= "adresy.xml"
        If File.Exists(soubor) Then
            Using reader As XmlReader = XmlReader.Create(soubor)
                Dim iIdentity As Boolean = False
                Dim iCompany As Boolean = False
                Dim iName As Boolean = False
                Dim iId As Boolean = False
                Dim iIco As Boolean = False
                Dim iStreet As Boolean = False
                Dim iCity As Boolean = False
                Dim id As String = ""
                Dim company As String = ""
                Dim name As String = ""
                Dim ico As String = ""
                Dim street As String = ""
                Dim city As String = ""
                Dim refAdr As Boolean = False
                Dim index As Integer = 0

                ' Flags mark which element a text node belongs to. Company, name, ico, street and
                ' city are taken only while inside adb:identity, so the same typ elements
                ' elsewhere in the header are ignored. The id is taken wherever adb:id appears.
                While reader.Read
                    If reader.NodeType = XmlNodeType.Element Then
                        If reader.Name = "adb:identity" Then
                            iIdentity = True
                        End If
                        If reader.Name = "typ:company" Then
                            iCompany = True
                        End If
                        If reader.Name = "typ:name" Then
                            iName = True
                        End If
                        If reader.Name = "adb:id" Then
                            iId = True
                        End If
                        If reader.Name = "typ:ico" Then
                            iIco = True
                        End If
                        If reader.Name = "typ:street" Then
                            iStreet = True
                        End If
                        If reader.Name = "typ:city" Then
                            iCity = True
                        End If
                        ' Any adb:refAddress inside the current header marks the whole entry, and
                        ' that entry is skipped when the header ends.
                        If reader.Name = "adb:refAddress" Then
                            refAdr = True
                        End If
                    ElseIf reader.NodeType = XmlNodeType.Text Then
                        If iId = True Then
                            id = reader.Value
                        End If
                        If iIco = True And iIdentity = True Then
                            ico = reader.Value
                        End If
                        If iStreet = True And iIdentity = True Then
                            street = reader.Value
                        End If
                        If iCity = True And iIdentity = True Then
                            city = reader.Value
                        End If
                        If iName = True And iIdentity = True Then
                            name = reader.Value
                        End If
                        If iCompany = True And iIdentity = True Then
                            company = reader.Value
                        End If
                    ElseIf reader.NodeType = XmlNodeType.EndElement Then
                        If reader.Name = "typ:company" Then
                            iCompany = False
                        End If
                        If reader.Name = "typ:name" Then
                            iName = False
                        End If
                        If reader.Name = "adb:id" Then
                            iId = False
                        End If
                        If reader.Name = "typ:ico" Then
                            iIco = False
                        End If
                        If reader.Name = "typ:street" Then
                            iStreet = False
                        End If
                        If reader.Name = "typ:city" Then
                            iCity = False
                        End If
                        If reader.Name = "adb:identity" Then
                            iIdentity = False
                        End If
                        ' An entry is stored only at the end of adb:addressbookHeader, using the
                        ' values collected since the previous header. All values and flags are
                        ' then reset, so fields cannot leak into the next entry even if an element
                        ' was left open.
                        If reader.Name = "adb:addressbookHeader" Then 'uloz-vse pri konci a inicializuj
                            ' An entry with only a personal name gets it as its company too, so
                            ' column 1 is never empty when a name exists.
                            If company = "" Then
                                company = name
                            End If
                            If refAdr = False Then
                                ReDim Preserve adresy(6, index)
                                adresy(0, index) = id
                                adresy(1, index) = company
                                adresy(2, index) = name
                                adresy(3, index) = ico
                                adresy(4, index) = street
                                adresy(5, index) = city
                                index += 1
                            End If
                            id = ""
                            company = ""
                            name = ""
                            ico = ""
                            street = ""
                            city = ""
                            iIdentity = False
                            iCompany = False
                            iName = False
                            iId = False
                            iIco = False
                            iCity = False
                            iStreet = False
                            refAdr = False
                        End If
                    End If
                End While
            End Using
        End If
        Return adresy
    End Function

    ''' <summary>
    ''' adresy and sklady are the 2-D arrays from NactiAdresy and NactiSklady, and cleneni is the
    ''' path array from NactiCleneni; each is Nothing when not requested. ok carries the collected
    ''' error text, which is empty when every request succeeded.
    ''' </summary>
    Public Event DejData(ByVal adresy As Object, ByVal sklady As Object, ByVal cleneni As Object, ok As String)

    ''' <summary>
    ''' This runs after DoWork has finished every request, so the exported files in the data folder
    ''' are read only after all calls to VolejPohodu. If DoWork threw, DejData carries its message
    ''' and no data.
    ''' </summary>
    Private Sub BGW2_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW2.RunWorkerCompleted
        ' Reading e.Result after DoWork threw would itself raise an exception, so the handler
        ' returns before touching it.
        If e.Error IsNot Nothing Then
            RaiseEvent DejData(Nothing, Nothing, Nothing, e.Error.Message)
            Return
        End If
        Dim adresyB As Boolean = e.Result(0)
        Dim sklady As Boolean = e.Result(1)
        Dim skladyCleneni As Boolean = e.Result(2)
        Dim mLicence As Boolean = e.Result(3)
        Dim ic As String = e.Result(4)

        Dim adresy = Nothing
        Dim skladyD = Nothing
        Dim cleneniD = Nothing
        Dim cleneniDelka As Integer = 0

        If adresyB = True Then
            ' DejIc gives an empty IC without a licence, so the unprefixed file in the data folder
            ' is read; this matches the request naming in DoWork.
            adresy = NactiAdresy(DejIc(mLicence, ic))
        End If
        If sklady = True Then
            skladyD = NactiSklady(DejIc(mLicence, ic))
        End If
        If skladyCleneni = True Then
            ' NactiCleneni returns an Object array, so the path array and the width value are
            ' unpacked by index.
            Dim cl = NactiCleneni(DejIc(mLicence, ic))
            cleneniD = cl(0)
            cleneniDelka = cl(1)
        End If

        RaiseEvent DejData(adresy, skladyD, cleneniD, chyba)
    End Sub

    ''' <summary>
    ''' An empty pathPohoda returns at once without starting the worker, so no DejData is raised for
    ''' that call. Calling Nacti while a previous run is still busy makes RunWorkerAsync throw.
    ''' </summary>
    Public Sub Nacti(ByVal pathPohoda As String, ByVal icZak As String, ByVal database As String, ByVal nameUziv As String, ByVal passUziv As String, ByVal adresy As Boolean, ByVal sklady As Boolean, ByVal skladyCleneni As Boolean, ByVal mLicence As Boolean)
        If pathPohoda = "" Then
            Return
        End If
        ' The flags are stored as "True" or "False" strings in this String array; DoWork reads the
        ' items back by the same indexes 0 to 8.
        Dim param(8) As String
        param(0) = pathPohoda
        param(1) = icZak
        param(2) = database
        param(3) = nameUziv
        param(4) = passUziv
        param(5) = adresy
        param(6) = sklady
        param(7) = skladyCleneni
        param(8) = mLicence

        BGW2.RunWorkerAsync(param)
    End Sub


End Class
