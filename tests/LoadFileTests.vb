Imports System.Text
Imports ZALNOVIA

''' <summary>
''' Calls LoadFile.NactiFile for input types 1 to 4 (sheet by name, sheet by number, delimited text
''' and XML) and checks the array, counts and table passed to its DejData event, plus the messages
''' for broken or missing input.
''' </summary>
Public Class LoadFileTests
    ' A caller's form: calls NactiFile and keeps what DejData gives.
    Private Class Okno
        Inherits Form
        ''' <summary>
        ''' WithEvents is what lets the Handles clause below receive DejData.
        ''' </summary>
        Private WithEvents lf As LoadFile
        Public Data As Object, PocRow, PocCol As Integer, Ok As Boolean?, Tabulka As DataTable

        Public Sub Nacti(typ As Integer, soubor As String, list As String, odRow As Integer, oddel As String, kodovani As String, porList As Integer, hlavicka As String)
            Show()
            lf = New LoadFile(soubor, Nothing)
            lf.NactiFile(typ, soubor, list, odRow, oddel, kodovani, porList, hlavicka)
            ' Waiting on Ok.HasValue also covers DejData firing after NactiFile has returned.
            Ui.Cekej(Function() Ok.HasValue)
        End Sub

        Private Sub lf_DejData(p2d As Object, pocRow As Integer, pocCol As Integer, ok As Boolean, table As DataTable) Handles lf.DejData
            ' Ok is set last, so once the wait sees it, Data, the counts and the table are already
            ' in place.
            Data = p2d : Me.PocRow = pocRow : Me.PocCol = pocCol : Tabulka = table : Me.Ok = ok
        End Sub
    End Class

    ''' <summary>
    ''' Sheet rows: a title row, a header row and three items, the last of which has no name.
    ''' </summary>
    Private Shared ReadOnly Majetek As Object()() = {New Object() {"Seznam"}, New Object() {"Cislo", "Nazev", "Cena"},
        New Object() {"DM001", "Stůl", 1500.0}, New Object() {"DM002", "Židle", 250.0}, New Object() {"DM003", Nothing, 3.0}}

    Private Shared Function Kniha(slozka As String) As String
        Dim cesta = Path.Combine(slozka, "a.xlsx")
        ' The sheet "Prvni" comes before "Majetek", so loading by name, or by number 2, must skip
        ' it.
        Sesity.Xlsx(cesta, New KeyValuePair(Of String, Object()())("Prvni", {New Object() {"x", 1.0}}),
                    New KeyValuePair(Of String, Object()())("Majetek", Majetek))
        Return cesta
    End Function

    <Fact>
    Public Sub Typ1_ExcelSheetByName_FromGivenRow_LeavesOtherSpreadsheets()
        Ui.Spust(Sub(slozka)
                     ' A spreadsheet the user has open: a process named EXCEL.
                     Dim excel = Path.Combine(slozka, "EXCEL")
                     File.Copy("/bin/sleep", excel)
                     ' A copy of /bin/sleep named EXCEL runs for 60 seconds while the workbook
                     ' loads.
                     Dim jiny = Process.Start(excel, "60")
                     Dim okno As New Okno
                     ' Type 1 picks the sheet by name, given here in lower case, and starts at row
                     ' 2, so the title row is skipped.
                     okno.Nacti(1, Kniha(slozka), "majetek", 2, "", "", 0, "")
                     ' Loading must leave other processes named EXCEL running.
                     Assert.False(jiny.HasExited)
                     jiny.Kill()
                     Assert.True(okno.Ok)
                     ' The counts are upper indices: columns 0–2 and rows 0–3, the header plus
                     ' three items.
                     Assert.Equal({3, 2}, {okno.PocRow, okno.PocCol})
                     ' The array is indexed as (column, row).
                     Dim p As String(,) = okno.Data
                     Assert.Equal({"Cislo", "Nazev", "Cena"}, {p(0, 0), p(1, 0), p(2, 0)})
                     ' Numbers come back as text without a decimal part, so 1500.0 reads as
                     ' "1500".
                     Assert.Equal({"DM001", "Stůl", "1500"}, {p(0, 1), p(1, 1), p(2, 1)})
                     ' In type 1 an empty cell stays Nothing, and no DataTable is passed.
                     Assert.Null(p(1, 3))
                     Assert.Null(okno.Tabulka)
                 End Sub)
    End Sub

    <Theory>
    <InlineData("a.xlsx", 2)>
    <InlineData("a.xls", 1)>
    Public Sub Typ2_SheetByNumber_SkipsRows_HeaderNamesColumns(soubor As String, porList As Integer)
        Ui.Spust(Sub(slozka)
                     Dim cesta = Path.Combine(slozka, soubor)
                     ' The .xls file holds only the Majetek sheet, so it is sheet 1; in the .xlsx
                     ' file it is sheet 2.
                     If soubor.EndsWith(".xls") Then Sesity.Xls(cesta, "Majetek", Majetek) Else Kniha(slozka)
                     Dim okno As New Okno
                     ' With type 2 and start row 2, row 2 is the header: its values name the
                     ' table's columns, and the array starts at the first item.
                     okno.Nacti(2, cesta, "", 2, "", "", porList, "")
                     Assert.True(okno.Ok)
                     ' Rows 0–2 hold the three items, so PocRow is 2.
                     Assert.Equal({2, 2}, {okno.PocRow, okno.PocCol})
                     Dim p As String(,) = okno.Data
                     Assert.Equal({"DM001", "Stůl", "1500"}, {p(0, 0), p(1, 0), p(2, 0)})
                     ' Unlike type 1, an empty cell comes back as an empty string here.
                     Assert.Equal({"DM003", "", "3"}, {p(0, 2), p(1, 2), p(2, 2)})
                     ' Each column name is the 1-based position, a space, then the header text.
                     Assert.Equal({"1 Cislo", "2 Nazev", "3 Cena"}, okno.Tabulka.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
                     Assert.Equal(3, okno.Tabulka.Rows.Count)
                     Assert.Equal("Židle", okno.Tabulka.Rows(1)(1))
                 End Sub)
    End Sub

    <Fact>
    Public Sub Typ3_Text1250_GivenHeader_SkipsLinesWithoutDelimiter()
        Ui.Spust(Sub(slozka)
                     Dim cesta = Path.Combine(slozka, "a.txt")
                     ' The third line has no ';' and must be dropped. "250,5" keeps its comma as
                     ' text.
                     File.WriteAllText(cesta, "Číslo;Název;Cena" & vbCrLf & "DM001;Stůl;1500" & vbCrLf & "bez oddělovače" & vbCrLf & "DM002;Židle;250,5" & vbCrLf, Encoding.GetEncoding("windows-1250"))
                     Dim okno As New Okno
                     ' The given header's four names form row 0. Start row 2 skips the file's own
                     ' header line.
                     okno.Nacti(3, cesta, "", 2, ";", "windows-1250", 0, "A;B;C;D")
                     Assert.True(okno.Ok)
                     ' PocCol 3 comes from the four header names, and PocRow 2 means the header
                     ' plus two kept lines.
                     Assert.Equal({2, 3}, {okno.PocRow, okno.PocCol})
                     Dim p As String(,) = okno.Data
                     Assert.Equal({"A", "B", "C", "D"}, {p(0, 0), p(1, 0), p(2, 0), p(3, 0)})
                     ' Data lines have three fields, so the fourth column stays Nothing.
                     Assert.Equal({"DM001", "Stůl", "1500", Nothing}, {p(0, 1), p(1, 1), p(2, 1), p(3, 1)})
                     Assert.Equal({"DM002", "Židle", "250,5"}, {p(0, 2), p(1, 2), p(2, 2)})
                     Assert.Null(okno.Tabulka)
                 End Sub)
    End Sub

    <Fact>
    Public Sub Typ4_Xml_ColumnsFromElementPaths()
        Ui.Spust(Sub(slozka)
                     Dim cesta = Path.Combine(slozka, "a.xml")
                     File.WriteAllText(cesta, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<majetek>" & vbLf &
                                       "  <polozka><cislo>DM001</cislo><nazev>Stůl</nazev></polozka>" & vbLf &
                                       "  <polozka><cislo>DM002</cislo><cena>250</cena><nazev>Židle</nazev></polozka>" & vbLf & "</majetek>" & vbLf)
                     Dim okno As New Okno
                     okno.Nacti(4, cesta, "", 2, "", "", 0, "")
                     Assert.True(okno.Ok)
                     Assert.Equal({2, 3}, {okno.PocRow, okno.PocCol})
                     ' Columns cover every child element found in any item, each named by
                     ' position, element name and its path after " *** ".
                     Assert.Equal({"1 cislo *** polozka\cislo", "2 cena *** polozka\cena", "3 nazev *** polozka\nazev"},
                                  okno.Tabulka.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
                     ' An element missing from an item gives DBNull in that item's row.
                     Assert.Equal({"DM001", DBNull.Value, "Stůl"}, okno.Tabulka.Rows(0).ItemArray)
                     Assert.Equal({"DM002", "250", "Židle"}, okno.Tabulka.Rows(1).ItemArray)
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnfinishedXmlOrMissingFile_ShowsMessage_NotOk()
        Ui.Spust(Sub(slozka)
                     Dim cesta = Path.Combine(slozka, "a.xml")
                     ' The document stops inside open elements.
                     File.WriteAllText(cesta, "<majetek>" & vbLf & "  <polozka><cislo>DM001</cislo>")
                     Dim okno As New Okno
                     okno.Nacti(4, cesta, "", 2, "", "", 0, "")
                     Assert.False(okno.Ok)
                     ' The broken XML gives Ok False and exactly one message.
                     Assert.StartsWith(": Nastala chyba: ", Ui.Zpravy.Single())
                     ' Cleared so that the missing-file case can assert its own single message.
                     Ui.Zpravy.Clear()

                     okno = New Okno
                     okno.Nacti(3, Path.Combine(slozka, "chybi.txt"), "", 1, ";", "windows-1250", 0, "")
                     Assert.False(okno.Ok)
                     ' A missing file gives no data at all.
                     Assert.Null(okno.Data)
                     Assert.Equal({": Zadaný soubor nebo cesta neexistuje."}, Ui.Zpravy)
                 End Sub)
    End Sub
End Class
