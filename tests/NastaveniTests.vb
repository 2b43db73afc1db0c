Imports ZALNOVIA

''' <summary>
''' Drives the settings dialog, the start-up licence check and ZpracNast's two files through the
''' real forms. Each test body runs inside Ui.Spust, which hands it a folder, and shown messages are
''' read back from Ui.Zpravy.
''' </summary>
Public Class NastaveniTests
    ''' <summary>
    ''' Opens the settings dialog from the main window; akce runs once for each dialog that opens,
    ''' posted, as Mono's timer does not tick again (for a nested dialog) inside its own tick.
    ''' </summary>
    Private Shared Sub VNastaveni(akce As Action(Of Form))
        Dim okno = ScanMajetek.My.MyProject.Forms.Hlavni
        okno.Show()
        ' Holds the forms already handled, so akce runs at most once per form instance however
        ' often Ui.NaDialog reports it. A nested dialog, such as the password box, is a different
        ' instance and gets its own run.
        Dim hotove As New HashSet(Of Form)
        Ui.NaDialog = Sub(f)
                          If hotove.Add(f) Then f.BeginInvoke(New MethodInvoker(Sub() akce(f)))
                      End Sub
        ' The callers assert right after this returns, so they depend on the click not returning
        ' until the settings dialog and anything it opened have closed.
        okno.BNastaveni.PerformClick()
    End Sub

    ''' <summary>
    ''' Gives the 11 values of nastav.ini in the order SaveIni takes them. Index 0 is the customer
    ''' number the dialog shows in TBIcZak, index 4 is the licence expiry as Date.ToString writes it
    ''' in the current culture, and index 5 says whether the expiry is ignored. For example,
    ''' Ini(Today.AddDays(-1), False) is an expired licence, while the same date with True must
    ''' still start.
    ''' </summary>
    Private Shared Function Ini(platnost As Date, neomezeno As Boolean) As String()
        Return {"12345678", "heslo", "uziv", "True", platnost.ToString(), neomezeno.ToString(), "True", "False", "3", "1.1.2020", "True"}
    End Function

    ''' <summary>Shows the main window as a start does, counting the calls that would end the program.</summary>
    Private Shared Function Start() As Integer
        Dim konce = 0
        ' Keeps the real handler so the Finally can put it back even if showing the window throws.
        Dim puvodni = KontrLicence.Ukonceni
        ' Replaces the program exit with a counter, so an expired licence shows up as a count of 1
        ' instead of ending the test run.
        KontrLicence.Ukonceni = Sub() konce += 1
        Try
            ScanMajetek.My.MyProject.Forms.Hlavni.Show()
        Finally
            KontrLicence.Ukonceni = puvodni
            ' Closing disposes the default instance, so the next use of Forms.Hlavni builds a
            ' fresh window and a second Start runs the start-up check again.
            ScanMajetek.My.MyProject.Forms.Hlavni.Close()
        End Try
        Return konce
    End Function

    <Fact>
    Public Sub Settings_OkSavesBothFiles_MainReadsThem()
        Ui.Spust(Sub(slozka)
                     VNastaveni(Sub(f)
                                    Dim d As Nastaveni = f
                                    d.TBIcZak.Text = "12345678"
                                    d.TBPathPohoda.Text = slozka
                                    d.TBServerName.Text = "127.0.0.1"
                                    d.TBDatabase.Text = "StwPh_12345678_2020"
                                    d.TBNameUziv.Text = "Admin"
                                    d.ChbMultiLicence.Checked = True
                                    d.ChBPlatNeomezovat.Checked = True
                                    d.BOk.PerformClick()
                                End Sub)
                     ' The dialog's values land in nastav.txt as one semicolon line: folder,
                     ' server, database, an empty field, user name and two False fields. The two
                     ' ticked licence boxes don't appear here as True.
                     Assert.Equal({slozka & ";127.0.0.1;StwPh_12345678_2020;;Admin;False;False"}, File.ReadAllLines("nastav.txt"))
                     Dim radky = File.ReadAllLines("nastav.ini")
                     Assert.Equal(11, radky.Length)
                     ' The customer number is not stored as plain text in the first ini line, yet
                     ' LoadIni(False) gives it back, so the file holds it in another form that
                     ' LoadIni reverses.
                     Assert.DoesNotContain("12345678", radky(0))
                     Assert.Equal("12345678", New ZpracNast().LoadIni(False)(0))
                     Dim okno = ScanMajetek.My.MyProject.Forms.Hlavni
                     ' After OK the main window has taken the new values without a restart.
                     Assert.Equal({"12345678", "StwPh_12345678_2020", "Admin"}, {okno.IcZak, okno.Database, okno.NameUziv})
                     ' With the multi-licence box ticked, the main window also shows BFirmy.
                     Assert.True(okno.MultiLicence AndAlso okno.PlatNeomezovat AndAlso okno.BFirmy.Visible)
                     Assert.Empty(Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub AdminPassword_WrongShowsError_RightShowsLicence()
        Ui.Spust(Sub(slozka)
                     ' The Password branch reads heslo when its posted action runs, so each
                     ' BPassword click must set it first. The flags start at values that would
                     ' fail the asserts, so the asserts only pass if the branch really ran.
                     Dim heslo = "", poSpatnem = True, poDobrem = False
                     VNastaveni(Sub(f)
                                    If TypeOf f Is Password Then
                                        Dim p As Password = f
                                        p.TBPass.Text = heslo
                                        p.BOk.PerformClick()
                                    Else
                                        Dim d As Nastaveni = f
                                        heslo = "spatne"
                                        d.BPassword.PerformClick()
                                        ' After the wrong password the expiry picker must stay
                                        ' hidden and the customer number locked.
                                        poSpatnem = d.DTPPlatnost.Visible OrElse d.TBIcZak.Enabled
                                        heslo = "change_me"
                                        d.BPassword.PerformClick()
                                        poDobrem = d.DTPPlatnost.Visible AndAlso d.TBIcZak.Enabled
                                        d.Close()
                                    End If
                                End Sub)
                     Assert.False(poSpatnem)
                     Assert.True(poDobrem)
                     ' Only the wrong try reports a message; the right one unlocks the fields
                     ' without one.
                     Assert.Equal({"Chyba: Nesprávné heslo."}, Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub SkrytSql_HidesSqlGroup()
        Ui.Spust(Sub(slozka)
                     Dim pred = False, po = True
                     VNastaveni(Sub(f)
                                    Dim d As Nastaveni = f
                                    ' Read before the box is ticked, so pred shows that the group
                                    ' starts out visible.
                                    pred = d.GBSQL.Visible
                                    d.ChBSkrytSQL.Checked = True
                                    po = d.GBSQL.Visible
                                    d.Close()
                                End Sub)
                     Assert.True(pred)
                     Assert.False(po)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DatabaseWithoutIc_RefusedOnLeave()
        Ui.Spust(Sub(slozka)
                     Dim zpet = False
                     VNastaveni(Sub(f)
                                    Dim d As Nastaveni = f
                                    d.TBIcZak.Text = "12345678"
                                    ' The database name carries a different customer number
                                    ' (87654321) from the one in TBIcZak, which is the case the
                                    ' dialog refuses.
                                    d.TBDatabase.Text = "StwPh_87654321_2020"
                                    d.TBDatabase.Focus()
                                    ' Moving the focus away makes the dialog check TBDatabase; on
                                    ' refusal it puts the focus back, which zpet records.
                                    d.TBNameUziv.Focus()
                                    zpet = d.TBDatabase.Focused
                                    ' Emptied before Close so nothing is left to refuse again,
                                    ' since the test expects exactly one message.
                                    d.TBDatabase.Text = ""
                                    d.Close()
                                End Sub)
                     Assert.True(zpet)
                     Assert.Equal({"Chyba: Pro tohoto zákazníka není instalace určena"}, Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub LicenceFile_Refused()
        Ui.Spust(Sub(slozka)
                     Dim soubor = Path.Combine(slozka, "klic.lic")
                     ' Content that is not a real licence, which the dialog must report as
                     ' impossible to verify.
                     File.WriteAllText(soubor, "licence")
                     VNastaveni(Sub(f)
                                    If TypeOf f Is Nastaveni Then
                                        Dim d As Nastaveni = f
                                        ' Opens the file dialog, which NaDialog reports as a
                                        ' second form; the Else branch fills it in.
                                        d.BLicence.PerformClick()
                                        d.Close()
                                    Else
                                        ' Mono's open-file dialog: the name typed in its empty name box, then Open.
                                        f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "").Text = soubor
                                        f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                    End If
                                End Sub)
                     Assert.Equal({"Chyba: Načtení licence neproběhlo:" & vbNewLine & "Licenční soubor klic.lic nelze ověřit."}, Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExpiredLicence_EndsProgramAtStart()
        Ui.Spust(Sub(slozka)
                     Dim vcera = Date.Today.AddDays(-1)
                     Call New ZpracNast().SaveIni(Ini(vcera, False))
                     ' One counted exit means the check asked to end the program exactly once.
                     Assert.Equal(1, Start())
                     ' The message shows the expiry through ToShortDateString, so the expected
                     ' text is built with the same call and the same culture.
                     Assert.Equal({"Licence: Platnost licence skončila " & vcera.ToShortDateString() & "." & vbNewLine & "Program bude ukončen."}, Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub LaterExpiryOrUnlimited_Starts()
        Ui.Spust(Sub(slozka)
                     Call New ZpracNast().SaveIni(Ini(Date.Today.AddDays(1), False))
                     ' An expiry of tomorrow is still valid, so nothing is counted.
                     Assert.Equal(0, Start())
                     ' Expired yesterday but with index 5 True, so the date is ignored and the
                     ' program starts.
                     Call New ZpracNast().SaveIni(Ini(Date.Today.AddDays(-1), True))
                     Assert.Equal(0, Start())
                     Assert.Empty(Ui.Zpravy)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ZpracNast_RoundTrips()
        Ui.Spust(Sub(slozka)
                     Dim zpr As New ZpracNast
                     Dim hodnoty = Ini(Date.Today.AddDays(3), False)
                     zpr.SaveIni(hodnoty)
                     ' LoadIni(False) must give back exactly the 11 saved values.
                     Assert.Equal(hodnoty, zpr.LoadIni(False))
                     Dim nast = {"C:\Pohoda", "127.0.0.1", "StwPh_12345678_2020", "sa", "Admin", "True", "False"}
                     zpr.SaveNast(nast)
                     ' LoadNast returns Object, so it is cast, and only its first seven entries
                     ' are compared with the saved fields.
                     Assert.Equal(nast, CType(zpr.LoadNast(), String()).Take(7))
                 End Sub)
    End Sub
End Class
