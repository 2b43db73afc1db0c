' Stand-in for AsDataSet of the package ExcelDataReader.DataSet, which is not served here.
' One DataTable a sheet, named as the sheet, with columns Column0, Column1, ... of type Object
' and one row a row read; empty cells are DBNull. LoadFile passes no configuration.
Imports System.Runtime.CompilerServices

Namespace Global.ExcelDataReader

    Public Module ExcelDataReaderExtensions
        <Extension()>
        Public Function AsDataSet(self As IExcelDataReader) As DataSet
            self.Reset()
            Dim ds As New DataSet
            Do
                Dim tabulka As New DataTable(self.Name)
                For i As Integer = 0 To self.FieldCount - 1
                    tabulka.Columns.Add("Column" & i, GetType(Object))
                Next
                While self.Read()
                    Dim hodnoty(self.FieldCount - 1) As Object
                    For i As Integer = 0 To self.FieldCount - 1
                        hodnoty(i) = If(self.GetValue(i), DBNull.Value)
                    Next
                    tabulka.Rows.Add(hodnoty)
                End While
                ds.Tables.Add(tabulka)
            Loop While self.NextResult()
            ds.AcceptChanges()
            Return ds
        End Function
    End Module

End Namespace
