' Exports fixed-asset data from one or more company databases into semicolon-separated CSV files
' in the data folder under the current directory. NactiMajetek runs on the UI thread. It checks
' the settings, shows a marquee progress window, copies the main form's grid, packs the settings
' into an argument array and starts BGW1. BGW1_DoWork reads that array by fixed index. For each
' company entry it queries tables IM and DM, either from an Access .mdb file over OLE DB or from
' SQL Server, and writes dm.csv and dhm.csv for that company. BGW1_RunWorkerCompleted then closes
' the shared progress window and reactivates the main form.
Imports System.IO
Public Class LoadMajetek

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach DoWork and RunWorkerCompleted; one
    ''' worker instance serves each call to NactiMajetek on this object.
    ''' </summary>
    Private WithEvents BGW1 As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Shown by NactiMajetek before the worker starts and closed in BGW1_RunWorkerCompleted, so
    ''' both must use this same instance.
    ''' </summary>
    Dim progress As New ZALNOVIA.Progress
    ''' <summary>
    ''' Builds the output path from the current working directory, not the executable folder. With
    ''' dbEmpty False, icZak "123" and fName "dm.csv" the result is &lt;current
    ''' dir&gt;\data\123_dm.csv; with dbEmpty True the prefix is dropped, giving &lt;current
    ''' dir&gt;\data\dm.csv.
    ''' </summary>
    Private Function Dej_fileName(dbEmpty As Boolean, icZak As String, fName As String) As String
        Dim fileN As String = Directory.GetCurrentDirectory() & "\data\"
        If dbEmpty = False Then
            fileN &= icZak & "_"
        End If
        fileN &= fName
        Return fileN
    End Function
    Private Sub BGW1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
        ' The indexes must match the Args array built in NactiMajetek, where 0 is the grid copy, 1
        ' the Pohoda path, 2 the company ID and 15 the company list; reordering one side alone
        ' shifts every value.
        Dim PathPohoda As String = e.Argument(1)
        Dim IcZak As String = e.Argument(2)
        Dim Database As String = e.Argument(3)
        Dim NameUziv As String = e.Argument(4)
        Dim PassUziv As String = e.Argument(5)
        'item(6) a item(7) se zde nevyužívají
        Dim NotMicrosoftPass As Boolean = e.Argument(8)
        Dim ServerName As String = e.Argument(9)
        Dim NameAdmin As String = e.Argument(10)
        Dim PassAdmin As String = e.Argument(11)
        Dim ChBVolParam As Boolean = e.Argument(12)
        Dim TBVolParam1 As String = e.Argument(13)
        Dim TBVolParam2 As String = e.Argument(14)
        Dim databazeFirmy As List(Of String) = e.Argument(15)

        ' With an empty company list, only the company from the settings is processed, and dbEmpty
        ' keeps its file names unprefixed. The entry is added to the caller's own list object,
        ' because a List is passed as a reference.
        Dim dbEmpty As Boolean = False
        If databazeFirmy.Count = 0 Then
            dbEmpty = True
            databazeFirmy.Add(IcZak & ";" & Database)
        End If

        ' Each entry has the form "ID;database". For "123;Data.mdb", IcZak becomes "123" and
        ' Database becomes "Data.mdb"; an entry without a second field keeps the Database of the
        ' previous entry or the one from the settings.
        For i = 0 To databazeFirmy.Count - 1
            Dim field As String() = databazeFirmy.Item(i).Split(";")
            If field.Length > 0 Then
                IcZak = field(0)
            End If
            If field.Length > 1 Then
                Database = field(1)
            End If

            ' A database name containing ".mdb" in any letter case is read as an Access file over
            ' OLE DB; any other name is used as a SQL Server catalog.
            If Database.ToLower.Contains(".mdb") Then
                ' Set to Nothing before Try so that Finally can tell whether they were created.
                Dim conn As System.Data.OleDb.OleDbConnection = Nothing, objWriter As System.IO.StreamWriter = Nothing
                Try
                    Dim bn As New ObsluhaNastaveni
                    ' An empty string means the file was found neither at the given path nor at
                    ' the alternative one; the loop then ends, and later entries are not exported.
                    Dim PathMDB As String = bn.PathMDB(PathPohoda, Database)
                    If PathMDB = "" Then
                        System.Windows.Forms.MessageBox.Show("Nenalezen soubor s daty (ani v alternativní cestě ProgramData)", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit For
                    End If
                    Dim conStr As String = "Provider=microsoft.Jet.oledb.4.0;Data Source=" & PathMDB
                    conn = New System.Data.OleDb.OleDbConnection(conStr)
                    conn.Open()

                    Dim dtReader As System.Data.OleDb.OleDbDataReader
                    Dim sqlQuery As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand
                    sqlQuery.Connection = conn
                    ' Rows of table IM go to dm.csv and rows of table DM go to dhm.csv, in both
                    ' database branches.
                    sqlQuery.CommandText = "SELECT [ID], [Cislo], [SText], [DatZar], [Kc], [KcZust] FROM [IM]"
                    dtReader = sqlQuery.ExecuteReader()

                    Dim filename As String = Dej_fileName(dbEmpty, IcZak, "dm.csv")
                    ' Any earlier export for the same company is removed first, so the file holds
                    ' only this run's rows.
                    If File.Exists(filename) Then
                        File.Delete(filename)
                    End If
                    objWriter = New System.IO.StreamWriter(filename, False, System.Text.Encoding.GetEncoding("UTF-8"))
                    objWriter.WriteLine("ID;Číslo;Název;Datum Zařazení;Cena;Zůstatek")
                    ' Each null column becomes an empty field; other values are converted to text
                    ' and joined with ';' in the header's order.
                    While (dtReader.Read())
                        Dim ID As String = ""
                        If dtReader.IsDBNull(0) = False Then ID = dtReader("ID")
                        Dim cislo As String = ""
                        If dtReader.IsDBNull(1) = False Then cislo = dtReader("Cislo")
                        Dim nazev As String = ""
                        If dtReader.IsDBNull(2) = False Then nazev = dtReader("SText")
                        Dim dtpZar As String = ""
                        If dtReader.IsDBNull(3) = False Then dtpZar = dtReader("DatZar")
                        Dim celkemCena As String = ""
                        If dtReader.IsDBNull(4) = False Then celkemCena = dtReader("Kc")
                        Dim zustatek As String = ""
                        If dtReader.IsDBNull(5) = False Then zustatek = dtReader("KcZust")

                        objWriter.WriteLine(ID & ";" & cislo & ";" & nazev & ";" & dtpZar & ";" & celkemCena & ";" & zustatek)
                    End While
                    objWriter.Close()
                    ' The first reader is closed before the same command and connection run the DM
                    ' query.
                    dtReader.Close()

                    sqlQuery.CommandText = "SELECT [ID], [Cislo], [SText], [Datum], [Kc], [KcJedn], [Pocet], [RelTpDM] FROM [DM]"
                    dtReader = sqlQuery.ExecuteReader()

                    filename = Dej_fileName(dbEmpty, IcZak, "dhm.csv")
                    If File.Exists(filename) Then
                        File.Delete(filename)
                    End If
                    objWriter = New System.IO.StreamWriter(filename, False, System.Text.Encoding.GetEncoding("UTF-8"))
                    objWriter.WriteLine("ID;Číslo;Název;Datum;Jednotková cena;Počet;Cena celkem;Typ")
                    ' Columns are read in the order Kc, KcJedn, Pocet but written as unit price,
                    ' count, total, which follows the header above rather than the SELECT order.
                    While (dtReader.Read())
                        Dim ID As String = ""
                        If dtReader.IsDBNull(0) = False Then ID = dtReader("ID")
                        Dim cislo As String = ""
                        If dtReader.IsDBNull(1) = False Then cislo = dtReader("Cislo")
                        Dim nazev As String = ""
                        If dtReader.IsDBNull(2) = False Then nazev = dtReader("SText")
                        Dim datum As String = ""
                        If dtReader.IsDBNull(3) = False Then datum = dtReader("Datum")
                        Dim celkemCena As String = ""
                        If dtReader.IsDBNull(4) = False Then celkemCena = dtReader("Kc")
                        Dim jednotkovaCena As String = ""
                        If dtReader.IsDBNull(5) = False Then jednotkovaCena = dtReader("KcJedn")
                        Dim pocet As String = ""
                        If dtReader.IsDBNull(6) = False Then pocet = dtReader("Pocet")
                        Dim typMaj As String = ""
                        If dtReader.IsDBNull(7) = False Then typMaj = dtReader("RelTpDM")
                        ' RelTpDM values "4" and "5" are written as Hmotný and Nehmotný; any other
                        ' value, or an empty one from a null, is written unchanged.
                        If typMaj = "4" Then typMaj = "Hmotný"
                        If typMaj = "5" Then typMaj = "Nehmotný"

                        objWriter.WriteLine(ID & ";" & cislo & ";" & nazev & ";" & datum & ";" & jednotkovaCena & ";" & pocet & ";" & celkemCena & ";" & typMaj)
                    End While
                    objWriter.Close()

                    conn.Close()
                    ' True is set only after both files are written and the connection is closed;
                    ' any exception goes to Catch, which sets False.
                    e.Result = True
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Result = False
                Finally
                    ' Also after an error: the file is released and the connection closed.
                    If objWriter IsNot Nothing Then objWriter.Close()
                    If conn IsNot Nothing Then conn.Close()
                End Try

            Else
                Dim conStr As String
                ' When NotMicrosoftPass is False, Windows integrated authentication is used; when
                ' it is True, the admin name and password from the settings are used to log in.
                If NotMicrosoftPass = False Then
                    conStr = "Server=" & ServerName & ";" & "Initial Catalog=" & Database & ";" & "Trusted_Connection=yes;"
                Else
                    conStr = "Server=" & ServerName & ";" & "Initial Catalog=" & Database & ";" & "User ID=" & NameAdmin & ";" & "Password=" & PassAdmin & "; Trusted_Connection=false;"
                End If
                Dim Conn As SqlClient.SqlConnection = Nothing, objWriter As System.IO.StreamWriter = Nothing
                Try
                    Conn = New SqlClient.SqlConnection(conStr)
                    Dim sC As New SqlClient.SqlCommand
                    Conn.Open()
                    sC.Connection = Conn

                    Dim dtReader As SqlClient.SqlDataReader
                    ' Same queries and CSV layout as the .mdb branch, only through SqlClient.
                    sC.CommandText = "SELECT [ID], [Cislo], [SText], [DatZar], [Kc], [KcZust] FROM [IM]"
                    dtReader = sC.ExecuteReader()

                    Dim filename As String = Dej_fileName(dbEmpty, IcZak, "dm.csv")
                    If File.Exists(filename) Then
                        File.Delete(filename)
                    End If
                    objWriter = New System.IO.StreamWriter(filename, False, System.Text.Encoding.GetEncoding("UTF-8"))
                    objWriter.WriteLine("ID;Číslo;Název;Datum Zařazení;Cena;Zůstatek")
                    While (dtReader.Read())
                        Dim ID As String = ""
                        If dtReader.IsDBNull(0) = False Then ID = dtReader("ID")
                        Dim cislo As String = ""
                        If dtReader.IsDBNull(1) = False Then cislo = dtReader("Cislo")
                        Dim nazev As String = ""
                        If dtReader.IsDBNull(2) = False Then nazev = dtReader("SText")
                        Dim dtpZar As String = ""
                        If dtReader.IsDBNull(3) = False Then dtpZar = dtReader("DatZar")
                        Dim celkemCena As String = ""
                        If dtReader.IsDBNull(4) = False Then celkemCena = dtReader("Kc")
                        Dim zustatek As String = ""
                        If dtReader.IsDBNull(5) = False Then zustatek = dtReader("KcZust")

                        objWriter.WriteLine(ID & ";" & cislo & ";" & nazev & ";" & dtpZar & ";" & celkemCena & ";" & zustatek)
                    End While
                    objWriter.Close()
                    dtReader.Close()

                    sC.CommandText = "SELECT [ID], [Cislo], [SText], [Datum], [Kc], [KcJedn], [Pocet], [RelTpDM] FROM [DM]"
                    dtReader = sC.ExecuteReader()

                    filename = Dej_fileName(dbEmpty, IcZak, "dhm.csv")
                    If File.Exists(filename) Then
                        File.Delete(filename)
                    End If
                    objWriter = New System.IO.StreamWriter(filename, False, System.Text.Encoding.GetEncoding("UTF-8"))
                    objWriter.WriteLine("ID;Číslo;Název;Datum;Jednotková cena;Počet;Cena celkem;Typ")
                    While (dtReader.Read())
                        Dim ID As String = ""
                        If dtReader.IsDBNull(0) = False Then ID = dtReader("ID")
                        Dim cislo As String = ""
                        If dtReader.IsDBNull(1) = False Then cislo = dtReader("Cislo")
                        Dim nazev As String = ""
                        If dtReader.IsDBNull(2) = False Then nazev = dtReader("SText")
                        Dim datum As String = ""
                        If dtReader.IsDBNull(3) = False Then datum = dtReader("Datum")
                        Dim celkemCena As String = ""
                        If dtReader.IsDBNull(4) = False Then celkemCena = dtReader("Kc")
                        Dim jednotkovaCena As String = ""
                        If dtReader.IsDBNull(5) = False Then jednotkovaCena = dtReader("KcJedn")
                        Dim pocet As String = ""
                        If dtReader.IsDBNull(6) = False Then pocet = dtReader("Pocet")
                        Dim typMaj As String = ""
                        If dtReader.IsDBNull(7) = False Then typMaj = dtReader("RelTpDM")
                        If typMaj = "4" Then typMaj = "Hmotný"
                        If typMaj = "5" Then typMaj = "Nehmotný"

                        objWriter.WriteLine(ID & ";" & cislo & ";" & nazev & ";" & datum & ";" & jednotkovaCena & ";" & pocet & ";" & celkemCena & ";" & typMaj)
                    End While
                    objWriter.Close()

                    Conn.Close()
                    e.Result = True
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Result = False
                Finally
                    ' Also after an error: the file is released and the connection closed.
                    If objWriter IsNot Nothing Then objWriter.Close()
                    If conn IsNot Nothing Then conn.Close()
                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs back on the UI thread after DoWork. If Result was never set, as when the loop exits on
    ''' a missing file, Nothing converts to False, so only the info box is skipped while the
    ''' progress window still closes.
    ''' </summary>
    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        With Hlavni
            progress.Close()
            If (e.Result) Then
                System.Windows.Forms.MessageBox.Show("Načtení dokončeno.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Brings the main form back to the front once the progress window is gone.
            .Activate()
        End With
    End Sub
    ''' <summary>
    ''' Does nothing unless Kontr_nastaveni reports valid settings. Otherwise it returns right after
    ''' starting the worker, and the result is handled in BGW1_RunWorkerCompleted.
    ''' </summary>
    Public Sub NactiMajetek(databazeFirmy As List(Of String))
        Dim bon As New ObsluhaNastaveni
        If bon.Kontr_nastaveni = True Then
            progress.ShowIn(ProgressBarStyle.Marquee, "Načtení majetku", "Načtení dat majetku a drobného majetku.", "", "")
            Dim gvD As DataGridView = Hlavni.GVData
            ' The grid is copied on the UI thread into data(column, row), so the worker only gets
            ' plain data.
            Dim data(gvD.Columns.Count - 1, gvD.Rows.Count - 1) As String
            For i = 0 To gvD.Rows.Count - 1
                For j = 0 To gvD.Columns.Count - 1
                    data(j, i) = gvD.Rows.Item(i).Cells(j).Value
                Next
            Next
            With Hlavni
                ' The element order is the contract that BGW1_DoWork reads by index; elements 6
                ' and 7 are the last row and column indexes of the grid, not counts.
                Dim Args() As Object = {data, .PathPohoda, .IcZak, .Database, .NameUziv, .PassUziv, gvD.Rows.Count - 1, gvD.Columns.Count - 1, .NotMicrosoftPass, .ServerName, .NameAdmin, .PassAdmin, .ChBVolParam.Checked, .TBVolParam1.Text, .TBVolParam2.Text, databazeFirmy}
                ' The worker must not be busy: RunWorkerAsync raises InvalidOperationException
                ' while a previous run is still active.
                BGW1.RunWorkerAsync(Args)
            End With

        End If
    End Sub
End Class
