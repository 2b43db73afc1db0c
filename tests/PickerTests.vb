Imports System.Reflection

''' <summary>
''' Drives the five list-picker windows, the order-detail window and LVColor.DataGridViewColor
''' through their controls, using rows and data files the tests write themselves.
''' </summary>
Public Class PickerTests
    ''' <summary>
    ''' One picker case: the window, the name of its ListView, the rows (Id first), the search cases
    ''' as (radio button name, search text, Ids expected to be marked), and the text CloseFormOk
    ''' should send for row 9.
    ''' </summary>
    Private Class Picker
        Public Okno As Form, Seznam As String, Radky As String()(), Hledani As String(,), Vysledek As String
    End Class

    ' Rows (Id first); id 9 is the row each test picks. Each search text is in one column only.
    Private Shared Function Pickery() As Picker()
        ' Ids 10, 9 and 100 sort as 10, 100, 9 by text but as 9, 10, 100 by number, so the
        ' column-sort test can tell the two orders apart.
        Dim tri = {New String() {"10", "S01", "Hlavní"}, New String() {"9", "S02", "Zboží"}, New String() {"100", "S03", "Materiál"}}
        ' In the name column "zbo" matches only "Zboží" (row 9), and in the number column "s03"
        ' matches only row 100; the lowercase texts show that matching ignores case.
        Dim hledTri = {{"RBNazev", "zbo", "9"}, {"RBCislo", "s03", "100"}}
        ' For ViewAdresa, "1234" in the IČ column matches only 12345678 (row 10), since 87654321
        ' and 11223344 don't contain it. For ViewPredKont, the result joins code and name, as in
        ' "2Fp - Nákup materiálu".
        Return {
            New Picker With {.Okno = New ZALNOVIA.ViewAdresa, .Seznam = "LVAdr", .Vysledek = "Beta a.s.",
                .Radky = {New String() {"10", "Alfa s.r.o.", "Jan Novák", "12345678", "Hlavní 1", "Praha"},
                          New String() {"9", "Beta a.s.", "Petr Svoboda", "87654321", "Nádražní 5", "Brno"},
                          New String() {"100", "Gama", "Eva Malá", "11223344", "Polní 3", "Ostrava"}},
                .Hledani = {{"RBFirma", "beta", "9"}, {"RBJmeno", "malá", "100"}, {"RBIC", "1234", "10"}, {"RBUlice", "nádr", "9"}, {"RBMesto", "ostr", "100"}}},
            New Picker With {.Okno = New ZALNOVIA.ViewSklady, .Seznam = "LVSklady", .Vysledek = "S02", .Radky = tri, .Hledani = hledTri},
            New Picker With {.Okno = New ZALNOVIA.ViewStrediska, .Seznam = "LVStrediska", .Vysledek = "S02", .Radky = tri, .Hledani = hledTri},
            New Picker With {.Okno = New ZALNOVIA.ViewZakazky, .Seznam = "LVZakazky", .Vysledek = "S02", .Radky = tri, .Hledani = hledTri},
            New Picker With {.Okno = New ZALNOVIA.ViewPredKont, .Seznam = "LVPredKont", .Vysledek = "2Fp - Nákup materiálu",
                .Radky = {New String() {"10", "1Fv", "Tržby za zboží", "311000", "604000", "FV"},
                          New String() {"9", "2Fp", "Nákup materiálu", "501000", "321000", "FP"},
                          New String() {"100", "3Pd", "Pokladna příjem", "211000", "602000", "PD"}},
                .Hledani = {{"RBNazev", "nákup", "9"}, {"RBCislo", "3pd", "100"}, {"RBDebit", "311", "10"}, {"RBKredit", "321", "9"}}}}
    End Function

    ''' <summary>
    ''' Collects the window's events as text in the order they are raised, for example "ok:Beta
    ''' a.s." and then "zavreno".
    ''' </summary>
    Private Class Zaznam
        Public Udalosti As New List(Of String)
        Public Sub Ok(s As String)
            Udalosti.Add("ok:" & s)
        End Sub
        Public Sub Zavreno()
            Udalosti.Add("zavreno")
        End Sub
    End Class

    Private Shared Function Prvek(f As Form, jmeno As String) As Object
        ' Find also searches nested containers; a missing name throws IndexOutOfRangeException on
        ' the (0) index, which stops the test.
        Return f.Controls.Find(jmeno, True)(0)
    End Function

    ' Raises a control's protected OnXxx as the user's key, click or mouse would.
    Private Shared Sub Vyvolej(c As Control, metoda As String, e As EventArgs)
        ' Reflection reaches the protected handler directly, so the control reacts as to a real
        ' key, click or mouse event without needing focus or real input.
        c.GetType().GetMethod(metoda, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ' Fills the picker by ShowIn with a (field, row) array plus one empty row, as callers do;
    ' akce runs once on the open dialog. Returns the raised events in order.
    Private Shared Function Otevri(p As Picker, akce As Action(Of Form, ListView)) As List(Of String)
        ' Field-first layout: pole(s, r) is field s of row r, and the extra row index
        ' p.Radky.Length stays Nothing. Three rows of six fields give pole(5, 3), which is 6 by 4.
        Dim pole(p.Radky(0).Length - 1, p.Radky.Length) As String
        For r = 0 To p.Radky.Length - 1
            For s = 0 To p.Radky(r).Length - 1
                pole(s, r) = p.Radky(r)(s)
            Next
        Next
        Dim z As New Zaznam, obsluhy As New Dictionary(Of EventInfo, [Delegate])
        ' Each event is bound by name to the matching Zaznam method, so CreateDelegate needs the
        ' event's handler type to fit Ok(String) or Zavreno().
        For Each n In {"CloseFormOk", "CloseForm"}
            Dim ev = p.Okno.GetType().GetEvent(n)
            ' The delegates are kept so they can be removed after ShowIn. Otevri is called several
            ' times on the same window, and leftover handlers would record each event again.
            obsluhy(ev) = [Delegate].CreateDelegate(ev.EventHandlerType, z, If(n = "CloseForm", "Zavreno", "Ok"))
            ev.AddEventHandler(p.Okno, obsluhy(ev))
        Next
        ' akce runs inside the dialog's message loop, where a failed Assert would not reach the
        ' test. Its exception is therefore kept here and rethrown after ShowIn returns.
        Dim chyba As Exception = Nothing, hotovo = False
        Ui.NaDialog = Sub(f)
                          ' Other forms and repeated reports of the same window are ignored, so
                          ' akce runs once per Otevri.
                          If f IsNot p.Okno OrElse hotovo Then Return
                          hotovo = True
                          Try
                              akce(f, Prvek(f, p.Seznam))
                          Catch ex As Exception
                              chyba = ex
                          End Try
                          ' If akce left the window open, closing it here lets ShowIn return.
                          If f.Visible Then f.Close()
                      End Sub
        ' Called late-bound through Object, so one line serves every picker type.
        CObj(p.Okno).ShowIn(pole)
        For Each o In obsluhy
            o.Key.RemoveEventHandler(p.Okno, o.Value)
        Next
        ' The window name in the message tells which picker failed.
        If chyba IsNot Nothing Then Throw New Exception(p.Okno.Name & ": " & chyba.Message, chyba)
        Return z.Udalosti
    End Function

    Private Shared Function Id(lv As ListView) As String
        ' Item texts in their current display order, for example "9,10,100".
        Return String.Join(",", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    <Fact>
    Public Sub Pickery_HledaniAEnterVraciVybranyRadek()
        Ui.Spust(Sub(slozka)
                     For Each p In Pickery()
                         Dim u = Otevri(p, Sub(f, lv)
                                               ' LPocet and the list show the three rows; the
                                               ' trailing empty row of pole is not listed.
                                               Assert.Equal("3", Prvek(f, "LPocet").Text)
                                               Assert.Equal(3, lv.Items.Count)
                                               Dim tb = CType(Prvek(f, "TBHledej"), TextBox)
                                               ' No radio button is set, so this relies on the
                                               ' window starting with the first search column
                                               ' chosen. In every case that first search expects
                                               ' row 9.
                                               tb.Text = p.Hledani(0, 1)
                                               Vyvolej(tb, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                                           End Sub)
                         ' Sorted, so only the two events are checked here and not their order;
                         ' the OK test checks the order.
                         Assert.Equal({"ok:" & p.Vysledek, "zavreno"}, u.OrderBy(Function(x) x))
                     Next
                 End Sub)
    End Sub

    <Fact>
    Public Sub Pickery_KazdyPrepinacZnaciShodyVeSvemSloupci()
        Ui.Spust(Sub(slozka)
                     For Each p In Pickery()
                         Otevri(p, Sub(f, lv)
                                       Dim tb = CType(Prvek(f, "TBHledej"), TextBox)
                                       For h = 0 To p.Hledani.GetLength(0) - 1
                                           CType(Prvek(f, p.Hledani(h, 0)), RadioButton).Checked = True
                                           tb.Text = p.Hledani(h, 1)
                                           ' A key other than Enter only marks matches in blue and
                                           ' leaves the window open.
                                           Vyvolej(tb, "OnKeyUp", New KeyEventArgs(Keys.A))
                                           Dim modre = lv.Items.Cast(Of ListViewItem).Where(Function(i) i.BackColor = Color.Blue)
                                           ' Exactly the expected rows are blue; for example,
                                           ' "beta" in the company column marks only 9.
                                           Assert.Equal(p.Hledani(h, 2), String.Join(",", modre.Select(Function(i) i.Text)))
                                       Next
                                       ' After the loop the last radio button is checked. Going
                                       ' back to the first clears the search text and every mark.
                                       CType(Prvek(f, p.Hledani(0, 0)), RadioButton).Checked = True
                                       Assert.Equal("", tb.Text)
                                       Assert.Empty(lv.Items.Cast(Of ListViewItem).Where(Function(i) i.BackColor = Color.Blue))
                                   End Sub)
                     Next
                 End Sub)
    End Sub

    <Fact>
    Public Sub Pickery_KlikNaSloupecRadiSloupecNulaJakoCisla()
        Ui.Spust(Sub(slozka)
                     For Each p In Pickery()
                         Otevri(p, Sub(f, lv)
                                       ' Column 0 sorts as numbers, and a second click on it
                                       ' reverses the order.
                                       Vyvolej(lv, "OnColumnClick", New ColumnClickEventArgs(0))
                                       Assert.Equal("9,10,100", Id(lv))
                                       Vyvolej(lv, "OnColumnClick", New ColumnClickEventArgs(0))
                                       Assert.Equal("100,10,9", Id(lv))
                                       ' A click on another column sorts it ascending as text
                                       ' without case, whatever the direction before. All three
                                       ' row sets give 10,9,100 here.
                                       Vyvolej(lv, "OnColumnClick", New ColumnClickEventArgs(1))
                                       Assert.Equal(String.Join(",", p.Radky.OrderBy(Function(r) r(1), StringComparer.OrdinalIgnoreCase).Select(Function(r) r(0))), Id(lv))
                                   End Sub)
                     Next
                 End Sub)
    End Sub

    <Fact>
    Public Sub Pickery_OkADvojklikVraciRadek_EscapeJenZavira()
        Ui.Spust(Sub(slozka)
                     For Each p In Pickery()
                         Dim u = Otevri(p, Sub(f, lv)
                                               ' Row 9 is selected and confirmed, so ok must carry
                                               ' p.Vysledek and come before zavreno.
                                               lv.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "9").Selected = True
                                               CType(Prvek(f, "BOk"), Button).PerformClick()
                                           End Sub)
                         Assert.Equal({"ok:" & p.Vysledek, "zavreno"}, u)
                         u = Otevri(p, Sub(f, lv)
                                           lv.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "9").Selected = True
                                           ' A left double-click on the selected row returns it in
                                           ' the same way as OK.
                                           Vyvolej(lv, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                                       End Sub)
                         Assert.Equal({"ok:" & p.Vysledek, "zavreno"}, u)
                         u = Otevri(p, Sub(f, lv)
                                           Dim tb = CType(Prvek(f, "TBHledej"), TextBox)
                                           tb.Text = p.Hledani(0, 1)
                                           ' Escape closes the window without ok, even with a
                                           ' search typed in.
                                           Vyvolej(tb, "OnKeyUp", New KeyEventArgs(Keys.Escape))
                                       End Sub)
                         Assert.Equal({"zavreno"}, u)
                     Next
                 End Sub)
    End Sub

    ' Lines of data\pol_obj.txt: id obj.;číslo obj.;id položky;název;cena;množství;skladem.
    Private Shared Sub ZapisPolozky()
        ' Order 5 (OBJ1) has three lines, the third a text line with no price or amount. Orders 6
        ' to 8 only feed the grid test.
        Directory.CreateDirectory("data")
        File.WriteAllLines(Path.Combine("data", "pol_obj.txt"), {"5;OBJ1;1;Šroub;10.5;2.5;10", "5;OBJ1;2;Matice;2;4;4", "5;OBJ1;3;Poznámka;;;Text",
                           "6;OBJ2;4;Hřebík;1;3;1", "7;OBJ3;5;Kolo;1;1;2", "7;OBJ3;6;Osa;1;3;1", "8;OBJ4;7;Lak;1;5;1"})
    End Sub

    <Fact>
    Public Sub ViewDetailObj_UkazePolozkyObjednavkyObarvene()
        Ui.Spust(Sub(slozka)
                     ' The expected results are checked under the cs-CZ culture, set here so they
                     ' don't vary with the machine's culture.
                     Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
                     ZapisPolozky()
                     Dim okno As New ZALNOVIA.ViewDetailObj, zavreno = 0, pocet = "", barvy = ""
                     AddHandler okno.CloseForm, Sub() zavreno += 1
                     Ui.NaDialog = Sub(f)
                                       ' pocet is set on the first run, so later reports of the
                                       ' window do nothing.
                                       If f IsNot okno OrElse pocet <> "" Then Return
                                       pocet = okno.LObj.Text
                                       ' One "name:color" pair per list line, with the name taken
                                       ' from sub-item 3.
                                       barvy = String.Join(",", okno.LVObj.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(3).Text & ":" & i.BackColor.Name))
                                       okno.BOk.PerformClick()
                                   End Sub
                     ' ShowIn("5") loads only the lines of order 5 from data\pol_obj.txt.
                     okno.ShowIn("5")
                     Assert.Equal("3", pocet)
                     ' Each of the three lines of order 5 gets its own color, in file order:
                     ' YellowGreen, Salmon and Khaki.
                     Assert.Equal("Šroub:YellowGreen,Matice:Salmon,Poznámka:Khaki", barvy)
                     ' BOk raises CloseForm exactly once.
                     Assert.Equal(1, zavreno)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ViewDetailObj_PsaniDoHledaniZnaciShody()
        Ui.Spust(Sub(slozka)
                     ZapisPolozky()
                     Dim okno As New ZALNOVIA.ViewDetailObj, znacene As New List(Of Integer)
                     Ui.NaDialog = Sub(f)
                                       If f IsNot okno OrElse znacene.Count > 0 Then Return
                                       For Each hledej In {"obj1", "obj2"}
                                           okno.TBHledej.Text = hledej
                                           ' D1 is just a key other than Enter, so the search only
                                           ' marks matches.
                                           Vyvolej(okno.TBHledej, "OnKeyUp", New KeyEventArgs(Keys.D1))
                                           znacene.Add(okno.LVObj.Items.Cast(Of ListViewItem).Count(Function(i) i.BackColor = Color.Blue))
                                       Next
                                       okno.BOk.PerformClick()
                                   End Sub
                     okno.ShowIn("5")
                     ' "obj1" marks all three lines of order 5 by their order number. "obj2" marks
                     ' none, because the lines of order 6 are not loaded.
                     Assert.Equal({3, 0}, znacene)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DataGridViewColor_PiseStavObjednavky()
        Ui.Spust(Sub(slozka)
                     Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("cs-CZ")
                     ZapisPolozky()
                     Dim okno As New Form, gv As New DataGridView
                     okno.Controls.Add(gv)
                     ' Columns 0, 1 and 2 are the ones passed to DataGridViewColor below, in that
                     ' order.
                     gv.Columns.Add("Id", "Id") : gv.Columns.Add("Fakt", "K fakturaci") : gv.Columns.Add("Vyr", "Vyřízeno")
                     For Each r In {New String() {"5", "", "Ne"}, New String() {"6", "", ""}, New String() {"7", "", ""}, New String() {"8", "", "Ano"}, New String() {"9", "", ""}}
                         gv.Rows.Add(r)
                     Next
                     okno.Show()
                     ' Column 1 receives a status text for each order, and each row a back color.
                     Call New ZALNOVIA.LVColor().DataGridViewColor(gv, 0, 1, 2)
                     ' The grid's extra new-row line is skipped.
                     Dim stav = gv.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(1).Value & ":" & r.DefaultCellStyle.BackColor.Name)
                     ' Order 5 gives "Ano" although its done cell says "Ne", and order 8's "Ano"
                     ' becomes "Vyřízeno" on White. Order 9 has no lines in the file, so it keeps
                     ' an empty text and no color, whose Name is "0".
                     Assert.Equal({"Ano:YellowGreen", "Ne:Salmon", "Část:Khaki", "Vyřízeno:White", ":0"}, stav)
                 End Sub)
    End Sub
End Class
