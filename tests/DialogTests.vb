''' <summary>
''' Tests the message, text-input and progress dialogs by setting a handler on Ui.NaDialog before
''' the call that opens a dialog; that handler reads labels, types text or presses buttons on the
''' open form. Once ShowIn returns, the test checks what the dialog kept, how long it stayed open
''' and which image it showed. StejnyObrazek compares that image with a project resource.
''' </summary>
Public Class DialogTests
    ''' <summary>
    ''' Two images count as the same when their sizes match and their centre pixels have the same
    ''' colour; a 64×64 pair, for example, is compared only at (32, 32). CType throws if a is not a
    ''' Bitmap.
    ''' </summary>
    Private Shared Function StejnyObrazek(a As Image, b As Bitmap) As Boolean
        Dim ba = CType(a, Bitmap)
        Return a.Size = b.Size AndAlso ba.GetPixel(a.Width \ 2, a.Height \ 2) = b.GetPixel(b.Width \ 2, b.Height \ 2)
    End Function

    <Fact>
    Public Sub MessageText_OkVraciNapsanyText_StornoNechaPredchozi()
        Ui.Spust(Sub(slozka)
                     Dim m As New ZALNOVIA.MessageText, napis = "Nová šablona", stitek = ""
                     Ui.NaDialog = Sub(f)
                                       ' Acts only on the MessageText instance and ignores any
                                       ' other form passed to the handler.
                                       If f IsNot m Then Return
                                       ' Records the caption and the label, so the assertion after
                                       ' ShowIn proves that the first argument went to the form
                                       ' title and the second to LText.
                                       stitek = f.Text & ": " & m.LText.Text
                                       m.TBText.Text = napis
                                       ' On the first call the handler types the expected text and
                                       ' confirms. On the second it types "Jiná" and cancels, so
                                       ' textMess must still hold the value from the confirmed
                                       ' call.
                                       If napis = "Nová šablona" Then m.BOk.PerformClick() Else m.BCancel.PerformClick()
                                   End Sub
                     m.ShowIn("Šablona", "Zadejte název")
                     Assert.Equal("Šablona: Zadejte název", stitek)
                     Assert.Equal("Nová šablona", m.textMess)
                     napis = "Jiná"
                     m.ShowIn("Šablona", "Zadejte název")
                     Assert.Equal("Nová šablona", m.textMess)
                 End Sub)
    End Sub

    <Fact>
    Public Sub MessagePJ_ChybaSeZavreSamaPoCase()
        Ui.Spust(Sub(slozka)
                     Dim m As New ZALNOVIA.MessagePJ, obrazek As Image = Nothing
                     ' Only captures the icon and presses nothing, so the dialog can close only
                     ' through its timeout.
                     Ui.NaDialog = Sub(f) obrazek = m.PicBox1.Image
                     Dim zacatek = Now
                     ' With 1 and False, the test expects the dialog to close by itself within the
                     ' 0.9–5 second window asserted below, with OK hidden and the cancel_big image
                     ' shown.
                     m.ShowIn("Chyba", "Soubor nenalezen", 1, False)
                     Dim trvani = (Now - zacatek).TotalSeconds
                     Assert.InRange(trvani, 0.9, 5)
                     Assert.False(m.BOk.Visible)
                     Assert.True(StejnyObrazek(obrazek, ZALNOVIA.My.Resources.cancel_big))
                 End Sub)
    End Sub

    <Fact>
    Public Sub MessagePJ_BezCasuCekaNaOk_SInfoObrazkem()
        Ui.Spust(Sub(slozka)
                     Dim m As New ZALNOVIA.MessagePJ, otevreno As Date = Nothing, okKlik = False
                     ' This timed call closes by itself before any handler is set, and the same
                     ' instance is then reused for the untimed call.
                     m.ShowIn("Chyba", "První", 1, False)
                     Ui.NaDialog = Sub(f)
                                       ' The test relies on the handler being invoked again while
                                       ' the dialog stays open. It stores the time of the first
                                       ' call and presses OK only once 2 seconds have passed.
                                       If otevreno = Nothing Then otevreno = Now
                                       If (Now - otevreno).TotalSeconds < 2 Then Return
                                       okKlik = True
                                       m.BOk.PerformClick()
                                   End Sub
                     ' With timeout 0 and True, the dialog must wait for OK and show info042.
                     ' okKlik stays False if the dialog closed before the 2-second mark.
                     m.ShowIn("Informace", "Hotovo", 0, True)
                     Assert.True(okKlik, "closed before OK")
                     Assert.True(StejnyObrazek(m.PicBox1.Image, ZALNOVIA.My.Resources.info042))
                 End Sub)
    End Sub

    <Fact>
    Public Sub MessagePJ_OkPredCasem_DalsiBezCasuCekaNaOk()
        Ui.Spust(Sub(slozka)
                     Dim m As New ZALNOVIA.MessagePJ, otevreno As Date = Nothing, okKlik = False
                     ' OK ends the first dialog before its 2-second timeout. The next, untimed
                     ' dialog must then stay open for the full 3 seconds until OK, so nothing left
                     ' over from the first call may close it.
                     Ui.NaDialog = Sub(f) m.BOk.PerformClick()
                     m.ShowIn("Informace", "První", 2, True)
                     Ui.NaDialog = Sub(f)
                                       If otevreno = Nothing Then otevreno = Now
                                       If (Now - otevreno).TotalSeconds < 3 Then Return
                                       okKlik = True
                                       m.BOk.PerformClick()
                                   End Sub
                     m.ShowIn("Informace", "Hotovo", 0, True)
                     Assert.True(okKlik, "closed before OK")
                 End Sub)
    End Sub

    <Fact>
    Public Sub MessagePJ_ShowInxAPocetUkazujiPrubeh()
        Ui.Spust(Sub(slozka)
                     Dim m As New ZALNOVIA.MessagePJ
                     m.Show()
                     ' ShowInx takes the text first and the title second, the reverse of ShowIn,
                     ' as the assertion below shows.
                     m.ShowInx("Zpracovávám soubory", "Import")
                     m.Pocet("3 / 10")
                     Assert.Equal({"Import", "Zpracovávám soubory", "3 / 10"}, {m.Text, m.LText.Text, m.LPocet.Text})
                     Assert.False(m.BOk.Visible)
                     ' Show opened the form without blocking, so the test closes it itself.
                     m.Close()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Progress_UkazeSeAPriZmeneProcentPiseUplynulyCas()
        Ui.Spust(Sub(slozka)
                     Dim p As New ZALNOVIA.Progress
                     ' The empty last arguments leave LTime empty until the percentage label
                     ' changes.
                     p.ShowIn(ProgressBarStyle.Marquee, "Načtení majetku", "Načtení dat majetku.", "", "")
                     Assert.True(p.Visible)
                     Assert.Equal({"Načtení majetku", "Načtení dat majetku.", ""}, {p.Text, p.LProgress.Text, p.LTime.Text})
                     Assert.Equal(ProgressBarStyle.Marquee, p.PB.Style)
                     ' After about 1.1 s, setting LProc.Text must refresh LTime with the elapsed
                     ' time; one elapsed second reads "00.00.01".
                     Threading.Thread.Sleep(1100)
                     p.LProc.Text = "50 %"
                     Assert.Equal("00.00.01", p.LTime.Text)
                     p.Close()
                 End Sub)
    End Sub
End Class
