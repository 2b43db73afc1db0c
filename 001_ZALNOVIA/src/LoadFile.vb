' Loads tabular data from a file on a background thread and returns it through the DejData event.
' NactiFile packs the file type, path, sheet name or separator, start row, encoding, sheet index
' and header text into an argument array and starts the BackgroundWorker. BGW1_DoWork reads the
' file in one of four ways: Excel through Office interop (type 1), Excel through ExcelDataReader
' (type 2), delimited text (type 3) or XML (type 4). It fills a five-slot result array, which
' BGW1_RunWorkerCompleted unpacks into the event. The XML branch relies on three helpers that keep
' the discovered element paths in order and build column names from them. A second NactiFile call
' made while the worker is still busy makes RunWorkerAsync throw.
Imports System.IO
Imports System.Xml

Public Class LoadFile

    'List(0)= data p2d
    'List(1)= PocetRadku
    'List(3)= PocetSloupcu
    'List(2)= OK>> false=chyba true=bezchyby
    'List(4)= table /Pro Xml
    Public Event DejData(ByVal p2d As Object, ByVal pocRow As Integer, ByVal pocCol As Integer, ByVal ok As Boolean, ByVal table As DataTable)
    Public Sub New(ByVal soubor As String, ByRef GridView As DataGridView)
        souborName = soubor
    End Sub
    Private souborName As String = ""
    ''' <summary>
    ''' Runs BGW1_DoWork away from the UI thread. The DoWork and RunWorkerCompleted handlers are
    ''' attached through WithEvents and Handles.
    ''' </summary>
    Private WithEvents BGW1 As New System.ComponentModel.BackgroundWorker
    Public Property LVData As Object
#Region "SubWorkShet"
    ''' <summary>
    ''' Ends the processes named EXCEL whose ids are not in pred (those running before the read
    ''' started). Errors while ending processes are ignored.
    ''' </summary>
    Private Sub KillExcelProcess(ByVal pred As Integer())
        Try
            Dim processes() As Process = Process.GetProcessesByName("EXCEL")
            For Each p As Process In processes
                If Array.IndexOf(pred, p.Id) < 0 Then p.Kill()
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Bordel"
    ''' <summary>
    ''' Builds a column name from the last segment of the backslash path, then " *** ", then the
    ''' full path, so "root\item\name" becomes "name *** root\item\name". The XML branch later finds
    ''' columns by comparing the text after " *** " with the current path. DoWork passes getCis
    ''' False, so no number is put in front here.
    ''' </summary>
    Private Function getNameCol(cisSl As Integer, pathElement As String, getCis As Boolean) As String
        If getCis Then
            Return cisSl + 1.ToString & " " & pathElement.Substring(pathElement.LastIndexOf("\") + 1) & " *** " & pathElement
        Else
            Return pathElement.Substring(pathElement.LastIndexOf("\") + 1) + " *** " + pathElement
        End If
    End Function
    ''' <summary>
    ''' Adds elementPath to the ordered path list only when it is not there yet. It goes right after
    ''' lastFindElement, or is appended when that element is missing or already last. For [a, c]
    ''' with last element a, adding b gives [a, b, c]. The list is changed in place and also
    ''' returned.
    ''' </summary>
    Private Function getListElement(listElement As List(Of String), elementPath As String, lastFindElement As String) As List(Of String)
        Dim getPath As Boolean = True
        Dim pozL As Integer = -1
        For i As Integer = 0 To listElement.Count - 1
            If elementPath = listElement(i) Then
                getPath = False
            End If
            If lastFindElement = listElement(i) Then
                pozL = i
            End If
        Next
        If getPath Then
            If pozL > -1 And pozL < listElement.Count - 1 Then
                listElement.Insert(pozL + 1, elementPath)
            Else
                listElement.Add(elementPath)
            End If
        End If
        Return listElement
    End Function
    ''' <summary>
    ''' Returns the first index of lastFindElement in the list, or -1 when it is absent. At the
    ''' start of a row lastElement is "", so this gives -1 unless "" was stored as a path.
    ''' </summary>
    Private Function getPozLastEl(ByVal listElement As List(Of String), ByVal lastFindElement As String) As Integer
        For i As Integer = 0 To listElement.Count - 1
            If listElement(i) = lastFindElement Then
                Return i
            End If
        Next
        Return -1
    End Function
#End Region

    ''' <summary>
    ''' Reads the arguments by the indexes NactiFile fills: 0 path, 1 sheet or separator, 2 start
    ''' row, 8 type, 9 encoding, 10 sheet index, 11 header. A type outside 1 to 4 leaves the result
    ''' at its defaults.
    ''' </summary>
    Private Sub BGW1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
        'e.Result List(0)= data p2d
        '       List(1)= PocetRadku
        '       List(2)= OK>> false=chyba true=bezchyby
        '       List(3)= pocetSloupcu
        '       List(4)= table
        Dim typSou As Integer = e.Argument(8)
        ' Shared counter whose meaning depends on the branch. It is the worksheet row in type 1
        ' and the rows walked in type 2. In type 3 it counts multi-field lines during the second
        ' pass, and in type 4 it counts whitespace nodes.
        Dim porRadek As Integer = 0
        Dim pathAndFile As String = e.Argument(0)
        Dim vratList(4) As Object
        ' This stays False when the file is missing, the type is unknown, or Excel could not be
        ' opened or read. bezChyby turns False when reading the rows of a type 1 to 3 file fails.
        vratList(2) = False
        Dim bezChyby As Boolean = True
        Dim porList As Integer = e.Argument(10)
        ' NactiFile passes odRow unchanged for types 1 and 4 and odRow - 1 for types 2 and 3, so
        ' each branch treats od in its own way.
        Dim od As Integer = e.Argument(2)
        Dim poleHlavicky As New List(Of String)
        ' The optional header is one string with names separated by semicolons. It is used only by
        ' the text branch.
        If (e.Argument(11).length > 0) Then
            poleHlavicky = New List(Of String)(CStr(e.Argument(11)).Split(";"c))
        End If
        Dim dataT As New DataTable
        If System.IO.File.Exists(pathAndFile) Then
            If Not pathAndFile = "" Then
                If typSou = 1 Then
                    ' Snapshot of the Excel process ids taken before the interop instance starts,
                    ' so KillExcelProcess can tell new instances from existing ones.
                    Dim excelPred As Integer() = Array.ConvertAll(Process.GetProcessesByName("EXCEL"), Function(p) p.Id)
                    Try
                        Dim oExcel As Microsoft.Office.Interop.Excel.Application
                        Dim oBook As Microsoft.Office.Interop.Excel.Workbook
                        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
                        Dim rRng As Microsoft.Office.Interop.Excel.Range
                        oExcel = New Microsoft.Office.Interop.Excel.Application
                        oBook = oExcel.Workbooks.Open(pathAndFile)
                        ' The worksheet is picked by the list argument, through the Worksheets
                        ' default indexer.
                        oSheet = oExcel.Worksheets(e.Argument(1))
                        rRng = oSheet.UsedRange
                        ' VB array bounds are upper indexes, so this has one spare column and one
                        ' spare row beyond the used range.
                        Dim p(rRng.Columns.Count, rRng.Rows.Count) As String
                        vratList(3) = rRng.Columns.Count - 1
                        Dim radek As Integer = 0
                        Dim poccol As Integer = rRng.Columns.Count - 1
                        Try
                            ' Rows are counted within UsedRange from 1. With 10 used rows and od =
                            ' 3, rows 3 to 10 land in p rows 0 to 7, radek ends at 8 and the
                            ' reported row value is 7.
                            For porRadek = 1 To rRng.Rows.Count
                                If porRadek >= od Then
                                    For cl As Integer = 0 To rRng.Columns.Count - 1
                                        p(cl, radek) = rRng.Cells(porRadek, cl + 1).Value
                                    Next
                                    radek += 1
                                End If
                            Next
                        Catch ex As Exception
                            MessageBox.Show("Nahlášena chyba: " + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            bezChyby = False
                        End Try
                        oBook.Close()
                        oExcel.Quit()
                        vratList(0) = p
                        ' The row value is the last filled index, not a count. It is -1 when no
                        ' row was copied.
                        vratList(1) = radek - 1
                        vratList(2) = bezChyby
                        vratList(3) = poccol
                        vratList(4) = Nothing
                        ' This ends only the EXCEL processes started since the read began.
                        KillExcelProcess(excelPred)
                    Catch ex As Exception
                        MessageBox.Show("Nahlášena chyba: " + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        KillExcelProcess(excelPred)
                    End Try
                End If
                '=====================================================================================
                If typSou = 2 Then
                    Dim stream As FileStream = Nothing
                    Try
                        stream = File.Open(pathAndFile, FileMode.Open, FileAccess.Read)
                        Dim excelReader As ExcelDataReader.IExcelDataReader
                        ' The extension comparison is exact. Only a lowercase ".xls" gets the
                        ' binary reader, and every other file goes to the Open XML reader.
                        If Path.GetExtension(pathAndFile) = ".xls" Then
                            excelReader = ExcelDataReader.ExcelReaderFactory.CreateBinaryReader(stream)
                        Else
                            excelReader = ExcelDataReader.ExcelReaderFactory.CreateOpenXmlReader(stream)
                        End If
                        Dim ds As DataSet = excelReader.AsDataSet()
                        ' porList is a 1-based sheet index.
                        Dim pocetR As Integer = ds.Tables(porList - 1).Rows.Count
                        ' pocetC is the last column index, matching the convention used by the
                        ' other branches.
                        Dim pocetC As Integer = ds.Tables(porList - 1).Columns.Count - 1
                        excelReader.Reset()
                        vratList(3) = pocetC
                        Dim p(pocetC, pocetR) As String
                        Dim radek As Integer = 0
                        ' dataT is the same table object as ds.Tables(porList - 1). Rows deleted
                        ' here therefore also disappear from the loop further down.
                        dataT = ds.Tables(porList - 1)
                        Try
                            ' Skips the od leading rows. With odRow = 3, od is 2, so two rows are
                            ' removed and the third sheet row becomes the header.
                            If od > 0 Then
                                For i = 0 To od - 1

                                    dataT.Rows(0).Delete()
                                    ' AcceptChanges after each Delete removes the row from the
                                    ' collection. Without it, Rows(0) would still point at the
                                    ' deleted row on the next pass.
                                    dataT.AcceptChanges()
                                Next
                            End If
                            ' When more than one row is left, the first row gives the column
                            ' names, prefixed with the 1-based column number, for example "1
                            ' Name". That row is then removed. A single remaining row is kept as
                            ' data.
                            For i = 0 To dataT.Columns.Count - 1
                                If dataT.Rows.Count > 1 Then
                                    dataT.Columns(i).ColumnName = CStr(i + 1) + " " + dataT.Rows(0).Item(i).ToString
                                End If
                            Next
                            If dataT.Rows.Count > 1 Then
                                dataT.Rows(0).Delete()
                                dataT.AcceptChanges()
                            End If
                            ' A row in which every cell is DBNull does not advance radek. Its
                            ' empty strings are then overwritten by the next row, so blank rows
                            ' leave no gap in p.
                            For Each radekDat As DataRow In ds.Tables(porList - 1).Rows
                                Dim neprazdny As Boolean = False
                                For i = 0 To radekDat.ItemArray.Count - 1
                                    If IsDBNull(radekDat(i)) Then
                                        p(i, radek) = ""
                                    Else
                                        neprazdny = True
                                        p(i, radek) = radekDat(i).ToString
                                    End If
                                Next
                                If neprazdny Then
                                    radek += 1
                                End If
                                porRadek += 1
                            Next

                        Catch ex As Exception
                            MessageBox.Show("Nastala chyba: " + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            bezChyby = False
                        End Try
                        vratList(0) = p
                        vratList(1) = radek - 1
                        vratList(2) = bezChyby
                        vratList(3) = pocetC
                        ' The DataTable carries the renamed columns. p holds the same data as
                        ' strings without the header row.
                        vratList(4) = dataT
                        excelReader.Close()

                    Catch ex As Exception
                        MessageBox.Show("Nahlášena chyba:" + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        If stream IsNot Nothing Then stream.Close()
                    End Try
                End If
                '=/==================================================================================
                If typSou = 3 Then
                    ' The first pass only counts lines and columns so the array can be sized. It
                    ' opens the file with the StreamReader default encoding, while the second pass
                    ' uses the chosen one.
                    Dim pocetRadku As Integer = 0
                    Dim pocetSloupcu As Integer = 0
                    Dim list As Object
                    Using sr As StreamReader = New StreamReader(pathAndFile)
                        While Not sr.EndOfStream
                            ' Splits each line by the separator passed in argument 1.
                            list = sr.ReadLine.Split(e.Argument(1))

                            ' The column count comes from the line seen while the count of
                            ' multi-field lines before it equals od. With od = 0 that is the first
                            ' line. A wider header raises the column count and reserves one more
                            ' row for itself.
                            If (pocetRadku = od) Then
                                pocetSloupcu = list.length - 1
                                If poleHlavicky.Count > 0 Then


                                    If pocetSloupcu < poleHlavicky.Count - 1 Then
                                        pocetSloupcu = poleHlavicky.Count - 1
                                        pocetRadku += 1
                                    End If
                                End If
                            End If
                            ' Lines with a single field, such as blank lines, are not counted as
                            ' rows. The second pass skips them in the same way.
                            If list.length > 1 Then

                                pocetRadku += 1
                            End If
                        End While
                    End Using
                    Dim radek As Integer = 0
                    ' Upper bounds again, so t has pocetSloupcu + 1 columns and pocetRadku + 1
                    ' rows.
                    Dim t(pocetSloupcu, pocetRadku) As String
                    vratList(3) = pocetSloupcu
                    Try
                        Using sr2 As StreamReader = New StreamReader(pathAndFile, System.Text.Encoding.GetEncoding(e.Argument(9).ToString))
                            Try
                                Dim hl1 As Boolean = True
                                While Not sr2.EndOfStream
                                    ' The header row is written once, before the first data line.
                                    ' It is cut to the column count, so extra header names are
                                    ' dropped.
                                    If hl1 Then
                                        If poleHlavicky.Count > 0 Then
                                            list = poleHlavicky.ToArray()
                                            Dim xp As Integer = (list.length - 1)
                                            If xp > pocetSloupcu Then
                                                xp = pocetSloupcu
                                            End If

                                            For i As Integer = 0 To xp
                                                t(i, radek) = list(i).ToString
                                            Next
                                            radek += 1
                                        End If
                                        hl1 = False
                                    End If
                                    list = sr2.ReadLine.Split(e.Argument(1))
                                    If list.length > 1 Then
                                        ' porRadek counts only multi-field lines, matching the
                                        ' first pass.
                                        If porRadek >= od And porRadek <= pocetRadku Then
                                            Dim xp As Integer = (list.length - 1)
                                            If xp > pocetSloupcu Then
                                                xp = pocetSloupcu
                                            End If

                                            For i As Integer = 0 To xp
                                                t(i, radek) = list(i).ToString
                                            Next
                                            radek += 1
                                        End If
                                        porRadek += 1
                                    End If

                                End While
                            Catch ex As Exception
                                MessageBox.Show("Nastala chyba: " + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                bezChyby = False
                            End Try
                        End Using
                    Catch ex As Exception
                        MessageBox.Show("Nastala chyba: " + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        bezChyby = False
                    End Try

                    vratList(0) = t
                    ' The text branch reports the last row index, like types 1 and 2.
                    vratList(1) = radek - 1
                    vratList(2) = bezChyby
                    vratList(3) = pocetSloupcu
                    vratList(4) = Nothing
                End If
                '=/==================================================================================
                If typSou = 4 Then
                    ' Index of the row being filled. It starts at -1 because a row is added before
                    ' the first value is written.
                    Dim radekIdx As Integer = -1
                    Dim pocetSl As Integer = 0
                    Dim tabulka As New DataTable
                    If System.IO.File.Exists(pathAndFile) Then
                        Using reader As XmlReader = XmlReader.Create(pathAndFile)
                            porRadek = 0
                            Dim cesta As String = ""
                            Dim novyRadek As Boolean = True
                            Dim listElement As New List(Of String)
                            Dim lastElement As String = ""
                            While reader.Read()
                                ' Whitespace nodes serve as a rough line counter. Nothing is read
                                ' into the table until od of them have been seen.
                                If reader.NodeType = XmlNodeType.Whitespace Then
                                    porRadek += 1
                                End If
                                If porRadek >= od Then
                                    If reader.NodeType = XmlNodeType.Element Then
                                        ' Self-closing elements have no EndElement, so they are
                                        ' left out of the path to keep the push and pop steps
                                        ' balanced.
                                        If Not reader.IsEmptyElement Then
                                            If Not cesta.Equals("") Then
                                                cesta += "\"
                                            End If
                                            cesta += reader.Name
                                        End If
                                    End If
                                    If Not cesta.Equals("") Then
                                        ' Only text and CDATA values become cells. Their column is
                                        ' the full path of the open elements, so the same tag name
                                        ' under different parents gives different columns.
                                        If reader.NodeType = XmlNodeType.Text Or reader.NodeType = XmlNodeType.CDATA Then
                                            Dim nalezeno As Boolean = False
                                            If novyRadek Then
                                                tabulka.Rows.Add()
                                                radekIdx += 1
                                                novyRadek = False
                                            End If
                                            If tabulka.Columns.Count > 0 Then
                                                For Each sloupec As DataColumn In tabulka.Columns
                                                    ' Columns are matched by the full path after " ***
                                                    ' ". The later rename, which adds a number in front,
                                                    ' does not affect this match.
                                                    If sloupec.ColumnName.Substring(sloupec.ColumnName.IndexOf(" *** ") + 5).Equals(cesta) Then
                                                        lastElement = cesta
                                                        tabulka.Rows(radekIdx)(sloupec.ColumnName) = reader.Value
                                                        nalezeno = True
                                                    End If
                                                Next
                                            End If
                                            If Not nalezeno Then
                                                ' An unseen path gets a new column. The column is
                                                ' placed right after the column of the value written
                                                ' just before it, so the column order follows the
                                                ' order in which the document gives its values.
                                                listElement = getListElement(listElement, cesta, lastElement)
                                                Dim poz As Integer = getPozLastEl(listElement, lastElement)
                                                Dim nazevSl As String = ""
                                                ' Example: columns for root\x\a and root\x\c, a
                                                ' value for a, then a new path root\x\b. poz is 0,
                                                ' which is not the last column, so the new column is
                                                ' inserted at ordinal 1 between a and c. When poz is
                                                ' -1 or points at the last column, the new column is
                                                ' appended.
                                                If poz > -1 And Not (poz = tabulka.Columns.Count - 1) Then
                                                    nazevSl = getNameCol(poz, cesta, False)
                                                    Dim novySl As DataColumn = tabulka.Columns.Add(nazevSl, Type.GetType("System.String"))
                                                    novySl.SetOrdinal(poz + 1)
                                                Else
                                                    nazevSl = getNameCol(pocetSl, cesta, False)
                                                    tabulka.Columns.Add(nazevSl, Type.GetType("System.String"))
                                                End If
                                                pocetSl += 1
                                                ' Defensive row creation for the case where no row
                                                ' exists yet. It keeps radekIdx valid before the
                                                ' cell write below.
                                                If tabulka.Rows.Count = 0 Then
                                                    tabulka.Rows.Add()
                                                    radekIdx += 1
                                                End If
                                                lastElement = cesta
                                                tabulka.Rows(radekIdx)(nazevSl) = reader.Value
                                            End If
                                        End If
                                    End If
                                    If reader.NodeType = XmlNodeType.EndElement Then
                                        If cesta.Contains("\") Then
                                            cesta = cesta.Substring(0, cesta.LastIndexOf("\"))
                                        Else
                                            cesta = ""
                                        End If
                                        ' A new row starts only when the path is empty again,
                                        ' which happens after the outermost tracked element
                                        ' closes. Elements opened before porRadek reached od are
                                        ' never part of cesta.
                                        If cesta.Equals("") Then
                                            novyRadek = True
                                            ' Clearing lastElement makes the first new column of
                                            ' the next row attach by the append path unless a
                                            ' match is found.
                                            lastElement = ""
                                        End If
                                    End If
                                End If
                            End While
                        End Using
                    End If
                    ' Prefixes each column name with its 1-based position, so "name ***
                    ' root\item\name" becomes "1 name *** root\item\name".
                    For i As Integer = 0 To tabulka.Columns.Count - 1
                        tabulka.Columns(i).ColumnName = i + 1.ToString & " " & tabulka.Columns(i).ColumnName
                    Next
                    vratList(0) = ""
                    ' Unlike the other branches, this branch reports row and column counts rather
                    ' than last indexes. It always reports success, and slot 0 holds an empty
                    ' string instead of an array.
                    vratList(1) = tabulka.Rows.Count
                    vratList(2) = True
                    vratList(3) = tabulka.Columns.Count
                    vratList(4) = tabulka
                End If
            End If
        Else
            MessageBox.Show("Zadaný soubor nebo cesta neexistuje.", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ' When the file is missing, the result keeps slot 2 False and every other slot Nothing.
        e.Result = vratList
    End Sub
    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted

        ' When DoWork threw, its error is shown and DejData gets no data and OK False, as for a
        ' missing file.
        If e.Error IsNot Nothing Then
            MessageBox.Show("Nastala chyba: " + e.Error.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RaiseEvent DejData(Nothing, 0, 0, False, Nothing)
            Return
        End If
        ' The result array stores OK in slot 2 and the column value in slot 3. The arguments are
        ' therefore passed in the order 0, 1, 3, 2, 4 to match the event signature.
        RaiseEvent DejData(e.Result(0), e.Result(1), e.Result(3), e.Result(2), e.Result(4))
    End Sub

    ''' <summary>
    ''' Entry point. list is the worksheet for type 1, oddel the separator for type 3, kodovani an
    ''' encoding name for GetEncoding, porList a 1-based sheet index for type 2, and hlavicka
    ''' semicolon-separated header names for type 3.
    ''' </summary>
    Public Sub NactiFile(typSou As Integer, PathAndFile As String, list As String, odRow As Integer, oddel As String, kodovani As String, porList As Integer, hlavicka As String)
        Dim arg(11) As Object
        arg(0) = PathAndFile
        If typSou = 1 Then
            arg(1) = list
            arg(2) = odRow
        End If
        If typSou = 2 Then
            arg(1) = ""
            ' Types 2 and 3 turn the 1-based odRow into a count of rows or lines to skip. Types 1
            ' and 4 keep it as given.
            arg(2) = odRow - 1
        End If
        If typSou = 3 Then
            arg(1) = oddel
            arg(2) = odRow - 1
        End If
        If typSou = 4 Then
            arg(1) = ""
            arg(2) = odRow
        End If
        arg(8) = typSou
        arg(9) = kodovani
        arg(10) = porList
        arg(11) = hlavicka
        BGW1.RunWorkerAsync(arg)
    End Sub

End Class
