''' <summary>
''' A modal picker lists rows from a two-dimensional array in a three-column ListView and returns
''' the second column of the chosen row through CloseFormOk. ShowIn fills the list and opens the
''' form; Load then adds columns if none exist, attaches the column sorter and makes sure one radio
''' button is checked. Each key release in TBHledej reruns Hledej, which highlights matching rows.
''' Enter, double-click or BOk raise CloseFormOk and then close, while Escape closes without it.
''' Every close also raises CloseForm from FormClosed, so a confirmed choice always raises
''' CloseFormOk before CloseForm.
''' </summary>
Public Class ViewStrediska
    Private lvwColumnSorter As ListViewColumnSorter
    Public Event CloseFormOk(ByVal sklad As String)
    Public Event CloseForm()

    Private Sub ViewStrediska_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent CloseForm()
    End Sub

    Private Sub Hledej()
        With Me.LVStrediska

            ' Matching is rebuilt from scratch on each call, so several rows may end up selected
            ' at once; HideSelection is turned off only while matches are marked.
            .SelectedItems.Clear()
            .HideSelection = False

            Dim ix As Integer

            For ix = 0 To .Items.Count - 1

                .Items(ix).BackColor = SystemColors.Window
                .Items(ix).ForeColor = SystemColors.WindowText

                If Me.RBNazev.Checked Then
                    ' Matching is a case-insensitive substring test on column 2 (column 1 below),
                    ' so "ab" matches "Sklad AB"; empty search text marks nothing and just resets
                    ' the colours.
                    If .Items(ix).SubItems(2).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(ix).Selected = True
                        .Items(ix).ForeColor = Color.White
                        .Items(ix).BackColor = Color.Blue
                    End If
                Else
                    If .Items(ix).SubItems(1).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(ix).Selected = True
                        .Items(ix).ForeColor = Color.White
                        .Items(ix).BackColor = Color.Blue
                    End If
                End If

            Next
            ' Only the first match is scrolled into view; focus then returns to the search box so
            ' typing can continue.
            If .SelectedItems.Count <> 0 Then .SelectedItems(0).EnsureVisible()
            .HideSelection = True
            TBHledej.Focus()
        End With
    End Sub

    Private Sub Vyber()
        Dim stredisko As String = ""

        If Me.LVStrediska.SelectedItems.Count > 0 Then
            ' An empty string is still raised through CloseFormOk when nothing is selected, so
            ' handlers must treat "" as no choice.
            stredisko = Me.LVStrediska.SelectedItems.Item(0).SubItems.Item(1).Text
        End If

        RaiseEvent CloseFormOk(stredisko)
        Me.Close()
    End Sub

    Private Sub TBHledej_KeyUp(sender As Object, e As KeyEventArgs) Handles TBHledej.KeyUp
        Hledej()
        ' Hledej runs before the Enter check, so the value returned comes from the selection for
        ' the current search text.
        If e.KeyCode = Keys.Enter Then Vyber()
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub LVStrediska_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LVStrediska.MouseDoubleClick
        Dim stredisko As String = ""

        If Me.LVStrediska.SelectedItems.Count > 0 Then
            stredisko = Me.LVStrediska.SelectedItems.Item(0).SubItems.Item(1).Text
        End If

        RaiseEvent CloseFormOk(stredisko)
        Me.Close()
    End Sub

    Private Sub ViewStrediska_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ' Reapplies the highlight when the form regains focus with search text still present.
        If TBHledej.Text <> "" Then Hledej()
        TBHledej.Select()
    End Sub

    Private Sub LVStrediska_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles LVStrediska.ColumnClick
        ' Determine if clicked column is already the column that is being sorted.
        If (e.Column = lvwColumnSorter.SortColumn) Then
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
        Me.LVStrediska.Sort()


    End Sub

    Private Sub ViewStrediska_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With Me.LVStrediska
            Me.LPocet.Text = "0"

            ' Columns are only added when the list has none, so existing columns are neither
            ' replaced nor duplicated.
            If .Columns.Count = 0 Then
                .Columns.Add("Id", 50)
                .Columns.Add("Stredisko", 100)
                .Columns.Add("Název", 120)
                .View = View.Details
            End If
            lvwColumnSorter = New ListViewColumnSorter()
            .ListViewItemSorter = lvwColumnSorter
            Me.LPocet.Text = Me.LVStrediska.Items.Count

            ' Setting RBNazev here fires its CheckedChanged, which clears the search box.
            If Me.RBCislo.Checked = False And Me.RBNazev.Checked = False Then
                Me.RBNazev.Checked = True
            End If

        End With

    End Sub

    Sub ShowIn(p2d)

        With Me

            .LVStrediska.Items.Clear()
            .TBHledej.Text = ""

            Dim lvi As New ListViewItem

            ' p2d is indexed as (column, row): the second dimension gives the row count, and a row
            ' whose first cell is Nothing is skipped; a 3×5 array yields at most five items.
            For i = 0 To p2d.getLength(1) - 1

                If Not IsNothing(p2d(0, i)) Then
                    lvi = .LVStrediska.Items.Add(p2d(0, i))
                    lvi.SubItems.Add(p2d(1, i))
                    lvi.SubItems.Add(p2d(2, i))
                End If

            Next

            ' ShowDialog blocks, so ShowIn returns only after the form has closed and its events
            ' have been raised.
            .ShowDialog()

        End With

    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        Dim stredisko As String = ""
        If Me.LVStrediska.SelectedItems.Count > 0 Then
            stredisko = Me.LVStrediska.SelectedItems.Item(0).SubItems.Item(1).Text
        End If

        RaiseEvent CloseFormOk(stredisko)
        Me.Close()


    End Sub

    Private Sub LVStrediska_KeyUp(sender As Object, e As KeyEventArgs) Handles LVStrediska.KeyUp
        If e.KeyCode = Keys.Enter Then Vyber()
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub RBNazev_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBNazev.CheckedChanged
        ' Switching the search column clears the text, which leaves every row unmarked.
        Me.TBHledej.Text = ""
        Me.Hledej()
        Me.TBHledej.Select(0, 0)


    End Sub

    Private Sub RBCislo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBCislo.CheckedChanged
        Me.TBHledej.Text = ""
        Me.Hledej()
        Me.TBHledej.Select(0, 0)
    End Sub

End Class
