''' <summary>
''' A picker dialog for "předkontace" records. ShowIn fills the list from a two-dimensional array
''' and opens the form modally, and Load adds the column headers once and attaches the column
''' sorter. Typing in the search box highlights rows whose column, chosen by the radio buttons,
''' contains the text. Enter, a double-click or OK raises CloseFormOk with "Kód - Popis" of the
''' first selected row, and closing the form by any route raises CloseForm.
''' </summary>
Public Class ViewPredKont
    Public Event CloseFormOk(ByVal predkontace As String) ' událost, která vnějšímu světu oznámí, že uzavírám
    Public Event CloseForm() ' událost, která vnějšímu světu oznámí, že uzavírám
    Private Sub ViewPredKont_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Form se uzavírá - vyvolá událost CloseForm
        RaiseEvent CloseForm()
    End Sub

    ''' <summary>
    ''' Created in Load; ColumnClick reads it, so Load must run before any header click.
    ''' </summary>
    Private lvwColumnSorter As ListViewColumnSorter
    ''' <summary>
    ''' Clears the selection and resets colours on every row, then selects and paints blue each row
    ''' whose chosen column contains the search text, ignoring case. Název searches Popis (subitem
    ''' 2), Debit subitem 3, Kredit subitem 4, and anything else searches Kód (subitem 1). For
    ''' example, "311" with Debit checked marks every row whose Debit contains 311. Empty text
    ''' matches nothing, so it only clears.
    ''' </summary>
    Private Sub Hledej()

        With LVPredKont
            .SelectedItems.Clear()
            .HideSelection = False
            For i As Integer = 0 To .Items.Count - 1
                .Items(i).BackColor = SystemColors.Window
                .Items(i).ForeColor = SystemColors.WindowText
                If RBNazev.Checked = True Then
                    If .Items(i).SubItems(2).Text.ToLower.Contains(TBHledej.Text.ToLower) = True And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                ElseIf RBDebit.Checked = True Then
                    If .Items(i).SubItems(3).Text.ToLower.Contains(TBHledej.Text.ToLower) = True And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                ElseIf RBKredit.Checked = True Then
                    If .Items(i).SubItems(4).Text.ToLower.Contains(TBHledej.Text.ToLower) = True And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                Else
                    If .Items(i).SubItems(1).Text.ToLower.Contains(TBHledej.Text.ToLower) = True And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                End If
            Next
            ' The first selected row in list order is scrolled into view; several matches stay
            ' selected together.
            If .SelectedItems.Count <> 0 Then .SelectedItems(0).EnsureVisible()
            .HideSelection = True
        End With
        TBHledej.Focus()
    End Sub
    ''' <summary>
    ''' Returns an empty string when nothing is selected. Here Close runs first, so CloseForm
    ''' reaches listeners before CloseFormOk, the reverse of the OK button and double-click.
    ''' </summary>
    Public Sub Vyber()
        'Výběr předkontace - odeslání
        Dim sPredkontace As String = "" ' Return hodnota
        If LVPredKont.SelectedItems.Count > 0 Then sPredkontace = LVPredKont.SelectedItems(0).SubItems.Item(1).Text + " - " + LVPredKont.SelectedItems(0).SubItems.Item(2).Text
        Me.Close()
        RaiseEvent CloseFormOk(sPredkontace)
    End Sub
    ''' <summary>
    ''' The search re-runs on every key release, including Enter, so Enter picks the first match of
    ''' the current text.
    ''' </summary>
    Private Sub TBHledej_KeyUp(sender As Object, e As KeyEventArgs) Handles TBHledej.KeyUp
        Call Hledej()
        If e.KeyCode = Keys.Enter Then
            Call Vyber()
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub LVPredKont_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LVPredKont.MouseDoubleClick
        'vybrání předkontace a odeslání
        Dim sPredkontace As String = "" ' Return hodnota
        If LVPredKont.SelectedItems.Count() > 0 Then sPredkontace = LVPredKont.SelectedItems(0).SubItems.Item(1).Text + " - " + LVPredKont.SelectedItems(0).SubItems.Item(2).Text
        ' odešle vybranou (dvojkliknutím) předkontaci a zavře okno
        RaiseEvent CloseFormOk(sPredkontace)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Re-applies the highlighting when the window regains focus with text still in the search box.
    ''' </summary>
    Private Sub ViewPredKont_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If TBHledej.Text <> "" Then Hledej()
        TBHledej.Select()
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips its order; a different column starts ascending.
    ''' </summary>
    Private Sub LVPredKont_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles LVPredKont.ColumnClick
        If e.Column = lvwColumnSorter.SortColumn Then
            If lvwColumnSorter.Order = SortOrder.Ascending Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If
        ' Provede řazení pomocí metody Sort() ListView
        LVPredKont.Sort()
    End Sub

    Private Sub ViewPredKont_Load(sender As Object, e As EventArgs) Handles Me.Load
        LPocet.Text = "0"
        'Nastaví nadpis sloupců
        If LVPredKont.Columns.Count = 0 Then ' pro vložení jen jednou
            LVPredKont.Columns.Add("Id", 50)
            LVPredKont.Columns.Add("Kód", 100)
            LVPredKont.Columns.Add("Popis", 250)
            LVPredKont.Columns.Add("Debit", 80)
            LVPredKont.Columns.Add("Kredit", 80)
            LVPredKont.Columns.Add("Agenda", 80)
            LVPredKont.View = View.Details
        End If

        'Vyvoření instance , která bude použita pro seřazení ListView
        lvwColumnSorter = New ListViewColumnSorter()

        'Přiřazení instance k ListView
        LVPredKont.ListViewItemSorter = lvwColumnSorter
        ' ShowIn adds the items before ShowDialog raises Load, so this count reflects the loaded
        ' records.
        LPocet.Text = LVPredKont.Items.Count
        ' Only Číslo and Název are tested, so a checked Debit or Kredit is also switched to Název.
        ' Checking it fires RBNazev_CheckedChanged, which clears the search box.
        If RBCislo.Checked = False And RBNazev.Checked = False Then RBNazev.Checked = True
    End Sub

    ''' <summary>
    ''' p2d is late-bound and read as fields by records: index 0 to 5 give Id, Kód, Popis, Debit,
    ''' Kredit and Agenda, and GetLength(1) is the record count. Records whose Id is Nothing are
    ''' skipped, so a 6×3 array with p2d(0,2) empty shows two rows. ShowDialog blocks until the form
    ''' closes.
    ''' </summary>
    Public Sub ShowIn(p2d As Object)
        'naplnění ListView záznamy
        Dim liRecord As ListViewItem

        LVPredKont.Items.Clear() 'smazání ListView
        'Filtr ruším
        TBHledej.Text = ""
        liRecord = New ListViewItem
        For i = 0 To p2d.getLength(1) - 1 Step 1
            If IsNothing(p2d(0, i)) = False Then
                liRecord = LVPredKont.Items.Add(p2d(0, i))
                liRecord.SubItems.Add(p2d(1, i))
                liRecord.SubItems.Add(p2d(2, i))
                liRecord.SubItems.Add(p2d(3, i))
                liRecord.SubItems.Add(p2d(4, i))
                liRecord.SubItems.Add(p2d(5, i))
            End If
        Next
        ShowDialog()
    End Sub

    ''' <summary>
    ''' Raises CloseFormOk before closing, so listeners get the selection before CloseForm.
    ''' </summary>
    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        'Tlačítko Ok - odeslání předkontace
        Dim sPredkontace As String = "" ' Return hodnota
        If LVPredKont.SelectedItems.Count > 0 Then sPredkontace = LVPredKont.SelectedItems(0).SubItems.Item(1).Text + " - " + LVPredKont.SelectedItems(0).SubItems.Item(2).Text
        RaiseEvent CloseFormOk(sPredkontace)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling as the search box, but without re-running the search.
    ''' </summary>
    Private Sub LVPredKont_KeyUp(sender As Object, e As KeyEventArgs) Handles LVPredKont.KeyUp
        If e.KeyCode = Keys.Enter Then
            Call Vyber()
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each radio handler empties the search box, and Hledej then only resets the colours and
    ''' selection; the caret goes back to the start.
    ''' </summary>
    Private Sub RBNazev_CheckedChanged(sender As Object, e As EventArgs) Handles RBNazev.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBCislo_CheckedChanged(sender As Object, e As EventArgs) Handles RBCislo.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBDebit_CheckedChanged(sender As Object, e As EventArgs) Handles RBDebit.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBKredit_CheckedChanged(sender As Object, e As EventArgs) Handles RBKredit.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub
End Class
