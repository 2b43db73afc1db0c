''' <summary>
''' A modal picker that shows address records in a list, lets the user filter them by one chosen
''' column and sort them by clicking a header, and reports the company text of the selected row to
''' the caller. The caller subscribes to the events and then calls ShowIn, which fills the list
''' before showing the dialog. Load then adds the columns if needed, sets the sorter and the default
''' search column. Hledej marks and selects every matching row. Enter, double-click or OK raise
''' CloseFormOk before closing. Every close, Escape included, raises CloseForm from FormClosed.
''' </summary>
Public Class ViewAdresa
    Public Event CloseFormOk(ByVal firma As String)
    Public Event CloseForm()
    Dim lvwColumnSorter As ListViewColumnSorter

    ' Uzavření formuláře
    Private Sub ViewAdresa_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        RaiseEvent CloseForm()
    End Sub

    ' Hledání textu
    Private Sub Hledej()
        ' Every row is first reset to the normal colours, so only the current text's matches stay
        ' highlighted. An empty search text matches nothing and just clears the highlight.
        With LVAdr
            .SelectedItems.Clear()
            .HideSelection = False
            For i As Integer = 0 To .Items.Count - 1
                .Items(i).BackColor = SystemColors.Window
                .Items(i).ForeColor = SystemColors.WindowText
                ' The checked radio button picks the sub-item to search: Jmeno uses 2, IC 3, Ulice
                ' 4 and Mesto 5, and anything else, such as Firma, uses 1. For example, "pra"
                ' under Mesto marks every row whose city contains "pra" in any letter case.
                If RBJmeno.Checked Then
                    If .Items(i).SubItems(2).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                ElseIf RBIC.Checked Then
                    If .Items(i).SubItems(3).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                ElseIf RBUlice.Checked Then
                    If .Items(i).SubItems(4).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                ElseIf RBMesto.Checked Then
                    If .Items(i).SubItems(5).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                Else
                    If .Items(i).SubItems(1).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                End If
            Next
            ' Several rows may be selected, and the first in current list order is scrolled into
            ' view.
            If .SelectedItems.Count <> 0 Then
                .SelectedItems(0).EnsureVisible()
            End If
            ' Focus goes back to the search box so typing can go on after the list took focus for
            ' a match.
            .HideSelection = True
            TBHledej.Focus()
        End With
    End Sub
    ''' <summary>
    ''' Returns the company text (sub-item 1) of the first selected row, or an empty string if
    ''' nothing is selected. The event is raised before Close, so listeners get the value before
    ''' CloseForm.
    ''' </summary>
    Public Sub Vyber()
        Dim firma As String = ""
        If LVAdr.SelectedItems.Count > 0 Then firma = LVAdr.SelectedItems(0).SubItems(1).Text
        RaiseEvent CloseFormOk(firma)
        Me.Close()
    End Sub

    Private Sub TBHledej_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TBHledej.KeyUp
        ' The search runs on every key release, Enter included, so Enter picks from the rows
        ' matching the full text.
        Hledej()
        If e.KeyCode = Windows.Forms.Keys.Enter Then Vyber()
        ' Escape closes without CloseFormOk, so listeners only get CloseForm.
        If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()
    End Sub

    Private Sub LVAdr_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LVAdr.MouseDoubleClick
        Dim firma As String = ""
        If LVAdr.SelectedItems.Count > 0 Then firma = LVAdr.SelectedItems(0).SubItems(1).Text
        RaiseEvent CloseFormOk(firma)
        Me.Close()
    End Sub

    Private Sub ViewAdresa_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Re-applies the highlight when the form regains focus, since another window may have
        ' changed the selection.
        If TBHledej.Text <> "" Then Hledej()
        TBHledej.Select()
    End Sub

    Private Sub LVAdr_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles LVAdr.ColumnClick
        ' A click on the already sorted column flips the direction. A click on another column
        ' starts that column ascending.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If
        ' Perform the sort with these new sort options.
        LVAdr.Sort()
    End Sub

    Private Sub ViewAdresa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Columns are added only when the designer defined none. Their order matches the sub-item
        ' indexes used by Hledej and Vyber.
        If LVAdr.Columns.Count = 0 Then
            LVAdr.Columns.Add("Id", 50)
            LVAdr.Columns.Add("Firma", 120)
            LVAdr.Columns.Add("Jméno", 120)
            LVAdr.Columns.Add("IČ", 80)
            LVAdr.Columns.Add("Ulice", 130)
            LVAdr.Columns.Add("Město", 130)
            LVAdr.View = View.Details
        End If
        LPocet.Text = "0"

        ' Create an instance of a ColumnHeader sorter and assign it
        ' to the ListView control.
        lvwColumnSorter = New ListViewColumnSorter()
        LVAdr.ListViewItemSorter = lvwColumnSorter

        ' Items were already added by ShowIn before the dialog loaded, so this shows the row
        ' count.
        LPocet.Text = LVAdr.Items.Count
        ' Checking Firma raises its CheckedChanged handler, which clears the search text and runs
        ' Hledej.
        If Not RBFirma.Checked And Not RBJmeno.Checked And Not RBIC.Checked And Not RBUlice.Checked And Not RBMesto.Checked Then RBFirma.Checked = True
    End Sub

    Sub ShowIn(ByVal p2d As Object)
        LVAdr.Items.Clear()
        TBHledej.Text = ""
        Dim item As New ListViewItem
        ' The array is late bound and indexed as (field, row). The second dimension gives the row
        ' count, and fields 0 to 5 fill the six columns. Rows whose field 0 is Nothing are
        ' skipped.
        For i = 0 To p2d.getLength(1) - 1
            If Not IsNothing(p2d(0, i)) Then
                item = LVAdr.Items.Add(p2d(0, i))
                item.SubItems.Add(p2d(1, i))
                item.SubItems.Add(p2d(2, i))
                item.SubItems.Add(p2d(3, i))
                item.SubItems.Add(p2d(4, i))
                item.SubItems.Add(p2d(5, i))
            End If
        Next
        ' Blocks until the dialog closes, so the events fire before ShowIn returns.
        Me.ShowDialog()
    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        Dim firma As String = ""
        If LVAdr.SelectedItems.Count > 0 Then firma = LVAdr.SelectedItems(0).SubItems(1).Text
        RaiseEvent CloseFormOk(firma)
        Me.Close()
    End Sub

    Private Sub LVAdr_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles LVAdr.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Enter Then Vyber()
        If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()
    End Sub

    Private Sub RBFirma_CheckedChanged(sender As Object, e As System.EventArgs) Handles RBFirma.CheckedChanged
        ' Switching radio buttons raises CheckedChanged for both the unchecked and the checked
        ' button. Clearing the text makes Hledej only remove old highlights, and the caret goes
        ' back to the start.
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBJmeno_CheckedChanged(sender As Object, e As System.EventArgs) Handles RBJmeno.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBIC_CheckedChanged(sender As Object, e As System.EventArgs) Handles RBIC.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBUlice_CheckedChanged(sender As Object, e As System.EventArgs) Handles RBUlice.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBMesto_CheckedChanged(sender As Object, e As System.EventArgs) Handles RBMesto.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

End Class
