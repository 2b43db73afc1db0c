''' <summary>
''' Keeps a list of companies in a text file under a data folder in the current working directory,
''' shows it in a read-only grid and edits one record at a time through three text boxes. The newRow
''' flag sets the mode: while it is true, Save appends a record whose key must be new; clicking a
''' grid row loads that record, locks the key box and makes Save replace the record with that key
''' and allows Delete. After every save, delete or clear, Empty_items returns to new-record mode and
''' reloads the grid from the file. CisFirmyFunkce reads the same file by splitting lines on
''' semicolons, to look up a company's key or key and database by its name, or to list key;database
''' pairs.
''' </summary>
Public Class CisFirmy
    ''' <summary>
    ''' Raised from FormClosed, so listeners are told however the form was closed, whether by the
    ''' close button or by BKonec.
    ''' </summary>
    Public Event CloseForm()
    Dim fileName As String
    ''' <summary>
    ''' True while the boxes hold a new record; GVData_CellClick sets it to false, and Empty_items
    ''' sets it back to true.
    ''' </summary>
    Dim newRow As Boolean = True
    Public Sub ShowIn()
        ' Modal, so the caller waits here until the form closes.
        ShowDialog()
    End Sub
    Private Sub CisFirmy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not IO.Directory.Exists("data") Then
            IO.Directory.CreateDirectory("data")
        End If
        ' Built from the working directory at load time; the functions in CisFirmyFunkce rebuild
        ' the same path each time they are called.
        fileName = IO.Directory.GetCurrentDirectory() + "\data\firmy.txt"
        With GVData
            .Rows.Clear()
            .Columns.Clear()
            .RowHeadersWidth = 15
            .RowTemplate.Height = 20
            .CellBorderStyle = DataGridViewCellBorderStyle.SunkenHorizontal
            .ColumnHeadersHeight = 20
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .BackgroundColor = Color.White
            .GridColor = Color.Black
            .ReadOnly = True
            .AllowUserToAddRows = False
            .Columns.Add("cisFir", "Číslo firmy")
            .Columns(0).Width = 100
            .Columns.Add("nazFir", "Název firmy")
            .Columns(1).Width = 200
            .Columns.Add("databaze", "Databáze firmy")
            .Columns(2).Width = 200
        End With
        ' Called after the columns exist, because each row is added as an array whose items fill
        ' the columns by position.
        Nacti_firmy()
    End Sub

    Private Sub CisFirmy_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent CloseForm()
    End Sub
    Private Sub BKonec_Click(sender As Object, e As EventArgs) Handles BKonec.Click
        Close()
    End Sub

    Private Sub BUloz_Click(sender As Object, e As EventArgs) Handles BUloz.Click
        Dim fw As New FileWork
        ' A new record must pass the key check and have a database; otherwise focus goes back to
        ' the failing box and the typed values stay. In edit mode the key box is disabled, so only
        ' the database check applies.
        If newRow Then
            If fw.isNewKey(TBCisFirmy.Text, fileName, True, True) Then
                If IsDatabaze() Then
                    Dim polozky As New List(Of String) From {
                        TBCisFirmy.Text, TBNazFirmy.Text, TBDatabaze.Text
                    }
                    fw.Save_to_file(fileName, fw.Get_retez(polozky), True, True)
                    ' Clears the boxes only after a successful write, so rejected input can still
                    ' be corrected.
                    Empty_items()
                Else
                    TBDatabaze.Select()
                End If
            Else
                TBCisFirmy.Select()
            End If
        Else
            If IsDatabaze() Then
                Dim polozky As New List(Of String) From {
                        TBCisFirmy.Text, TBNazFirmy.Text, TBDatabaze.Text
                    }
                ' The record to replace is found by the key in the disabled key box.
                fw.Replace_to_file(fileName, TBCisFirmy.Text, fw.Get_retez(polozky), True)
                Empty_items()
            Else
                TBDatabaze.Select()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch on each call and skips blank lines; on any error a message is
    ''' shown and the rows read so far stay in the grid.
    ''' </summary>
    Private Sub Nacti_firmy()
        Dim FW As New FileWork
        GVData.Rows.Clear()
        Try
            If IO.File.Exists(fileName) Then
                Using sr As New IO.StreamReader(fileName)
                    Do Until sr.EndOfStream
                        Dim radek As String = sr.ReadLine
                        If radek <> "" Then
                            Dim pole() As String = FW.Get_pole(radek)
                            GVData.Rows.Add(pole)
                        End If
                    Loop
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TBCisFirmy_Leave(sender As Object, e As EventArgs) Handles TBCisFirmy.Leave
        Dim FW As New FileWork
        ' Checks run only for new records, since the key cannot change in edit mode. Both checks
        ' can fire in turn, for example a seven-character key that already exists.
        If newRow Then
            If Not FW.isNewKey(TBCisFirmy.Text, fileName, False, True) Then
                TBCisFirmy.Select()
            End If
            ' An empty key passes here, so leaving the box blank is not blocked; any other length
            ' than 8, such as "1234567", is rejected.
            If TBCisFirmy.Text.Length <> 8 And Not TBCisFirmy.Text.Equals("") Then
                MessageBox.Show("Nesprávná déka IČ. Opravte.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                TBCisFirmy.Select()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Re-enables the key box and reloads the grid, so the user sees the file as it now is after a
    ''' save or delete.
    ''' </summary>
    Private Sub Empty_items()
        TBCisFirmy.Enabled = True
        TBCisFirmy.Text = ""
        TBNazFirmy.Text = ""
        TBDatabaze.Text = ""
        newRow = True
        Nacti_firmy()
    End Sub

    Private Sub GVData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles GVData.CellClick
        Dim i As Integer = e.RowIndex
        ' A header click gives row index -1 and is ignored.
        If i > -1 Then
            TBCisFirmy.Text = GVData.Rows(i).Cells(0).Value
            TBNazFirmy.Text = GVData.Rows(i).Cells(1).Value
            TBDatabaze.Text = GVData.Rows(i).Cells(2).Value
            TBCisFirmy.Enabled = False
            newRow = False
        End If
    End Sub

    Private Sub BSmaz_Click(sender As Object, e As EventArgs) Handles BSmaz.Click
        ' Runs only when the grid has rows and a row has been picked; Empty_items runs whether the
        ' answer is Yes or No, so No also leaves edit mode.
        If GVData.Rows.Count > 0 Then
            If newRow Then
                MessageBox.Show("Není vybrán řádek pro mazání, nejprve zvolte rádek.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Dim ans As MsgBoxResult = MsgBox("Opravdu chcete smazat tyto data?", vbYesNo, "Zvolte")
                If ans = vbYes Then
                    Dim fw As New FileWork
                    fw.Delete_row(fileName, TBCisFirmy.Text, True)
                End If
                Empty_items()
            End If
        End If
    End Sub

    Private Sub BClear_Click(sender As Object, e As EventArgs) Handles BClear.Click
        Empty_items()
    End Sub

    Private Sub GVData_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles GVData.RowEnter
        ' Copies the entered row only in edit mode, so moving through the grid after a click keeps
        ' the boxes on the current row, while rows entered during a reload in new-record mode do
        ' not overwrite what the user typed.
        If Not newRow Then
            Dim i As Integer = e.RowIndex
            If i > -1 Then
                TBCisFirmy.Text = GVData.Rows(i).Cells(0).Value
                TBNazFirmy.Text = GVData.Rows(i).Cells(1).Value
                TBDatabaze.Text = GVData.Rows(i).Cells(2).Value
                TBCisFirmy.Enabled = False
            End If
        End If
    End Sub

    Private Function IsDatabaze() As Boolean
        ' Only an exactly empty string is rejected; a database made of spaces passes.
        If TBDatabaze.Text.Equals("") Then
            MessageBox.Show("Nezadali jste databázi - nelze zapsat!", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function

End Class
Public Class CisFirmyFunkce
    ''' <summary>
    ''' Scans the whole file and keeps the last line whose second field equals the name, returning
    ''' "key;database". For the line "12345678;Alfa;db1" and the name "Alfa" the result is
    ''' "12345678;db1"; if no line matches, or the matching line has fewer than three fields, the
    ''' result is an empty string.
    ''' </summary>
    Public Function dejFirmu(nazFirmy As String) As String
        Dim fileName As String = IO.Directory.GetCurrentDirectory() + "\data\firmy.txt"
        Dim firma As String = ""
        Try
            If IO.File.Exists(fileName) Then
                Using sr As New IO.StreamReader(fileName)
                    While sr.EndOfStream = False
                        Dim radek = sr.ReadLine()
                        If radek.Length > 0 Then
                            Dim radekPole = radek.Split(";")
                            If radekPole.Length > 1 Then
                                If radekPole(1) = nazFirmy Then
                                    If radekPole.Length > 2 Then
                                        firma = radekPole(0) + ";" + radekPole(2)
                                    End If
                                End If
                            End If
                        End If
                    End While
                    sr.Close()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return firma
    End Function

    ''' <summary>
    ''' Same scan as dejFirmu but needs only two fields and returns just the first; again the last
    ''' matching line wins, and an empty string means no match.
    ''' </summary>
    Public Function dejIcFirmy(nazFirmy As String) As String
        Dim fileName As String = IO.Directory.GetCurrentDirectory() + "\data\firmy.txt"
        Dim ic As String = ""
        Try
            If IO.File.Exists(fileName) Then
                Using sr As New IO.StreamReader(fileName)
                    While sr.EndOfStream = False
                        Dim radek = sr.ReadLine()
                        If radek.Length > 0 Then
                            Dim radekPole = radek.Split(";")
                            If radekPole.Length > 1 Then
                                If radekPole(1) = nazFirmy Then
                                    ic = radekPole(0)
                                End If
                            End If
                        End If
                    End While
                    sr.Close()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ic
    End Function

    ''' <summary>
    ''' Gives an empty list when mLicence is false. fileNameFirmy is appended directly to the
    ''' working directory, so it needs its own leading backslash, as in "\data\firmy.txt".
    ''' </summary>
    Public Function Dej_pole_firem(mLicence As Boolean, fileNameFirmy As String) As List(Of String)
        Dim pole As New List(Of String)
        Dim fw As New FileWork
        Dim temp() As String
        If mLicence Then
            Dim fileName As String = IO.Directory.GetCurrentDirectory() + fileNameFirmy
            ' The file is read only when fw.EmptyFile reports false for this path.
            If Not fw.EmptyFile(fileName) Then
                Dim sr As New IO.StreamReader(fileName)
                Do Until sr.EndOfStream
                    Dim row As String = sr.ReadLine
                    temp = fw.Get_pole(row)
                    If temp.Length > 2 Then
                        ' Companies without a database are left out, so each item holds a key and
                        ' a non-empty database.
                        If Not temp(2).Equals("") Then
                            pole.Add(temp(0) & ";" & temp(2))
                        End If
                    End If
                Loop
                sr.Close()
            End If
        End If
        Return pole
    End Function
End Class
