''' <summary>
''' A settings dialog with two groups of values: licence and access values (IČ, passwords, validity
''' date, feature flags, device count) and Pohoda/SQL connection values. On load it fills the
''' controls from the arrays that ZpracNast.LoadIni and LoadNast return, reading each value by its
''' fixed index. OK rebuilds arrays in the same index order and passes them to SaveIni and SaveNast.
''' The licence controls are shown only after the Password dialog succeeds. They are hidden again
''' when the licence group box loses focus or its own OK button is pressed, and each hide sends
''' licence details to Info.PosliInfo.
''' </summary>
Public Class Nastaveni

    'hlídá pokud není obsazeno tak udržuje vše ve Visible False
    '<CisloZak>|<HesloSqlAdm>|<HeslojCR>|<EditSablon>|<DatumDo>|<Neomezeno>|<ForceSql>|<CiALLWZalKarty>|<PocetZarizeni>|<DatumVytvoreniLicence>|<MultiLicence>
    '<adresarpohody>|<ServerName>|<db>|<name>|<name_user>|<neMsPass>|<bezZALOHY>

    Property Hide_Sql As Boolean = True
        ''' <summary>
        ''' Raised by BOk_Click and again by Nastaveni_FormClosed, so closing through OK raises it
        ''' twice and closing any other way raises it once.
        ''' </summary>
        Public Event CloseForm()

        ''' <summary>
        ''' ShowIn must set these values before ShowDialog, because the Load handler runs inside
        ''' ShowDialog and passes Hide_Sql to LoadIni. The check state set here can then be replaced
        ''' by ini slot 6 during loading.
        ''' </summary>
        Public Sub ShowIn(viewZaloha As Boolean, hideSql As Boolean)
            ChBBezZalohy.Visible = viewZaloha
            Hide_Sql = hideSql
            ChBSkrytSQL.Checked = hideSql
            Me.ShowDialog()
        End Sub

        ''' <summary>
        ''' Switches the licence-editing controls as one set: True disables the IČ box and hides the
        ''' rest, and False enables and shows them.
        ''' </summary>
        Private Sub HideSuperNast(hide As Boolean)
            If hide Then
                TBIcZak.Enabled = False
                LPlatnost.Visible = False
                LPocZar.Visible = False
                LVytvoreno.Visible = False
                LVytvorenoTxt.Visible = False
                DTPPlatnost.Visible = False
                ChBPlatNeomezovat.Visible = False
                BOkLic.Visible = False
                ChBEditSabl.Visible = False
                ChBSkrytSQL.Visible = False
                ChBZalKarty.Visible = False
                NUDPocZar.Visible = False
                ChbMultiLicence.Visible = False

                ' Each hide sends the product name, the validity date and the unlimited flag
                ' (converted to strings) to PosliInfo, together with the IČ text and the startup
                ' folder. This includes hides after a failed password and from BOkLic and
                ' GBLicence.Leave.
                Dim itemLIc(2) As String
                itemLIc(0) = Application.ProductName
                itemLIc(1) = DTPPlatnost.Value
                itemLIc(2) = ChBPlatNeomezovat.Checked
                Dim it As New Info
            it.PosliInfo(TBIcZak.Text, itemLIc, Application.StartupPath)
        Else
                TBIcZak.Enabled = True
                LPlatnost.Visible = True
                LPocZar.Visible = True
                LVytvoreno.Visible = True
                LVytvorenoTxt.Visible = True
                DTPPlatnost.Visible = True
                ChBPlatNeomezovat.Visible = True
                BOkLic.Visible = True
                ChBEditSabl.Visible = True
                ChBSkrytSQL.Visible = True
                ChBZalKarty.Visible = True
                NUDPocZar.Visible = True
                ChbMultiLicence.Visible = True
            End If
        End Sub

        ''' <summary>
        ''' The dialog starts at the typed path when there is one. SelectedPath is copied back
        ''' whatever the dialog result, so Cancel puts the dialog's last SelectedPath into the box.
        ''' </summary>
        Private Sub BPathPohoda_Click(sender As Object, e As EventArgs) Handles BPathPohoda.Click
            With FBDPathPohoda
                If TBPathPohoda.Text <> "" Then .SelectedPath = TBPathPohoda.Text
                .ShowDialog()
                TBPathPohoda.Text = .SelectedPath
            End With
        End Sub

        ''' <summary>
        ''' SpojIni and SpojNast must keep the index order that RozdelIni and RozdelNast read, or
        ''' saved values come back in the wrong controls.
        ''' </summary>
        Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
            Dim zpr As New ZpracNast
            Dim ini As Object = SpojIni()
            Dim nast As Object = SpojNast()
            zpr.SaveIni(ini)
            zpr.SaveNast(nast)
            RaiseEvent CloseForm()
            Me.Close()
        End Sub

        Private Sub BPassword_Click(sender As Object, e As EventArgs) Handles BPassword.Click
            ' This form stays disabled while the Password dialog is open. The dialog's ok flag
            ' decides whether the licence controls are shown, and the flag is cleared after it is
            ' read.
            Me.Enabled = False
            Dim pass As New Password
            pass.ShowDialog()
            If pass.ok Then
                HideSuperNast(False)
            Else
                HideSuperNast(True)
            End If
            pass.ok = False
            Me.Enabled = True
        End Sub

        ''' <summary>
        ''' The custom SQL login fields are editable only when this box is checked. Load applies the
        ''' same rule again, because setting Checked to its current value does not fire this
        ''' handler.
        ''' </summary>
        Private Sub ChBNeMicrosoftPass_CheckedChanged(sender As Object, e As EventArgs) Handles ChBNeMicrosoftPass.CheckedChanged
            If ChBNeMicrosoftPass.Checked Then
                TBNameAdmin.Enabled = True
                TBPassAdmin.Enabled = True
            Else
                TBNameAdmin.Enabled = False
                TBPassAdmin.Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' A non-empty database name must contain the IČ text. With IČ 12345678, "Firma_12345678"
        ''' passes and "Firma_87654321" is rejected. With an empty IČ, Contains("") is True, so
        ''' every name passes. On a mismatch, focus returns to the box but the text stays and saving
        ''' is not blocked.
        ''' </summary>
        Private Sub TBDatabase_Leave(sender As Object, e As EventArgs) Handles TBDatabase.Leave
            If TBDatabase.Text <> "" Then
                If TBDatabase.Text.Contains(TBIcZak.Text) Then
                Else
                    MessageBox.Show("Pro tohoto zákazníka není instalace určena", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TBDatabase.Focus()
                End If
            End If
        End Sub

        Private Sub ChBEditSabl_CheckedChanged(sender As Object, e As EventArgs) Handles ChBEditSabl.CheckedChanged
        End Sub

        Private Sub BLicence_Click(sender As Object, e As EventArgs) Handles BLicence.Click
            ' FileName is cleared before the dialog opens, so an empty name afterwards means the
            ' dialog was cancelled.
            With OFDLicence
                .Filter = "Licenční soubor|*.lic"
                .FileName = ""
                .ShowDialog()
                If .FileName <> "" Then
                    ' NactiLic receives the current licence control values. An empty returned
                    ' string means success, and any other text is shown to the user as the failure
                    ' reason.
                    Dim vyslUlozeni As String = New KodujMini().NactiLic(.FileName, Application.ProductName, TBIcZak.Text, DTPPlatnost.Value, ChBPlatNeomezovat.Checked, ChBEditSabl.Checked, ChBSkrytSQL.Checked, ChBZalKarty.Checked, NUDPocZar.Value, LVytvoreno.Text, ChbMultiLicence.Checked)
                    If vyslUlozeni = "" Then
                        MessageBox.Show("Načtení licence proběhlo.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Načtení licence neproběhlo:" & vbNewLine & vyslUlozeni, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End With
        End Sub

        Private Sub GBLicence_Leave(sender As Object, e As EventArgs) Handles GBLicence.Leave
            ' Leaving the group box hides the licence controls again, so they stay visible only
            ' while focus remains inside it after a successful password.
            HideSuperNast(True)
        End Sub

        Private Sub BOkLic_Click(sender As Object, e As EventArgs) Handles BOkLic.Click
            HideSuperNast(True)
        End Sub

        Private Sub ChBBezZalohy_CheckedChanged(sender As Object, e As EventArgs) Handles ChBBezZalohy.CheckedChanged
            ' Focused keeps the warning to user clicks: when Load sets Checked from saved
            ' settings, the box has no focus and no message appears.
            If ChBBezZalohy.Checked And ChBBezZalohy.Focused Then MessageBox.Show("POZOR !!!" & vbNewLine & "Bez bezpečnostní zálohy nebude možné vrátit úpravy aktulaizace.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Private Sub ChBSkrytSQL_CheckedChanged(sender As Object, e As EventArgs) Handles ChBSkrytSQL.CheckedChanged
            ' The handler also fires when ShowIn or RozdelIni change the check state, so the
            ' visibility of the SQL group follows the loaded value.
            If ChBSkrytSQL.Checked Then GBSQL.Visible = False Else GBSQL.Visible = True
        End Sub

        ''' <summary>
        ''' Eleven slots in the order RozdelIni reads. Boolean, Date and Decimal values become
        ''' strings by implicit conversion, for example True becomes "True", and the date uses the
        ''' current culture's format.
        ''' </summary>
        Private Function SpojIni() As Object
            Dim ini(10) As String
            ini(0) = TBIcZak.Text
            ini(1) = TBPassAdmin.Text
            ini(2) = TBPassUziv.Text
            ini(3) = ChBEditSabl.Checked
            ini(4) = DTPPlatnost.Value
            ini(5) = ChBPlatNeomezovat.Checked
            ini(6) = ChBSkrytSQL.Checked
            ini(7) = ChBZalKarty.Checked
            ini(8) = NUDPocZar.Value
            ini(9) = LVytvoreno.Text
            ini(10) = ChbMultiLicence.Checked
            Return ini
        End Function

        ''' <summary>
        ''' Seven slots in the order RozdelNast reads. Both passwords are saved through SpojIni
        ''' slots 1 and 2, not here.
        ''' </summary>
        Private Function SpojNast() As Object
            Dim nast(6) As String
            nast(0) = TBPathPohoda.Text
            nast(1) = TBServerName.Text
            nast(2) = TBDatabase.Text
            nast(3) = TBNameAdmin.Text
            nast(4) = TBNameUziv.Text
            nast(5) = ChBNeMicrosoftPass.Checked
            nast(6) = ChBBezZalohy.Checked
            Return nast
        End Function

        ''' <summary>
        ''' Fires on every close, including the title-bar close, which saves nothing.
        ''' </summary>
        Private Sub Nastaveni_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            RaiseEvent CloseForm()
        End Sub

        ''' <summary>
        ''' The argument is late-bound, so any object with a length member and an index works. Each
        ''' slot is applied only when the array is long enough, so shorter data fills only the first
        ''' controls. A failed conversion, or a Nothing argument, jumps to the empty Catch, and
        ''' every later slot is then silently skipped.
        ''' </summary>
        Private Sub RozdelIni(retezIni As Object)
            Try
                If retezIni.length > 0 Then TBIcZak.Text = retezIni(0)
                If retezIni.length > 1 Then TBPassAdmin.Text = retezIni(1)
                If retezIni.length > 2 Then TBPassUziv.Text = retezIni(2)
                If retezIni.length > 3 Then ChBEditSabl.Checked = retezIni(3)
                ' An empty date string is skipped, so DTPPlatnost keeps its current value instead
                ' of failing the conversion and losing slots 5 to 10.
                If retezIni.length > 4 Then If retezIni(4) <> "" Then DTPPlatnost.Value = retezIni(4)
                If retezIni.length > 5 Then ChBPlatNeomezovat.Checked = retezIni(5)
                If retezIni.length > 6 Then ChBSkrytSQL.Checked = retezIni(6)
                If retezIni.length > 7 Then ChBZalKarty.Checked = retezIni(7)
                ' A count outside NUDPocZar's Minimum..Maximum throws, which also skips slots 9
                ' and 10.
                If retezIni.length > 8 Then NUDPocZar.Value = retezIni(8)
                If retezIni.length > 9 Then LVytvoreno.Text = retezIni(9)
                If retezIni.length > 10 Then ChbMultiLicence.Checked = retezIni(10)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Uses the same length-guarded, stop-at-first-failure pattern as RozdelIni, but for the
        ''' connection values.
        ''' </summary>
        Private Sub RozdelNast(retez As Object)
            Try
                If retez.length > 0 Then TBPathPohoda.Text = retez(0)
                If retez.length > 1 Then TBServerName.Text = retez(1)
                If retez.length > 2 Then TBDatabase.Text = retez(2)
                If retez.length > 3 Then TBNameAdmin.Text = retez(3)
                If retez.length > 4 Then TBNameUziv.Text = retez(4)
                If retez.length > 5 Then ChBNeMicrosoftPass.Checked = retez(5)
                If retez.length > 6 Then ChBBezZalohy.Checked = retez(6)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub Nastaveni_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Dim tips As New ToolTip
            tips.SetToolTip(TBPathPohoda, "Zadaná cesta do instalace SW Pohoda.")
            tips.SetToolTip(BPathPohoda, "Umožní vybrat cestu do instalace SW Pohoda.")
            tips.SetToolTip(TBDatabase, "Zde zadejte jméno databáze konkrétní účetní jednotky (musí se shodovat se zadaným IČ)." & vbNewLine & "Naleznete v SW Pohoda - účetní jednotky")
            tips.SetToolTip(TBNameUziv, "Zadejte jméno pro přihlášení do SW Pohoda (zadané jméno musí mít dostatečná oprávnění).")
            tips.SetToolTip(TBPassUziv, "Zadejte heslo k zadenému jménu pro přihlášení do SW Pohoda.")
            tips.SetToolTip(TBServerName, "Zde zadejte jméno SQL serveru (Jen pro instalce pracující s SQL databází)." & vbNewLine & "Naleznete v SW Pohoda - účetní jednotky - databáze -Nastavení SQL serveru.")
            tips.SetToolTip(TBNameAdmin, "Zadejte jméno pro přihlášení k SQL Databázi (zadané jméno musí mít dostatečná oprávnění)." & vbNewLine & "Jen pokud nelze použít přístup Microsoft (většinou pokud je SQL databáze mimo lokání počítač)." & vbNewLine & "Přístup vám sdělí správce vašeho SQL.")
            tips.SetToolTip(TBPassAdmin, "Zadejte heslo pro přihlášení k SQL Databázi." & vbNewLine & "Přístup vám sdělí správce vašeho SQL.")
            tips.SetToolTip(BPassword, "Umožní změnit IČ - kontaktujte firmu draraLio.")
            tips.SetToolTip(ChBNeMicrosoftPass, "Pokud není zvoleno použije se pro přístup k SQL účet Microsoft daného PC (SQL je nainstalována lokálně).")
            tips.SetToolTip(ChBBezZalohy, "Umožní provést aktualizaci bez bezpečnostní zálohy.")
            tips.SetToolTip(ChBSkrytSQL, "Skryje nastavení komunikace s SQL serverem." & vbNewLine & "SQL komunikace je třeba při kontrole před zálohováním na spuštění síťové verze programu Pohoda, funguje jen pro SQL verze." & vbNewLine & "Pro lokální verze programu Pohoda není nutné SQL nastavovat - jiná kontrola.")
            tips.SetToolTip(ChBEditSabl, "Umožní editovat šablonu na hlavní obrazovce.")
            tips.SetToolTip(TBIcZak, "Číslo IČ umožní zadat jméno databáze pouze pro toto IČ.")
            tips.SetToolTip(BLicence, "Zde je možné vybrat a načíst licenční soubor." & vbNewLine & "Pouze pro toto IČ a tento program.")
            tips.SetToolTip(ChBPlatNeomezovat, "Pokud je zadána tato volba, platnost licence není omezena - nikdy nekončí.")
            tips.SetToolTip(BOkLic, "Uzavře panel pro zadání nastavení parametrů licence.")
            tips.SetToolTip(DTPPlatnost, "Datum platnosti do kdy platí licence, pokud není zapnuto ""Platnost neomezovat"".")
            tips.SetToolTip(ChBZalKarty, "Zpřístupní volbu ""Založit karty"", pokud se tato volba v programu nachází.")
            tips.SetToolTip(NUDPocZar, "Nastaví počet povolených zařízení, pokud se tato volba v programu používá.")
            tips.SetToolTip(LVytvoreno, "Datum vytvoření naposled nahrané licence.")
            tips.SetToolTip(ChbMultiLicence, "Zpřístupní volbu pro zadání více firem, pokud se tato volba v programu nachází.")
            tips.SetToolTip(BOk, "Ukončí a uloží nastavení.")

            Dim nastZpr As New ZpracNast

            ' The ini values are applied before the connection values, and LoadIni receives the
            ' Hide_Sql value that ShowIn set.
            RozdelIni(nastZpr.LoadIni(Hide_Sql))

            RozdelNast(nastZpr.LoadNast())

            ' The login fields are set here again, because RozdelNast may leave ChBNeMicrosoftPass
            ' unchanged and so not trigger its CheckedChanged handler.
            If ChBNeMicrosoftPass.Checked Then
                TBNameAdmin.Enabled = True
                TBPassAdmin.Enabled = True
            Else
                TBNameAdmin.Enabled = False
                TBPassAdmin.Enabled = False
            End If
        End Sub

        Private Sub TBPathPohoda_Leave(sender As Object, e As EventArgs) Handles TBPathPohoda.Leave
            ' Only checks that the folder exists. An empty box is accepted, and a missing folder
            ' triggers a warning and reselects the box but keeps the text.
            If TBPathPohoda.Text <> "" Then
                If IO.Directory.Exists(TBPathPohoda.Text) Then
                Else
                    MessageBox.Show("Zadaná cesta neexistuje.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TBPathPohoda.Select()
                End If
            End If
        End Sub

    End Class
