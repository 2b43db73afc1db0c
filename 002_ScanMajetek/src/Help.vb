''' <summary>
''' Attaches Czech hover hints to the controls of the main form Hlavni through one ToolTip component
''' created on each call to Spust. The component keeps a text per control, so repeating a SetToolTip
''' call for the same control replaces that control's earlier text. The two path labels take their
''' current text as the hint, read at the moment Spust runs.
''' </summary>
Public Class Help
    Public Sub Spust()
        Dim obj = New System.Windows.Forms.ToolTip()
        ' My.Forms gives the project's default instance of Hlavni and creates it if it does not
        ' exist yet, so these hints land on that shared instance.
        Dim ct = My.Forms.Hlavni

        obj.RemoveAll()
        ' The label text is copied now, so a later change of path on these labels is not shown in
        ' the hint until Spust runs again.
        obj.SetToolTip(ct.LPathSreaderNice, ct.LPathSreaderNice.Text)
        obj.SetToolTip(ct.LPathSReader, ct.LPathSReader.Text)

        'Form hlavní
        obj.SetToolTip(ct.ChBAutomat, "Automaticky načte data a odešle je do Pohody - vše na jeden klik.")
        ' vbCrLf breaks the hint onto a second line inside the tooltip balloon.
        obj.SetToolTip(ct.BObnova, "Umožní obnovit soubor z archivu - přesune ho do adresáře import." & vbCrLf & "Soubor v archivu bude zachován.")
        obj.SetToolTip(ct.BDelNote, "Vymaže interní poznámku u majetku a drobného majetku.")
        obj.SetToolTip(ct.BNaslouchat, "Zapne režim automatického sledování zadaného úložiště (např. adresář DropBox)." & vbCrLf & "V případě, že nalezne soubor, provede zpracování v automatickém režimu a pokračuje ve sledování.")
        obj.SetToolTip(ct.BZasPoh, "Načte seznam majetku a drobného majetku ze software Pohoda.")
        obj.SetToolTip(ct.BZasDoCtecky, "Odešle seznam majetku a drobného majetku do zadaného adresáře zařízení.")
        obj.SetToolTip(ct.ChBArchiv, "Po zpracování přesune vyčtená data do archivu." & vbCrLf & "Pokud data nepřesunete, budou načítána opakovaně.")
        obj.SetToolTip(ct.ChBCheckZar, "Umožní zpracovávat soubbory ze zadaného úložiště postupně (vybrat si z nabídky)," & vbCrLf & " v opačném případě budou načteny všechny nalezené soubory.")
        obj.SetToolTip(ct.ChBVolParam, "Umožní zadat volitelné parametry pro propojení se SW Pohoda." & vbCrLf & "Pouze pro variantu software Pohoda E1.")
        obj.SetToolTip(ct.RBDropBox, "Při této volbě lze vybrat nebo zadat cestu do adresáře DropBox - jen hlevní adresář.")
        obj.SetToolTip(ct.RBZar, "Při této volbě lze vybrat cestu k datům v USB zařízení - lze vybrat adresář data nebo o úroveň výše.")
        obj.SetToolTip(ct.TBDBPath, "Zde se zobrazí vybraná cesta do adresáře DropBox nebo ji lze zadat ručně." & vbCrLf & "Po zadání proběhne kontrola, zda cesta končí DropBox")
        obj.SetToolTip(ct.BPathSReader, "Umožní vybrat cestu k datům, pro komunikaci se zařízením.")
        obj.SetToolTip(ct.CBSablona, "Zde lze zadat nebo vybrat název šablony pro komunikaci.")

        ' These calls replace the hints set above for BZasPoh and BZasDoCtecky, so these texts are
        ' the ones shown.
        obj.SetToolTip(ct.BZasPoh, "Načte a připraví data karet zásob ze softvare Pohoda.")
        obj.SetToolTip(ct.BZasDoCtecky, "Odešle připravená data do zadané cesty pro komunikaci (adresář data).")
        obj.SetToolTip(ct.BNacteniDat, "Přenese data ze zeřízení (dle zadané cesty)" & vbCrLf & "Načte data z adresáře Import.")
        obj.SetToolTip(ct.BExpData, "Odešle data do software Pohoda.")
        obj.SetToolTip(ct.BKonec, "Ukončí program ScanMajetek.")
        obj.SetToolTip(ct.BNastaveni, "Umožní zadat nastavení pro program ScanMajetek.")
        obj.SetToolTip(ct.GVData, "Zobrazí načtená data.")
        obj.SetToolTip(ct.BRenameSabl, "Umožní přejmenovat aktuálně zvolenou šablonu.")
        obj.SetToolTip(ct.BSave, "Uloží aktuální šablonu.")
        obj.SetToolTip(ct.BDelSabl, "Smaže aktuálně zvolenou šablonu.")
        ' This clears only the local reference; the form and its hints remain.
        ct = Nothing
    End Sub
End Class
