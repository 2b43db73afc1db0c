' Sends scanned item counts from the main form's grid into the IM and DM tables of an Access
' (.mdb) or SQL Server database, as numbers in their Pozn2 column. OdesliData copies the grid into
' a (column, row) string array, packs it with the form's settings into a fixed-order argument
' array and starts BGW1. BGW1's DoWork merges rows with the same item number with DejSumPole and
' picks a database per row through GetDatabaze. For each row it then sets blank Pozn2 values to
' "0" with NulujPozn2, adds the count to the Pozn2 of the row whose Cislo matches, and writes rows
' with no match to data\log.txt. RunWorkerCompleted closes the progress window, clears the grid
' and re-enables the form.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.ASCIIEncoding

Public Class SendData

    ''' <summary>
    ''' Started only by OdesliData; its DoWork and RunWorkerCompleted handlers are attached through
    ''' Handles, so the two run as a pair for each send.
    ''' </summary>
    Private WithEvents BGW1 As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Shown in OdesliData before the work starts and closed in RunWorkerCompleted, so it stays on
    ''' screen for the whole background run.
    ''' </summary>
    Private progress As New ZALNOVIA.Progress

    ''' <summary>
    ''' Merges rows of a (column, row) array whose column 2 values are equal, adding their column 3
    ''' values. pocRow and pocSl are the last row and column indexes, not counts. Example: rows
    ''' (col2 "A", col3 "2"), ("B", "1"), ("A", "3") give two rows, "A" with "5" and "B" with "1".
    ''' The kept row keeps its other columns from the first row seen.
    ''' </summary>
    Private Function DejSumPole(p2d As Object, pocRow As Integer, pocSl As Integer)
        Dim pole(pocSl, 0) As String
        Dim pocPrvku As Integer = 0
        Dim prvniRadek As Boolean = True

        For r As Integer = 0 To pocRow
            ' The first row is copied unchecked, even when its column 2 is Nothing, and becomes
            ' the first kept row.
            If prvniRadek Then
                For s As Integer = 0 To pocSl
                    pole(s, 0) = p2d(s, 0)
                Next
                prvniRadek = False
            Else
                Dim nasel As Boolean = False
                For p As Integer = 0 To pocPrvku
                    Dim shoda As Boolean = True
                    ' Only when a column 6 exists must it match too. Rows with the same number but
                    ' different column 6 keys stay apart, since DoWork may send them to different
                    ' databases.
                    If p2d.getlength(0) > 6 Then
                        If p2d(6, r) <> pole(6, p) Then shoda = False
                    End If
                    If p2d(2, r) = pole(2, p) And shoda Then
                        ' Both texts are turned into Double by Visual Basic's conversion, which
                        ' reads them in the current culture; the sum is stored back with ToString
                        ' in the same culture.
                        Dim d1 As Double = p2d(3, r)
                        Dim d2 As Double = pole(3, p)

                        d1 = d1 + d2
                        pole(3, p) = d1.ToString
                        nasel = True
                        Exit For
                    End If
                Next
                ' A later row with Nothing in column 2 matches no kept row and is dropped here.
                If (Not nasel And Not IsNothing(p2d(2, r))) Then
                    pocPrvku = pocPrvku + 1
                    ' ReDim Preserve can only grow the last dimension, which is why rows are the
                    ' second index of the array.
                    ReDim Preserve pole(pocSl, pocPrvku)
                    For s As Integer = 0 To pocSl
                        pole(s, pocPrvku) = p2d(s, r)
                    Next
                End If
            End If
        Next
        Return pole
    End Function

    ''' <summary>
    ''' For table IM and then DM, sets Pozn2 to '0' on every row where it is null, empty or only
    ''' spaces. mdb chooses OLE DB or SqlClient. Each update opens its own connection because the
    ''' first one is still busy with the open reader.
    ''' </summary>
    Private Sub NulujPozn2(mdb As Boolean, connectionString As String)
        If mdb Then
            Dim connection As New OleDbConnection(connectionString)
            connection.Open()
            Dim cmd As New OleDbCommand
            cmd.Connection = connection

            cmd.CommandText = "SELECT [ID], [Pozn2] FROM [IM]"
            Dim reader As IDataReader = cmd.ExecuteReader()

            While reader.Read()
                Dim radekID As Integer
                If Not reader.IsDBNull(0) Then
                    radekID = CType(reader.Item("ID"), Integer)
                End If
                Dim poznamka As String
                If Not reader.IsDBNull(1) Then
                    poznamka = CType(reader.Item("Pozn2"), String)
                Else
                    poznamka = ""
                End If
                ' The Trim test lets values of spaces count as empty, so they are also reset to
                ' '0'.
                If poznamka.Trim = "" Then
                    Dim connection0 As New OleDbConnection(connectionString)
                    connection0.Open()
                    Dim cmd0 As New OleDbCommand
                    cmd0.Connection = connection0

                    cmd0.CommandText = "UPDATE [IM] Set [Pozn2] = '0' WHERE [ID] = " & radekID & ""
                    cmd0.ExecuteNonQuery()
                    connection0.Close()
                End If
            End While
            ' Closing the connection also ends the reader, so the same command can be reused on
            ' the reopened connection for DM.
            connection.Close()

            connection.Open()
            cmd.CommandText = "SELECT [ID], [Pozn2] FROM [DM]"
            reader = cmd.ExecuteReader()
            While reader.Read()
                Dim radekID As Integer
                If Not reader.IsDBNull(0) Then
                    radekID = CType(reader.Item("ID"), Integer)
                End If
                Dim poznamka As String
                If Not reader.IsDBNull(1) Then
                    poznamka = CType(reader.Item("Pozn2"), String)
                Else
                    poznamka = ""
                End If
                If poznamka.Trim = "" Then
                    Dim connection0 As New OleDbConnection(connectionString)
                    connection0.Open()
                    Dim cmd0 As New OleDbCommand
                    cmd0.Connection = connection0

                    cmd0.CommandText = "UPDATE [DM] Set [Pozn2] = '0' WHERE [ID] = " & radekID & ""
                    cmd0.ExecuteNonQuery()
                    connection0.Close()
                End If
            End While
            connection.Close()
        Else
            Dim connection As New SqlConnection(connectionString)
            Dim cmd As New SqlCommand
            connection.Open()
            cmd.Connection = connection

            cmd.CommandText = "SELECT [ID], [Pozn2] FROM [IM]"
            Dim reader As IDataReader = cmd.ExecuteReader()

            While reader.Read()
                Dim radekID As Integer
                If Not reader.IsDBNull(0) Then
                    radekID = CType(reader.Item("ID"), Integer)
                End If
                Dim poznamka As String
                If Not reader.IsDBNull(1) Then
                    poznamka = CType(reader.Item("Pozn2"), String)
                Else
                    poznamka = ""
                End If
                If poznamka.Trim = "" Then
                    Dim connection0 As New SqlConnection(connectionString)
                    Dim cmd0 As New SqlCommand
                    connection0.Open()
                    cmd0.Connection = connection0

                    cmd0.CommandText = "UPDATE [IM] Set [Pozn2] = '0' WHERE [ID] = " & radekID & ""
                    cmd0.ExecuteNonQuery()
                    connection0.Close()
                End If
            End While
            connection.Close()

            connection.Open()
            cmd.CommandText = "SELECT [ID], [Pozn2] FROM [DM]"
            reader = cmd.ExecuteReader()

            While reader.Read()
                Dim radekID As Integer
                If Not reader.IsDBNull(0) Then
                    radekID = CType(reader.Item("ID"), Integer)
                End If
                Dim poznamka As String
                If Not reader.IsDBNull(1) Then
                    poznamka = CType(reader.Item("Pozn2"), String)
                Else
                    poznamka = ""
                End If
                If poznamka.Trim = "" Then
                    Dim connection0 As New SqlConnection(connectionString)
                    Dim cmd0 As New SqlCommand
                    connection0.Open()
                    cmd0.Connection = connection0

                    cmd0.CommandText = "UPDATE [DM] Set [Pozn2] = '0' WHERE [ID] = " & radekID & ""
                    cmd0.ExecuteNonQuery()
                    connection0.Close()
                End If
            End While
            connection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Looks the key up in entries of the form "key;database" and returns the database part of the
    ''' first entry whose key equals icZak exactly. Example: entries "ABCDEFGH;Data2" and key
    ''' "ABCDEFGH" give "Data2". An empty list, an empty key, no match or entries without ";" give
    ''' "".
    ''' </summary>
    Private Function GetDatabaze(icZak As String, listFirem As List(Of String)) As String
        If listFirem.Count > 0 And icZak <> "" Then
            For i As Integer = 0 To listFirem.Count - 1
                Dim pole() As String = listFirem(i).Split(";"c)
                If pole.Length > 1 Then
                    If icZak = pole(0) Then
                        Return pole(1)
                    End If
                End If
            Next
        End If
        Return ""
    End Function

    Private Sub BGW1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
        ' The argument layout is fixed by the prm array built in OdesliData. Indices 6 and 7 are the
        ' last row and last column index.
        Dim radekCnt As Integer = e.Argument(6)
        Dim slCnt As Integer = e.Argument(7)
        ' Column-major copy of the grid, as OdesliData built it: data(column, row).
        Dim data As String(,) = e.Argument(0)
        Dim pFolder As String = e.Argument(1)
        Dim icZak As String = e.Argument(2)
        Dim dtbs As String = e.Argument(3)
        Dim uzjmeno As String = e.Argument(4)
        Dim uzjpass As String = e.Argument(5)
        Dim NotMicrosoftPass As Boolean = e.Argument(8)
        Dim ServerName As String = e.Argument(9)
        Dim jmenoAdmin As String = e.Argument(10)
        Dim hesloAdmin As String = e.Argument(11)
        Dim pouzitVolParam As Boolean = e.Argument(12)
        Dim polZarizeni As String = e.Argument(13)
        Dim polDatum As String = e.Argument(14)
        Dim pouzZalohu As Boolean = e.Argument(15)
        Dim fileNameFirmy As String = e.Argument(16)

        Dim dataRedukc As Object
        ' From here on the merged array is used; it has the same columns, so slCnt stays valid.
        dataRedukc = DejSumPole(data, radekCnt, slCnt)

        ' Relative to the process's current directory. StreamWriter(path) overwrites the file, so
        ' the log holds only this run's unmatched rows.
        Dim cestaLog As String = Directory.GetCurrentDirectory() & "\data\log.txt"

        ' Only needed to map a row's column 6 key to a database name in GetDatabaze.
        Dim listFirem As List(Of String) = New ZALNOVIA.CisFirmyFunkce().Dej_pole_firem(pouzZalohu, fileNameFirmy)

        ' radekCnt is now the last index of the merged rows, no longer of the grid rows.
        radekCnt = dataRedukc.GetLength(1) - 1

        ' The provider is chosen once from the configured name: any name containing ".mdb", in any
        ' letter case, goes through OLE DB and Jet. Every other name goes to SQL Server, even when
        ' a row maps to a different database.
        If dtbs.ToLower.Contains(".mdb") Then
            Dim tw As StreamWriter = Nothing, connection As OleDbConnection = Nothing, connection0 As OleDbConnection = Nothing
            Try
                tw = New StreamWriter(cestaLog)

                Dim obsluha As New ObsluhaNastaveni

                For radek As Integer = 0 To radekCnt
                    Dim cestaMdb As String = ""

                    If dataRedukc.getlength(0) > 6 Then
                        ' The configured database from argument 3, kept as the fallback for this
                        ' row.
                        Dim dtb As String = e.Argument(3)

                        ' Each row starts from the configured database. A row whose column 6 value
                        ' is empty or not 8 characters, or a key with no match in listFirem, uses it.
                        dtbs = ""
                        If dataRedukc(6, radek) <> "" AndAlso dataRedukc(6, radek).length = 8 Then
                            dtbs = GetDatabaze(dataRedukc(6, radek), listFirem)
                        End If

                        If dtbs = "" Then dtbs = dtb

                    End If

                    ' An empty path ends the whole run after the message. Rows already processed
                    ' stay written, and e.Result stays Nothing, which RunWorkerCompleted treats as
                    ' not true, so no success message appears.
                    cestaMdb = obsluha.PathMDB(pFolder, dtbs)
                    If cestaMdb = "" Then
                        MessageBox.Show("Nenalezen soubor s daty (ani v alternativní cestě ProgramData)", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If


                    Dim conStr As String = "Provider=microsoft.Jet.oledb.4.0;Data Source=" & cestaMdb
                    ' Runs again for every row, before that row's lookup, against the database
                    ' chosen for it.
                    NulujPozn2(True, conStr)
                    connection = New OleDbConnection(conStr)
                    connection.Open()
                    Dim cmd As New OleDbCommand
                    cmd.Connection = connection

                    ' A second connection carries the SELECT reader while the first one runs the
                    ' UPDATE.
                    connection0 = New OleDbConnection(conStr)
                    connection0.Open()
                    Dim cmd0 As New OleDbCommand
                    cmd0.Connection = connection0

                    Dim tabulka As String = "DM"
                    ' "majetek" in column 1, in any letter case, selects table IM; any other value
                    ' selects DM.
                    If dataRedukc(1, radek).ToLower() = "majetek" Then tabulka = "IM"

                    ' OLE DB binds "?" parameters by position, so the order of the AddWithValue
                    ' calls matters and the names are only labels.
                    cmd0.CommandText = "SELECT [Pozn2] FROM [" & tabulka & "] WHERE [Cislo] = ?"
                    cmd0.Parameters.AddWithValue("@Cislo", dataRedukc(2, radek).ToString)
                    Dim reader1 As IDataReader = cmd0.ExecuteReader()

                    ' Only the first row with this Cislo is read, but the UPDATE below writes to
                    ' every row with that Cislo.
                    If reader1.Read() Then
                        Dim poznamka As String
                        If Not reader1.IsDBNull(0) Then
                            poznamka = CType(reader1.Item("Pozn2"), String)
                        Else
                            poznamka = ""
                        End If

                        Dim nalezenaNum As Double = 0
                        ' The Float style with the invariant culture reads "0.5" as 0.5; text that
                        ' fails to parse leaves nalezenaNum at 0.
                        Double.TryParse(poznamka, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, nalezenaNum)
                        Dim nahrazovanaNum As Double = 0
                        Double.TryParse(dataRedukc(3, radek), nahrazovanaNum)

                        ' Adds the counted value to the number already in Pozn2. Example: Pozn2
                        ' "4" and a count of "3" write "7", Pozn2 "0.5" and a count of "1,5" write
                        ' "2". Pozn2 is read with ".", as it is written, and the count in the
                        ' current culture, as DejSumPole writes it. When Pozn2 is 0, empty or not a
                        ' number, the counted text is written as it is, with "," turned into ".".
                        If nalezenaNum > 0 Then
                            nahrazovanaNum = nalezenaNum + nahrazovanaNum
                            dataRedukc(3, radek) = nahrazovanaNum.ToString
                        End If

                        cmd.CommandText = "UPDATE [" & tabulka & "] Set [Pozn2] = ? WHERE [Cislo] = ?"
                        ' The value for Pozn2 is added before Cislo, matching the order of the "?"
                        ' marks.
                        cmd.Parameters.AddWithValue("@Pozn2", Replace(dataRedukc(3, radek).ToString.Trim, ",", "."))
                        cmd.Parameters.AddWithValue("@Cislo", dataRedukc(2, radek).ToString)
                        cmd.ExecuteNonQuery()
                    Else
                        ' An unmatched row is logged as all its columns, each followed by ";", one
                        ' line per row.
                        For i As Integer = 0 To slCnt
                            tw.Write(dataRedukc(i, radek) & ";")
                        Next
                        tw.Write(vbNewLine)
                    End If
                    ' The reader is closed before the connections, and both connections are
                    ' reopened for the next row.
                    reader1.Close()

                    connection0.Close()
                    connection.Close()

                Next
                e.Result = True
                tw.Close()
            Catch ex As Exception
                ' An exception ends the loop. Updates already run stay in the database, since no
                ' transaction wraps them.
                MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Result = False
            Finally
                ' Also on an error or an early exit: the log keeps its lines and is released, and
                ' closing a connection closes its reader.
                If tw IsNot Nothing Then tw.Close()
                If connection IsNot Nothing Then connection.Close()
                If connection0 IsNot Nothing Then connection0.Close()
            End Try
        Else
            Dim tw As StreamWriter = Nothing, connection As SqlConnection = Nothing, connection0 As SqlConnection = Nothing
            Try
                tw = New StreamWriter(cestaLog)

                For radek As Integer = 0 To radekCnt

                    Dim conStr As String = ""

                    If dataRedukc.getlength(0) > 6 Then
                        Dim dtb As String = e.Argument(3)

                        dtbs = ""
                        If dataRedukc(6, radek) <> "" AndAlso dataRedukc(6, radek).length = 8 Then
                            dtbs = GetDatabaze(dataRedukc(6, radek), listFirem)
                        End If

                        If dtbs = "" Then dtbs = dtb

                    End If

                    ' NotMicrosoftPass False means Windows sign-in; True signs in with the admin
                    ' name and password from arguments 10 and 11.
                    If NotMicrosoftPass = False Then
                        conStr = "Server=" & ServerName & ";Initial Catalog=" & dtbs & ";Trusted_Connection=yes;"
                    Else
                        conStr = "Server=" & ServerName & ";Initial Catalog=" & dtbs & ";User ID=" & jmenoAdmin & ";Password=" & hesloAdmin & "; Trusted_Connection=false;"
                    End If

                    NulujPozn2(False, conStr)
                    connection = New SqlConnection(conStr)
                    Dim cmd As New SqlCommand
                    ' Today's local date as yyyy-MM-dd, built for each row; it is only written
                    ' when a date column is configured.
                    Dim datum As String = DateTime.Now.Year & "-" & DateTime.Now.Month.ToString("D2") & "-" & DateTime.Now.Day.ToString("D2")

                    connection.Open()
                    cmd.Connection = connection

                    connection0 = New SqlConnection(conStr)
                    Dim cmd0 As New SqlCommand
                    connection0.Open()
                    cmd0.Connection = connection0

                    Dim tabulka As String = "DM"
                    If dataRedukc(1, radek).ToLower() = "majetek" Then tabulka = "IM"

                    ' SqlClient binds by name, so here the @ names must match the parameters
                    ' added.
                    cmd0.CommandText = "SELECT [Pozn2] FROM [" & tabulka & "] WHERE [Cislo] = @Cislo"
                    cmd0.Parameters.AddWithValue("@Cislo", dataRedukc(2, radek).ToString)
                    Dim reader As IDataReader = cmd0.ExecuteReader()

                    If reader.Read() Then

                        Dim poznamka As String
                        If Not reader.IsDBNull(0) Then
                            poznamka = CType(reader.Item("Pozn2"), String)
                        Else
                            poznamka = ""
                        End If

                        Dim nalezenaNum As Double = 0
                        Double.TryParse(poznamka, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, nalezenaNum)
                        Dim nahrazovanaNum As Double = 0
                        Double.TryParse(dataRedukc(3, radek), nahrazovanaNum)

                        If nalezenaNum > 0 Then
                            nahrazovanaNum = nalezenaNum + nahrazovanaNum
                            dataRedukc(3, radek) = nahrazovanaNum.ToString
                        End If

                        Dim vetaUpd = ""
                        ' Computed from column 5 for every found row, but only used for the device
                        ' column below when it is not empty.
                        Dim pom As String = New ZALNOVIA.FileWork().DejIdentifikaci(dataRedukc(5, radek), "#"c)

                        ' Pozn2 is always set. With pouzitVolParam on, the columns named by
                        ' polDatum and polZarizeni are added when those names are non-empty.
                        ' Example: polDatum "Datum" and an empty polZarizeni give "UPDATE [IM] Set
                        ' [Pozn2] = @Pozn2, [Datum] = @Datum WHERE [Cislo] = @Cislo". Column names
                        ' go into the text; values go in as parameters.
                        vetaUpd = "UPDATE [" & tabulka & "] Set [Pozn2] = @Pozn2"
                        cmd.Parameters.AddWithValue("@Pozn2", Replace(dataRedukc(3, radek).ToString.Trim, ",", "."))
                        If pouzitVolParam Then
                            If polDatum <> "" Then
                                vetaUpd = vetaUpd & ", [" & polDatum & "] = @Datum"
                                cmd.Parameters.AddWithValue("@Datum", datum)
                            End If

                            If polZarizeni <> "" Then

                                If pom <> "" Then
                                    vetaUpd = vetaUpd & ", [" & polZarizeni & "] = @Ident"
                                    cmd.Parameters.AddWithValue("@Ident", pom)
                                End If
                            End If
                        End If
                        vetaUpd = vetaUpd & " WHERE [Cislo] = @Cislo"
                        cmd.Parameters.AddWithValue("@Cislo", dataRedukc(2, radek).ToString)

                        cmd.CommandText = vetaUpd
                        cmd.ExecuteNonQuery()
                    Else
                        For i As Integer = 0 To slCnt
                            tw.Write(dataRedukc(i, radek) & ";")
                        Next
                        tw.Write(vbNewLine)
                    End If
                    reader.Close()

                    connection0.Close()
                    connection.Close()
                Next

                e.Result = True
                tw.Close()
                ' The log is read back after it is closed; any content means at least one row had
                ' no match. Only this SQL Server branch shows that message.
                Dim fi As New FileInfo(cestaLog)
                If fi.Length > 0 Then
                    MessageBox.Show("Minimálně jedna položka nenalezena v SW Pohoda." & vbNewLine & "Seznam naleznete v adresáři programu ScanMajetek podaresář data soubor log.txt", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Result = False
            Finally
                ' Also on an error or an early exit: the log keeps its lines and is released, and
                ' closing a connection closes its reader.
                If tw IsNot Nothing Then tw.Close()
                If connection IsNot Nothing Then connection.Close()
                If connection0 IsNot Nothing Then connection0.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Always runs after DoWork ends, whether it succeeded, failed, or left early.
    ''' </summary>
    Private Sub BGW1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        Dim Main As Hlavni = My.Forms.Hlavni

        progress.Close()
        Main.Enabled = True
        ' The grid is emptied and the export button disabled, so the same data cannot be sent
        ' twice.
        Main.GVData.Rows.Clear()
        Main.BExpData.Enabled = False

        ' The grid has already been cleared whatever the result. A failure outside DoWork's Try
        ' blocks is reported as they report theirs. On success, when newFile is set, BNaslouchat
        ' is clicked instead of showing the message.
        If e.Error IsNot Nothing Then
            MessageBox.Show("Nahlášena chyba: " & e.Error.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf e.Result Then
            If Main.newFile Then
                Main.BNaslouchat.PerformClick()
            Else
                MessageBox.Show("Odeslání dokončeno.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If
        ' Brings the main form back to the front after the progress window and any message box.
        Main.Activate()
        Main = Nothing
    End Sub


    ''' <summary>
    ''' Collects the grid and settings for BGW1 and returns at once; the work and the clean-up
    ''' happen in the two handlers above. Calling it again while BGW1 is still running makes
    ''' RunWorkerAsync throw.
    ''' </summary>
    Public Sub OdesliData()
        progress.ShowIn(ProgressBarStyle.Marquee, "Úprava majetku", "Úprava dat majetku dle načetných dat.", "", "")

        Dim gv As DataGridView
        gv = My.Forms.Hlavni.GVData

        ' Dimensioned (column, row) to match DejSumPole, which grows only the row dimension.
        Dim data(gv.Columns.Count - 1, gv.Rows.Count - 1) As String

        For r As Integer = 0 To gv.Rows.Count - 1
            For c As Integer = 0 To gv.Columns.Count - 1
                ' Cell values are converted to String; an empty cell stays Nothing, which
                ' DejSumPole drops when it is in column 2 of a row after the first.
                data(c, r) = gv.Rows(r).Cells(c).Value
            Next
        Next

        ' Seventeen slots, indexes 0 to 16. Each index must match the one that DoWork reads.
        Dim prm(16) As Object

        Dim main As Hlavni = My.Forms.Hlavni
        ' The form stays disabled until RunWorkerCompleted enables it again, so the grid and
        ' settings cannot change during the run.
        main.Enabled = False
        prm(0) = data
        prm(1) = main.PathPohoda
        prm(2) = main.IcZak
        prm(3) = main.Database
        prm(4) = main.NameUziv
        prm(5) = main.PassUziv
        ' The last row and column indexes, not counts, as DejSumPole and the log loop expect.
        prm(6) = gv.Rows.Count - 1
        prm(7) = gv.Columns.Count - 1
        prm(8) = main.NotMicrosoftPass
        prm(9) = main.ServerName
        prm(10) = main.NameAdmin
        prm(11) = main.PassAdmin
        prm(12) = main.ChBVolParam.Checked
        prm(13) = main.TBVolParam1.Text
        prm(14) = main.TBVolParam2.Text
        prm(15) = main.MultiLicence
        prm(16) = main.fileNameFirmy

        main = Nothing

        BGW1.RunWorkerAsync(prm)

    End Sub

End Class
