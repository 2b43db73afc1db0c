Imports System.IO.Compression
Imports System.Text

' Makes small workbooks for the LoadFile tests: a minimal .xlsx (zip of three XML parts and one
' part a sheet) and a minimal BIFF8 .xls in a compound file. Cells: String, Double or Nothing.
Module Sesity
    ''' <summary>
    ''' Sheet n, numbered from 1, gets sheetId n and relationship rIdn in workbook.xml, rIdn targets
    ''' worksheets/sheetn.xml, and that part holds its rows, so the same n links all three.
    ''' </summary>
    Sub Xlsx(cesta As String, ParamArray listy As KeyValuePair(Of String, Object()())())
        Using zip As New ZipArchive(File.Create(cesta), ZipArchiveMode.Create)
            Dim wb As New StringBuilder("<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets>")
            Dim rels As New StringBuilder("<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">")
            For n As Integer = 1 To listy.Length
                wb.Append("<sheet name=""" & listy(n - 1).Key & """ sheetId=""" & n & """ r:id=""rId" & n & """/>")
                rels.Append("<Relationship Id=""rId" & n & """ Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet" & n & ".xml""/>")
                Dim sh As New StringBuilder("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
                Dim radky = listy(n - 1).Value
                For r As Integer = 0 To radky.Length - 1
                    sh.Append("<row r=""" & (r + 1) & """>")
                    For c As Integer = 0 To radky(r).Length - 1
                        Dim v = radky(r)(c)
                        ' Column letters are "A" plus the index, so only columns A to Z work; row
                        ' 0, column 2 gives "C1".
                        Dim adr = ChrW(AscW("A"c) + c) & (r + 1)
                        If TypeOf v Is String Then
                            sh.Append("<c r=""" & adr & """ t=""inlineStr""><is><t>" & Security.SecurityElement.Escape(v) & "</t></is></c>")
                        ElseIf v IsNot Nothing Then
                            ' InvariantCulture keeps "." as the decimal separator under any thread
                            ' culture, so 2.5 is never written as "2,5".
                            sh.Append("<c r=""" & adr & """><v>" & CDbl(v).ToString(Globalization.CultureInfo.InvariantCulture) & "</v></c>")
                        End If
                    Next
                    sh.Append("</row>")
                Next
                Dilek(zip, "xl/worksheets/sheet" & n & ".xml", sh.Append("</sheetData></worksheet>").ToString)
            Next
            ' Workbook.xml and its relationships are written after the loop because they list
            ' every sheet.
            Dilek(zip, "xl/workbook.xml", wb.Append("</sheets></workbook>").ToString)
            Dilek(zip, "xl/_rels/workbook.xml.rels", rels.Append("</Relationships>").ToString)
        End Using
    End Sub

    Private Sub Dilek(zip As ZipArchive, jmeno As String, xml As String)
        ' No byte-order mark is written; disposing the writer closes the entry before the next
        ' CreateEntry, since a ZipArchive in Create mode allows only one open entry at a time.
        Using w As New StreamWriter(zip.CreateEntry(jmeno).Open(), New UTF8Encoding(False))
            w.Write(xml)
        End Using
    End Sub

    ' One sheet: LABEL and NUMBER cells.
    Sub Xls(cesta As String, jmenoListu As String, radky As Object()())
        Dim ms As New MemoryStream
        Dim bw As New BinaryWriter(ms)
        ' Each record is its type, its payload length and its payload; CUShort caps the payload at
        ' 65535 bytes.
        Dim zaznam = Sub(typ As Integer, data As Byte())
                         bw.Write(CUShort(typ)) : bw.Write(CUShort(data.Length)) : bw.Write(data)
                     End Sub
        Dim bof = Function(dt As Integer) As Byte()
                      Dim b As New MemoryStream, w As New BinaryWriter(b)
                      w.Write(CUShort(&H600)) : w.Write(CUShort(dt)) : w.Write(CUShort(&HDBB)) : w.Write(CUShort(&H7CC)) : w.Write(0) : w.Write(6)
                      Return b.ToArray
                  End Function
        ' Workbook globals: BOF, BOUNDSHEET (sheet offset patched below), EOF.
        zaznam(&H809, bof(5))
        Dim bs As New MemoryStream, bsw As New BinaryWriter(bs)
        ' The leading 4 bytes hold the sheet offset, which is patched later; the name is stored as
        ' its character count, a flag byte 1 and UTF-16 bytes, and CByte limits it to 255
        ' characters.
        bsw.Write(0) : bsw.Write(CUShort(0)) : bsw.Write(CByte(jmenoListu.Length)) : bsw.Write(CByte(1)) : bsw.Write(Encoding.Unicode.GetBytes(jmenoListu))
        ' Plus 4 skips the record's type and length, landing on that offset placeholder.
        Dim poziceOffsetu = ms.Position + 4
        zaznam(&H85, bs.ToArray)
        zaznam(&HA, New Byte() {})
        Dim zacatekListu = ms.Position
        ' Sheet: BOF, DIMENSIONS, cells, EOF.
        zaznam(&H809, bof(&H10))
        Dim dm As New MemoryStream, dw As New BinaryWriter(dm)
        ' Max throws on an empty array, so at least one row is required.
        dw.Write(0) : dw.Write(radky.Length) : dw.Write(CUShort(0)) : dw.Write(CUShort(radky.Max(Function(r) r.Length))) : dw.Write(CUShort(0))
        zaznam(&H200, dm.ToArray)
        For r As Integer = 0 To radky.Length - 1
            For c As Integer = 0 To radky(r).Length - 1
                Dim v = radky(r)(c)
                If v Is Nothing Then Continue For
                Dim cm As New MemoryStream, cw As New BinaryWriter(cm)
                cw.Write(CUShort(r)) : cw.Write(CUShort(c)) : cw.Write(CUShort(0))
                If TypeOf v Is String Then
                    ' The length counts characters, not bytes: "Stůl" stores 4, followed by 8
                    ' UTF-16 bytes.
                    cw.Write(CUShort(v.Length)) : cw.Write(CByte(1)) : cw.Write(Encoding.Unicode.GetBytes(v))
                    zaznam(&H204, cm.ToArray)
                Else
                    cw.Write(CDbl(v))
                    zaznam(&H203, cm.ToArray)
                End If
            Next
        Next
        zaznam(&HA, New Byte() {})
        ' Rewinding does not shorten the data, because ToArray returns the whole buffer whatever
        ' Position is.
        ms.Position = poziceOffsetu : bw.Write(CInt(zacatekListu))
        ' Streams under 4096 bytes would belong in the mini stream; padding keeps it in plain sectors.
        Dim kniha = ms.ToArray
        ' A 300-byte stream becomes 4096 bytes, 8 sectors; 4200 bytes round up to (4200 + 511) \
        ' 512 * 512 = 4608, 9 sectors.
        Array.Resize(kniha, Math.Max(4096, (kniha.Length + 511) \ 512 * 512))
        Dim sektoru = kniha.Length \ 512
        ' Compound file: header, sector 0 = FAT, sector 1 = directory, sectors 2.. = Workbook.
        Dim f As New MemoryStream, fw As New BinaryWriter(f)
        ' The header, up to and including the 109 sector slots, totals 512 bytes, so the FAT
        ' written next is sector 0.
        fw.Write(New Byte() {&HD0, &HCF, &H11, &HE0, &HA1, &HB1, &H1A, &HE1}) : fw.Write(New Byte(15) {})
        fw.Write(CUShort(&H3E)) : fw.Write(CUShort(3)) : fw.Write(CUShort(&HFFFE)) : fw.Write(CUShort(9)) : fw.Write(CUShort(6))
        fw.Write(New Byte(5) {}) : fw.Write(0) : fw.Write(1) : fw.Write(1) : fw.Write(0) : fw.Write(4096)
        fw.Write(-2) : fw.Write(0) : fw.Write(-2) : fw.Write(0)
        fw.Write(0) : For i = 1 To 108 : fw.Write(-1) : Next
        ' FAT
        fw.Write(-3) : fw.Write(-2)
        ' Each workbook sector points to the next: with 8 sectors, entries 2 to 8 hold 3 to 9 and
        ' entry 9 holds -2.
        For i = 2 To sektoru + 1 : fw.Write(If(i = sektoru + 1, -2, i + 1)) : Next
        ' One FAT sector holds 128 entries, so the workbook must fit in 126 sectors.
        For i = sektoru + 2 To 127 : fw.Write(-1) : Next
        ' Directory: Root Entry and Workbook
        For Each polozka In {Tuple.Create("Root Entry", 5, 1, -2, 0), Tuple.Create("Workbook", 2, -1, 2, kniha.Length)}
            ' Names are padded to 64 bytes, and the length counts the terminating null: "Workbook"
            ' gives (8 + 1) * 2 = 18.
            Dim n = Encoding.Unicode.GetBytes(polozka.Item1) : Array.Resize(n, 64)
            fw.Write(n) : fw.Write(CUShort((polozka.Item1.Length + 1) * 2)) : fw.Write(CByte(polozka.Item2)) : fw.Write(CByte(1))
            fw.Write(-1) : fw.Write(-1) : fw.Write(polozka.Item3) : fw.Write(New Byte(35) {})
            fw.Write(polozka.Item4) : fw.Write(CLng(polozka.Item5))
        Next
        ' Entries are 128 bytes each, so these two empty ones complete the 512-byte directory
        ' sector.
        For i = 1 To 2 : fw.Write(New Byte(63) {}) : fw.Write(New Byte(3) {}) : fw.Write(-1) : fw.Write(-1) : fw.Write(-1) : fw.Write(New Byte(47) {}) : Next
        ' After the header, the FAT and the directory, 512 bytes each, the workbook starts at byte
        ' 1536, which is sector 2 because sectors are counted from the end of the header.
        fw.Write(kniha)
        File.WriteAllBytes(cesta, f.ToArray)
    End Sub
End Module
