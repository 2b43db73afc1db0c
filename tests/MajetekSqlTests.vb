Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets

''' <summary>Starts the SQL Server stand-in (stubs/SqlServer) on a free port for the tests of this file.</summary>
Public Class SqlStandIn
    Implements IDisposable
    ''' <summary>
    ''' Chosen once in the constructor; Pripojeni and the tests build connection strings from it.
    ''' </summary>
    Public ReadOnly Port As Integer
    Private ReadOnly proces As Process

    Sub New()
        ' Binding to port 0 lets the system pick a free port, which is read and released so the
        ' server process can take it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' The path is resolved from the test build output: four folders up, then into the stubs
        ' project's output.
        Dim exe = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
                                                "..", "..", "..", "..", "stubs", "SqlServer", "bin", "Debug", "net48", "SqlServerStub.exe"))
        ' Runs under mono with the port and a new folder from Ui.NovaSlozka as arguments. Output
        ' is redirected so that startup can be detected.
        proces = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & Port & " """ & Ui.NovaSlozka() & """") With {
                               .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        ' ReadLine blocks until the first output line or end of output. Without "listening",
        ' construction fails with whatever the process wrote to stderr.
        Dim radek = proces.StandardOutput.ReadLine()
        If radek Is Nothing OrElse Not radek.Contains("listening") Then Throw New Exception("stand-in did not start: " & proces.StandardError.ReadToEnd())
    End Sub

    Public Function Pripojeni(katalog As String) As String
        ' Pooling=false gives each SqlConnection its own physical connection, so closing one lets
        ' go of the catalog at once.
        Return "Server=127.0.0.1," & Port & ";Initial Catalog=" & katalog & ";User ID=sa;Password=x;Pooling=false"
    End Function

    ''' <summary>Runs SQL on the catalog; returns the first column of the first row.</summary>
    Public Function Sql(katalog As String, prikaz As String) As Object
        ' Using closes the connection before returning. ExecuteScalar returns Nothing when there
        ' are no rows and DBNull for a NULL cell.
        Using c As New SqlConnection(Pripojeni(katalog)), cmd As New SqlCommand(prikaz, c)
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A new catalog with two IM and two DM records (Pozn2 of M001 = 3).</summary>
    Public Function Katalog() As String
        ' Each call makes a distinct name of "K" plus eight hex digits, so tests sharing this
        ' server never see each other's rows. No CREATE DATABASE is sent; the INSERTs are the
        ' catalog's first use.
        Dim k = "K" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Pozn2 holds the counted quantity as text, and only M001 starts with a value. RelTpDM 4
        ' and 5 are what the export later shows as Hmotný and Nehmotný.
        Sql(k, "INSERT INTO IM (ID, Cislo, SText, DatZar, Kc, KcZust, Pozn2) VALUES (1,'M001',N'Židle','2020-01-15',1500,1000,'3'), (2,'M002',N'Stůl','2021-02-01',800,700,NULL);" &
               "INSERT INTO DM (ID, Cislo, SText, Datum, Kc, KcJedn, Pocet, RelTpDM, Pozn2) VALUES (1,'D001',N'Lampa','2020-03-01',200,100,2,4,NULL), (2,'D002',N'Licence','2020-04-01',50,50,1,5,NULL)")
        Return k
    End Function

    ''' <summary>Writes nastav.txt and nastav.ini as the settings dialog does, and data\firmy.txt.</summary>
    Public Sub Nastav(slozka As String, katalog As String, Optional server As String = Nothing, Optional firmy As String() = Nothing)
        Dim z As New ZALNOVIA.ZpracNast
        ' The server defaults to this fixture's port. Passing "" leaves it empty for the test that
        ' expects only a message.
        z.SaveNast({slozka, If(server, "127.0.0.1," & Port), katalog, "sa", "uziv", "True", "False"})
        ' The last value turns the company list on only when firmy is given.
        z.SaveIni({"12345678", "x", "", "True", Date.Today.AddYears(1).ToString(), "False", "False", "False", "1", "", (firmy IsNot Nothing).ToString()})
        If firmy IsNot Nothing Then
            Directory.CreateDirectory(Path.Combine(slozka, "data"))
            File.WriteAllLines(Path.Combine(slozka, "data", "firmy.txt"), firmy)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pools are cleared first, then the process is killed. This runs once, after all tests of
        ' the class that share the fixture.
        SqlConnection.ClearAllPools()
        proces.Kill()
    End Sub
End Class

Public Class MajetekSqlTests
    Implements IClassFixture(Of SqlStandIn)
    Private ReadOnly s As SqlStandIn

    Sub New(s As SqlStandIn)
        Me.s = s
    End Sub

    Private Shared Function Hlavni() As ScanMajetek.Hlavni
        ' The default Hlavni instance; each Ui.Spust body closes or leaves it, and a closed one is
        ' replaced on the next access.
        Dim okno = ScanMajetek.My.MyProject.Forms.Hlavni
        okno.Show()
        Return okno
    End Function

    Private Shared Sub CekejNa(text As String)
        Try
            ' Waits, with 10 as the limit given to Cekej, until some message contains text. On
            ' timeout, the exception lists every message so far, which shows what went wrong
            ' instead.
            Ui.Cekej(Function() Ui.Zpravy.Any(Function(z) z.Contains(text)), 10)
        Catch ex As TimeoutException
            Throw New Exception(String.Join(" | ", Ui.Zpravy))
        End Try
    End Sub

    <Fact>
    Public Sub NacteniMajetku_ZapiseDmADhmProKazdouFirmu()
        Dim a = s.Katalog(), b = s.Katalog()
        ' Catalog b loses M002, so its dm file has one line fewer than a's: header plus M001 gives
        ' 2 lines against 3.
        s.Sql(b, "DELETE FROM IM WHERE Cislo = 'M002'")
        Ui.Spust(Sub(slozka)
                     ' Each company's number names its csv files, such as 11111111_dm.csv and
                     ' 22222222_dhm.csv.
                     s.Nastav(slozka, a, firmy:={"11111111;Firma A;" & a, "22222222;Firma B;" & b})
                     Hlavni().BZasPoh.PerformClick()
                     CekejNa("Načtení dokončeno.")
                     Dim dm = File.ReadAllLines(Path.Combine(slozka, "data", "11111111_dm.csv"))
                     Assert.Equal("ID;Číslo;Název;Datum Zařazení;Cena;Zůstatek", dm(0))
                     Assert.StartsWith("1;M001;Židle;", dm(1))
                     Assert.Equal(3, dm.Length)
                     Assert.Equal(2, File.ReadAllLines(Path.Combine(slozka, "data", "22222222_dm.csv")).Length)
                     Dim dhm = File.ReadAllLines(Path.Combine(slozka, "data", "22222222_dhm.csv"))
                     Assert.StartsWith("1;D001;Lampa;", dhm(1))
                     ' The last field of each dhm line is the kind derived from RelTpDM.
                     Assert.EndsWith(";Hmotný", dhm(1))
                     Assert.EndsWith(";Nehmotný", dhm(2))
                 End Sub)
    End Sub

    <Fact>
    Public Sub NacteniMajetku_BezNastaveniServeruJenHlasi()
        Dim a = s.Katalog()
        Ui.Spust(Sub(slozka)
                     ' With the server name empty, the load only reports a message that names the
                     ' missing setting and writes no csv.
                     s.Nastav(slozka, a, server:="")
                     Hlavni().BZasPoh.PerformClick()
                     Assert.Contains("Jméno SQL Serveru", Ui.Zpravy.Single())
                     Assert.False(File.Exists(Path.Combine(slozka, "data", "dm.csv")))
                 End Sub)
    End Sub

    ''' <summary>Fills the grid as a loaded scan file fills it and clicks the send button.</summary>
    Private Shared Sub Odesli(okno As ScanMajetek.Hlavni, ParamArray radky As String()())
        ' Rows use the layout of a loaded scan: index, kind ("majetek" goes to IM, "drobny" to
        ' DM), item number, count, name, source file and an optional company.
        For Each r In radky
            okno.GVData.Rows.Add(r)
        Next
        okno.BExpData.Enabled = True
        okno.BExpData.PerformClick()
        ' The send is over once the form is enabled again and a message has appeared, which also
        ' covers a send that ends after the click returns.
        Ui.Cekej(Function() okno.Enabled AndAlso Ui.Zpravy.Count > 0)
    End Sub

    <Fact>
    Public Sub OdeslaniDat_PrictePoctyAVyplniVolitelneSloupce()
        Dim a = s.Katalog()
        For Each t In {"IM", "DM"}
            ' Adds the two columns that TBVolParam1 and TBVolParam2 name.
            s.Sql(a, "ALTER TABLE " & t & " ADD COLUMN Ident NVARCHAR(20); ALTER TABLE " & t & " ADD COLUMN Datum2 NVARCHAR(20)")
        Next
        Ui.Spust(Sub(slozka)
                     s.Nastav(slozka, a)
                     Dim okno = Hlavni()
                     okno.ChBVolParam.Checked = True
                     okno.TBVolParam1.Text = "Ident"
                     okno.TBVolParam2.Text = "Datum2"
                     ' M001 starts at "3" and D001 at NULL, so adding 2 and 4 gives 5 and 4.
                     Odesli(okno, {"1", "majetek", "M001", "2", "Židle", "20240101_#ctecka1.dat"},
                                  {"2", "drobny", "D001", "4", "Lampa", "20240101_#ctecka1.dat"})
                     Assert.Equal({"Info: Odeslání dokončeno."}, Ui.Zpravy)
                     ' The grid is emptied, so it can't be sent again.
                     Assert.False(okno.BExpData.Enabled)
                 End Sub)
        Assert.Equal("5", s.Sql(a, "SELECT Pozn2 FROM IM WHERE Cislo = 'M001'"))
        ' Optional column 1 gets the reader from the file name after '#', and column 2 gets
        ' today's date as yyyy-MM-dd.
        Assert.Equal("ctecka1", s.Sql(a, "SELECT Ident FROM IM WHERE Cislo = 'M001'"))
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd"), s.Sql(a, "SELECT Datum2 FROM IM WHERE Cislo = 'M001'"))
        Assert.Equal("4", s.Sql(a, "SELECT Pozn2 FROM DM WHERE Cislo = 'D001'"))
    End Sub

    <Fact>
    Public Sub OdeslaniDat_SloucitStejneCisloAZalogujeNezname()
        Dim a = s.Katalog()
        Ui.Spust(Sub(slozka)
                     s.Nastav(slozka, a)
                     ' M002 appears twice and adds up to 2 + 1 = 3 on a NULL start. X999 is not in
                     ' the catalog.
                     Odesli(Hlavni(), {"1", "majetek", "M002", "2", "Stůl", "s.dat"},
                                      {"2", "majetek", "X999", "1", "Nic", "s.dat"},
                                      {"3", "majetek", "M002", "1", "Stůl", "s.dat"})
                     Assert.Contains("Minimálně jedna položka nenalezena", Ui.Zpravy(0))
                     ' The unknown row goes to log.txt as its cells joined by ';', with a trailing
                     ' ';'.
                     Assert.Equal({"2;majetek;X999;1;Nic;s.dat;"}, File.ReadAllLines(Path.Combine(slozka, "data", "log.txt")))
                 End Sub)
        ' The known rows are still sent despite the unknown one.
        Assert.Equal("3", s.Sql(a, "SELECT Pozn2 FROM IM WHERE Cislo = 'M002'"))
    End Sub

    <Fact>
    Public Sub OdeslaniDat_RadekBezFirmyJdeDoVychoziDatabaze()
        Dim a = s.Katalog(), b = s.Katalog()
        Ui.Spust(Sub(slozka)
                     s.Nastav(slozka, a, firmy:={"22222222;Firma B;" & b})
                     ' The last row's company cell is left empty (Nothing).
                     Odesli(Hlavni(), {"1", "majetek", "M001", "2", "Židle", "s_$22222222.dat", "22222222"},
                                      {"2", "majetek", "M002", "1", "Stůl", "s.dat", ""},
                                      {"3", "drobny", "D001", "4", "Lampa", "s.dat"})
                     Assert.Equal({"Info: Odeslání dokončeno."}, Ui.Zpravy)
                 End Sub)
        ' In b, M001 becomes 3 + 2 = 5. In a, M001 keeps 3, M002 becomes 1 from NULL, and D001
        ' becomes 4.
        Assert.Equal("5", s.Sql(b, "SELECT Pozn2 FROM IM WHERE Cislo = 'M001'"))
        Assert.Equal("3", s.Sql(a, "SELECT Pozn2 FROM IM WHERE Cislo = 'M001'"))
        Assert.Equal("1", s.Sql(a, "SELECT Pozn2 FROM IM WHERE Cislo = 'M002'"))
        Assert.Equal("4", s.Sql(a, "SELECT Pozn2 FROM DM WHERE Cislo = 'D001'"))
    End Sub

    <Fact>
    Public Sub OdeslaniDat_PrictePocetSDesetinnouCarkou()
        Dim a = s.Katalog()
        s.Sql(a, "UPDATE DM SET Pozn2 = '0.5' WHERE Cislo = 'D001'")
        Ui.Spust(Sub(slozka)
                     s.Nastav(slozka, a)
                     ' The count "1,5" uses a decimal comma. M001 becomes 3 + 1,5 + 1 = 5.5,
                     ' stored with a dot, and D001 becomes 0.5 + 1 = 1.5.
                     Odesli(Hlavni(), {"1", "majetek", "M001", "1,5", "Židle", "s.dat"},
                                      {"2", "majetek", "M001", "1", "Židle", "s.dat"},
                                      {"3", "drobny", "D001", "1", "Lampa", "s.dat"})
                 End Sub)
        Assert.Equal("5.5", s.Sql(a, "SELECT Pozn2 FROM IM WHERE Cislo = 'M001'"))
        Assert.Equal("1.5", s.Sql(a, "SELECT Pozn2 FROM DM WHERE Cislo = 'D001'"))
    End Sub

    <Fact>
    Public Sub OdeslaniDat_ChybuHlasiAZapiseLog()
        Dim a = s.Katalog()
        Ui.Spust(Sub(slozka)
                     s.Nastav(slozka, a)
                     Dim okno = Hlavni()
                     ' A count that is no number fails while the rows are summed.
                     Odesli(okno, {"1", "majetek", "M001", "2", "Židle", "s.dat"}, {"2", "majetek", "M001", "x", "Židle", "s.dat"})
                     ' A single error message; no completion message follows.
                     Assert.StartsWith("Chyba: Nahlášena chyba:", Ui.Zpravy.Single())
                     ' An optional column that the table lacks fails the update after an unknown item.
                     Ui.Zpravy.Clear()
                     okno.ChBVolParam.Checked = True
                     okno.TBVolParam2.Text = "Neni"
                     Odesli(okno, {"1", "majetek", "X999", "1", "Nic", "s.dat"}, {"2", "majetek", "M001", "2", "Židle", "s.dat"})
                     Assert.StartsWith("Chyba: Nahlášena chyba:", Ui.Zpravy.Single())
                     ' X999 is logged before the failed update, so log.txt holds only that row.
                     Assert.Equal({"1;majetek;X999;1;Nic;s.dat;"}, File.ReadAllLines(Path.Combine(slozka, "data", "log.txt")))
                 End Sub)
    End Sub

    <Fact>
    Public Sub SmazaniPoznamek_AnoVyprazdniPozn2()
        Dim a = s.Katalog()
        s.Sql(a, "UPDATE DM SET Pozn2 = '7'")
        Ui.Spust(Sub(slozka)
                     s.Nastav(slozka, a)
                     Ui.Odpovedi.Enqueue(DialogResult.Yes)
                     Hlavni().BDelNote.PerformClick()
                     CekejNa("Interní poznámky smazány.")
                 End Sub)
        ' Yes clears Pozn2 in both tables, so the two counts of non-empty values add up to zero.
        Assert.Equal(0L, s.Sql(a, "SELECT COUNT(*) FROM IM WHERE Pozn2 <> ''") + s.Sql(a, "SELECT COUNT(*) FROM DM WHERE Pozn2 <> ''"))
    End Sub

    <Fact>
    Public Sub SmazaniPoznamek_NeNechaPozn2()
        Dim a = s.Katalog()
        Ui.Spust(Sub(slozka)
                     s.Nastav(slozka, a)
                     Ui.Odpovedi.Enqueue(DialogResult.No)
                     Hlavni().BDelNote.PerformClick()
                     ' No keeps the notes, and M001 still reads "3" afterwards.
                     Assert.Equal("Info: Data nebyla smazána.", Ui.Zpravy.Last())
                 End Sub)
        Assert.Equal("3", s.Sql(a, "SELECT Pozn2 FROM IM WHERE Cislo = 'M001'"))
    End Sub

    <Fact>
    Public Sub Zaloha_OdmitaKdyzDatabaziDrziJinePripojeni()
        Dim a = s.Katalog()
        Using drzi As New SqlConnection(s.Pripojeni(a))
            ' This connection stays open for the whole backup attempt, so the catalog is in use
            ' while Zaloha runs.
            drzi.Open()
            Dim vysledek As Boolean? = Nothing
            Ui.Spust(Sub(slozka)
                         Dim z As New ZALNOVIA.ZalohaPohoda
                         ' vysledek stays Nothing if DejVysl never fires, and Assert.False then
                         ' fails.
                         AddHandler z.DejVysl, Sub(ok) vysledek = ok
                         z.Zaloha(slozka, a, "127.0.0.1," & s.Port, "sa", "x", True, False)
                     End Sub)
            Assert.False(vysledek)
            Assert.Equal({"Chyba zálohy: Nelze provést zálohu. Není sw Pohoda spuštěn?"}, Ui.Zpravy)
        End Using
    End Sub

    <Fact>
    Public Sub Zaloha_NedostupnyServerOdmitne()
        Dim vysledek As Boolean? = Nothing
        Ui.Spust(Sub(slozka)
                     Dim z As New ZALNOVIA.ZalohaPohoda
                     AddHandler z.DejVysl, Sub(ok) vysledek = ok
                     ' Nothing listens on local port 1, so the connection fails and the same
                     ' message as in the busy-catalog case is reported.
                     z.Zaloha(slozka, "StwPh_12345678_2020", "127.0.0.1,1", "sa", "x", True, False)
                 End Sub)
        Assert.False(vysledek)
        Assert.Equal({"Chyba zálohy: Nelze provést zálohu. Není sw Pohoda spuštěn?"}, Ui.Zpravy)
    End Sub
End Class
