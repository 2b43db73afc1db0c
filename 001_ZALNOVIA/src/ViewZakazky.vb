''' <summary>
''' Shows a list of rows (Id, number, name) passed in as a two-dimensional array and lets the user
''' search them by name or by number, highlighting every match. ShowIn fills the list and opens the
''' form modally, and Load then sets up the columns, the sorter and the item count. Enter, the OK
''' button or a double-click raises CloseFormOk with the number column of the first selected row, or
''' an empty string when nothing is selected, and then closes the form. Every close, including
''' Escape, also raises CloseForm from FormClosed, so a confirmed pick raises CloseFormOk first and
''' CloseForm after it.
''' </summary>
Public Class ViewZakazky
    ' vyvolá event na hlavní form
    Public Event CloseFormOk(sklad As String)
    Public Event CloseForm()

    ''' <summary>
    ''' Created in Load, so column clicks and sorting depend on Load having run first.
    ''' </summary>
    Private lvwColumnSorter As ListViewColumnSorter

    Private Sub ViewZakazky_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent CloseForm()
    End Sub

    ''' <summary>
    ''' Resets the colours of all rows and then selects and colours every row whose name column
    ''' (Název mode) or number column (Číslo mode) contains the search text, ignoring case. An empty
    ''' search text matches nothing, so it only clears the highlights.
    ''' </summary>
    Private Sub Hledej()
        With LVZakazky
            .SelectedItems.Clear()
            .HideSelection = False
            For i = 0 To .Items.Count - 1
                .Items(i).BackColor = SystemColors.Window
                .Items(i).ForeColor = SystemColors.WindowText
                If RBNazev.Checked Then
                    If .Items(i).SubItems(2).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        ' najde prvni shodu atributu
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                Else
                    If .Items(i).SubItems(1).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        ' najde prvni shodu atributu
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White
                        .Items(i).BackColor = Color.Blue
                    End If
                End If

            Next
            ' For example, searching "ab" in name mode across "Abc", "Dab" and "Xyz" marks the
            ' first two, and the list scrolls to the first of them.
            If .SelectedItems.Count <> 0 Then .SelectedItems(0).EnsureVisible()
            .HideSelection = True
        End With
        TBHledej.Focus()
    End Sub

    Private Sub Vyber()
        Dim zakazka As String
        zakazka = ""
        ' Count is used as a Boolean here, so zero selected rows leaves the result as an empty
        ' string.
        If LVZakazky.SelectedItems.Count Then zakazka = LVZakazky.SelectedItems(0).SubItems(1).Text
        RaiseEvent CloseFormOk(zakazka)

        Me.Close()
    End Sub

    Private Sub TBHledej_KeyUp(sender As Object, e As KeyEventArgs) Handles TBHledej.KeyUp
        ' Runs the search on every key release, so the highlights follow the text as it is typed
        ' before Enter picks a row.
        Hledej()
        If e.KeyCode = Keys.Enter Then
            ' Vybere nalezene objednavky

            Vyber()
        End If
        If e.KeyCode = Keys.Escape Then
            ' Closes without raising CloseFormOk, so only CloseForm reaches the listener.
            Me.Close()
        End If
    End Sub

    Private Sub LVZakazky_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LVZakazky.MouseDoubleClick
        Dim zakazka As String
        zakazka = ""
        ' ListView MouseDoubleClick
        If LVZakazky.SelectedItems.Count Then zakazka = LVZakazky.SelectedItems(0).SubItems(1).Text
        RaiseEvent CloseFormOk(zakazka)
        Me.Close()
    End Sub

    Private Sub ViewZakazky_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Reapplies the highlights when the form gets focus again and the search box still holds
        ' text.
        If TBHledej.Text <> "" Then
            Call Me.Hledej()
        End If

        TBHledej.Select()

    End Sub

    Private Sub LVZakazky_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles LVZakazky.ColumnClick

        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If lvwColumnSorter.Order = SortOrder.Ascending Then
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
        LVZakazky.Sort()

    End Sub

    Private Sub ViewZakazky_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With LVZakazky
            ' Adds the three columns only when none were defined in the designer, so loading the
            ' form again does not duplicate them.
            If .Columns.Count = 0 Then

                .Columns.Add("Id", 50)
                .Columns.Add("Číslo", 100)
                .Columns.Add("Název", 200)
                .View = View.Details
            End If
        End With
        LPocet.Text = "0"

        'Create an instance of a ListView column sorter and assign it 
        'to the ListView control. 
        lvwColumnSorter = New ListViewColumnSorter()
        Me.LVZakazky.ListViewItemSorter = lvwColumnSorter

        ' ShowIn fills the items before calling ShowDialog, so the count here already covers the
        ' loaded rows.
        LPocet.Text = LVZakazky.Items.Count
        ' Defaults to searching by name when neither option is set.
        If RBCislo.Checked = False And RBNazev.Checked = False Then RBNazev.Checked = True
    End Sub

    Public Sub ShowIn(p2d As Object)
        LVZakazky.Items.Clear()
        TBHledej.Text = ""
        Dim item As New ListViewItem
        ' The second dimension indexes the records, and for each record the first index holds Id,
        ' number and name in slots 0, 1 and 2. The calls are late-bound on Object.
        For i = 0 To p2d.getLength(1) - 1  ' měly by být 3 řádky
            ' Skips records whose Id slot is Nothing.
            If Not IsNothing(p2d(0, i)) Then      ' pokud existuje sloupec
                item = LVZakazky.Items.Add(p2d(0, i))
                item.SubItems.Add(p2d(1, i))
                item.SubItems.Add(p2d(2, i))
            End If
        Next
        Call Me.ShowDialog()
    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        Dim zakazka As String
        zakazka = ""
        If LVZakazky.SelectedItems.Count Then zakazka = LVZakazky.SelectedItems(0).SubItems(1).Text
        RaiseEvent CloseFormOk(zakazka)
        Me.Close()
    End Sub

    Private Sub LVZakazky_KeyUp(sender As Object, e As KeyEventArgs) Handles LVZakazky.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Vybere nalezene objednavky

            Vyber()
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub RBNazev_CheckedChanged(sender As Object, e As EventArgs) Handles RBNazev.CheckedChanged
        ' Clearing the text and searching again removes the highlights left from the other mode.
        ' Switching the option fires this handler and RBCislo's handler together.
        TBHledej.Text = ""
        Call Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBCislo_CheckedChanged(sender As Object, e As EventArgs) Handles RBCislo.CheckedChanged
        TBHledej.Text = ""
        Call Hledej()
        TBHledej.Select(0, 0)
    End Sub
End Class
