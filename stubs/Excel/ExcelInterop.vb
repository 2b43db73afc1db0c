' Stand-in for Microsoft Excel automation (Microsoft.Office.Interop.Excel), which cannot be had here.
' Only the members LoadFile uses. Workbooks.Open reads the whole workbook with ExcelDataReader;
' sheets, rows and columns are numbered from 1 as in Excel.
Imports System.IO

Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        ''' <summary>The sheets of the workbook opened last, as Excel's active workbook.</summary>
        Public ReadOnly Property Worksheets As Sheets
            Get
                If Workbooks.Aktivni Is Nothing Then Throw New InvalidOperationException("No workbook is open.")
                Return Workbooks.Aktivni.Worksheets
            End Get
        End Property

        Public Sub Quit()
            Workbooks.Aktivni = Nothing
        End Sub
    End Class

    Public Class Workbooks
        Friend Aktivni As Workbook

        Public Function Open(Filename As String) As Workbook
            Aktivni = New Workbook(Filename, Me)
            Return Aktivni
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly vlastnik As Workbooks
        Friend ReadOnly Worksheets As New Sheets

        Friend Sub New(soubor As String, vlastnik As Workbooks)
            Me.vlastnik = vlastnik
            Using stream As FileStream = File.Open(soubor, FileMode.Open, FileAccess.Read)
                Using reader As Global.ExcelDataReader.IExcelDataReader = Global.ExcelDataReader.ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim radky As New List(Of Object())
                        While reader.Read()
                            Dim radek(reader.FieldCount - 1) As Object
                            For i As Integer = 0 To reader.FieldCount - 1
                                radek(i) = reader.GetValue(i)
                            Next
                            radky.Add(radek)
                        End While
                        Worksheets.Seznam.Add(New Worksheet(reader.Name, radky))
                    Loop While reader.NextResult()
                End Using
            End Using
        End Sub

        Public Sub Close()
            If vlastnik.Aktivni Is Me Then vlastnik.Aktivni = Nothing
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly Seznam As New List(Of Worksheet)

        ''' <summary>A sheet by its name (any case) or by its number from 1.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                For i As Integer = 0 To Seznam.Count - 1
                    If TypeOf Index Is String Then
                        If String.Equals(Seznam(i).Name, Index, StringComparison.OrdinalIgnoreCase) Then Return Seznam(i)
                    ElseIf i + 1 = Index Then
                        Return Seznam(i)
                    End If
                Next
                Throw New ArgumentException("Invalid index: " & Index)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Name As String
        Private ReadOnly radky As List(Of Object())

        Friend Sub New(name As String, radky As List(Of Object()))
            Me.Name = name
            Me.radky = radky
        End Sub

        Friend Function Hodnota(radek As Integer, sloupec As Integer) As Object
            If radek < 1 Or radek > radky.Count Then Return Nothing
            If sloupec < 1 Or sloupec > radky(radek - 1).Length Then Return Nothing
            Return radky(radek - 1)(sloupec - 1)
        End Function

        ''' <summary>The smallest block holding every filled cell; A1 alone on an empty sheet.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim r1 As Integer = Integer.MaxValue, r2 As Integer = 0, c1 As Integer = Integer.MaxValue, c2 As Integer = 0
                For r As Integer = 1 To radky.Count
                    For c As Integer = 1 To radky(r - 1).Length
                        If Hodnota(r, c) IsNot Nothing Then
                            r1 = Math.Min(r1, r) : r2 = Math.Max(r2, r)
                            c1 = Math.Min(c1, c) : c2 = Math.Max(c2, c)
                        End If
                    Next
                Next
                If r2 = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, r1, c1, r2 - r1 + 1, c2 - c1 + 1)
            End Get
        End Property
    End Class

    ''' <summary>A block of cells: first row and column on the sheet, and its size.</summary>
    Public Class Range
        Private ReadOnly list As Worksheet
        Private ReadOnly radek, sloupec, pocetRadku, pocetSloupcu As Integer
        Private ReadOnly pocet As Integer

        Friend Sub New(list As Worksheet, radek As Integer, sloupec As Integer, pocetRadku As Integer, pocetSloupcu As Integer, Optional pocet As Integer = -1)
            Me.list = list
            Me.radek = radek
            Me.sloupec = sloupec
            Me.pocetRadku = pocetRadku
            Me.pocetSloupcu = pocetSloupcu
            Me.pocet = If(pocet < 0, pocetRadku * pocetSloupcu, pocet)
        End Sub

        ''' <summary>Its rows; their Count is the number of rows.</summary>
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(list, radek, sloupec, pocetRadku, pocetSloupcu, pocetRadku)
            End Get
        End Property

        ''' <summary>Its columns; their Count is the number of columns.</summary>
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(list, radek, sloupec, pocetRadku, pocetSloupcu, pocetSloupcu)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return pocet
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(list, radek, sloupec, pocetRadku, pocetSloupcu)
            End Get
        End Property

        ''' <summary>The cell at RowIndex, ColumnIndex counted from 1 within this block.</summary>
        Default Public ReadOnly Property Item(RowIndex As Object, ColumnIndex As Object) As Range
            Get
                Return New Range(list, radek + RowIndex - 1, sloupec + ColumnIndex - 1, 1, 1)
            End Get
        End Property

        ''' <summary>The value of the block's first cell as read: Double, String, Boolean, Date or Nothing.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return list.Hodnota(radek, sloupec)
            End Get
        End Property
    End Class

End Namespace
