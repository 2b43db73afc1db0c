Public Class ViewSklady


    Public Event CloseFormOk(ByVal sklad As String)
    Public Event CloseForm()

    ''' <summary>
    ''' Raised on every close, including after CloseFormOk.
    ''' </summary>
    Private Sub ViewSklady_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent CloseForm()
    End Sub


    ''' <summary>
    ''' Resets every row's colours, then selects and colours blue each row whose text contains the
    ''' search text, ignoring case. Empty search text matches nothing, so all rows end up plain and
    ''' unselected.
    ''' </summary>
    Private Sub Hledej()
        With LVSklady
            .SelectedItems.Clear()          'old vybrane odstranim ze seznamu
            .HideSelection = False

            ' Column 1 holds the warehouse code and column 2 the description, matching the columns
            ' added in Load.
            For i = 0 To .Items.Count - 1
                .Items(i).BackColor = SystemColors.Window              'neznaceny radek standard background
                .Items(i).ForeColor = SystemColors.WindowText          'neznaceny radek standard foreground

                If RBNazev.Checked Then         'hledat v nazev pokud je policko zasktnute
                    If .Items(i).SubItems(2).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then          'prochazim sloupec s nazvem a zjistuji, jestli obsahuje hledanou cast retezce
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White                                   'nastaveni specialni barvy pro vybrane
                        .Items(i).BackColor = Color.Blue
                    End If
                Else
                    If .Items(i).SubItems(1).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then          'prochazim sloupec s cislem a zjistuji, jestli obsahuje hledanou cast retezce
                        .Focus()
                        .Items(i).Selected = True
                        .Items(i).ForeColor = Color.White                                   'nastaveni specialni barvy pro vybrane
                        .Items(i).BackColor = Color.Blue
                    End If
                End If

            Next

            ' Several rows may match; only the first selected one is scrolled into view, and that
            ' same row is the one returned on Enter.
            If .SelectedItems.Count <> 0 Then
                .SelectedItems(0).EnsureVisible()       'zviditelnit vybrany
            End If
            .HideSelection = True

        End With

        TBHledej.Focus()
    End Sub

    ''' <summary>
    ''' Closing first raises FormClosed, so the caller receives CloseForm before CloseFormOk here.
    ''' With OK or double-click the order is the other way round.
    ''' </summary>
    Public Sub Vyber()
        Dim sklad As String = ""
        ' With nothing selected, an empty code is reported.
        If LVSklady.SelectedItems.Count > 0 Then
            sklad = LVSklady.SelectedItems(0).SubItems(1).Text
        End If

        Me.Close()              'zavru okno
        RaiseEvent CloseFormOk(sklad)       'vyvolam event s hodnotou jmena vybraneho skladu
    End Sub


    Private Sub TBHledej_KeyUp(sender As Object, e As KeyEventArgs) Handles TBHledej.KeyUp
        ' The search runs before the key is checked, so Enter picks the first match of the text as
        ' typed.
        Hledej()                                        'prohledani listview

        If e.KeyCode = Keys.Enter Then Vyber()          'odbaveni stisk enter
        ' Escape only closes, so just CloseForm is reported.
        If e.KeyCode = Keys.Escape Then Me.Close()      'odbaveni stisk escape
    End Sub

    Private Sub LVSklady_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LVSklady.MouseDoubleClick
        Dim sklad As String = ""
        If LVSklady.SelectedItems.Count > 0 Then
            sklad = LVSklady.SelectedItems(0).SubItems(1).Text
        End If

        RaiseEvent CloseFormOk(sklad)       'vyvolam event s hodnotou jmena vybraneho skladu
        Me.Close()              'zavru okno
    End Sub

    Private Sub ViewSklady_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If TBHledej.Text <> "" Then                 'hodnotu fetech hledat,
            Hledej()                                'prohledej listview
        End If
        TBHledej.Select()
    End Sub


    Private lvwColumnSorter As ListViewColumnSorter

    Private Sub LVSklady_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles LVSklady.ColumnClick
        ' Clicking the same column again flips the direction; a new column always starts
        ' ascending.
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
        LVSklady.Sort()
    End Sub

    Private Sub ViewSklady_Load(sender As Object, e As EventArgs) Handles Me.Load
        LPocet.Text = "0"

        'naplneni sloupcu listview s vypisem skladu
        If LVSklady.Columns.Count = 0 Then
            LVSklady.Columns.Add("Id", 50)
            LVSklady.Columns.Add("Sklad", 100)
            LVSklady.Columns.Add("Popis", 120)
            LVSklady.View = View.Details
        End If

        lvwColumnSorter = New ListViewColumnSorter()
        ' Assign the ListView to this sorting object.
        Me.LVSklady.ListViewItemSorter = Me.lvwColumnSorter

        LPocet.Text = LVSklady.Items.Count

        ' Checking RBNazev here runs its CheckedChanged handler, which clears the search.
        If RBCislo.Checked = False And RBNazev.Checked = False Then         'pokud zadny radiobutton neni zakrtly, tak nastavit defaultni hledat popis
            RBNazev.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' p2d is indexed (field, row): 0 = id, 1 = code, 2 = description. Rows with no id are skipped.
    ''' This blocks until the dialog closes.
    ''' </summary>
    Public Sub ShowIn(ByVal p2d)
        LVSklady.Items.Clear()

        TBHledej.Text = ""

        Dim lvi As ListViewItem = New ListViewItem
        For i = 0 To p2d.getLength(1) - 1
            If Not IsNothing(p2d(0, i)) Then
                lvi = LVSklady.Items.Add(p2d(0, i))                                            'id skladu
                lvi.SubItems.Add(p2d(1, i))                                                     'nazev skladu
                lvi.SubItems.Add(p2d(2, i))                                                     'popis skladu
            End If
        Next

        Me.ShowDialog()

    End Sub


    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        Dim sklad As String = ""
        If LVSklady.SelectedItems.Count > 0 Then
            sklad = LVSklady.SelectedItems(0).SubItems(1).Text
        End If

        RaiseEvent CloseFormOk(sklad)       'vyvolam event s hodnotou jmena vybraneho skladu
        Me.Close()              'zavru okno
    End Sub

    Private Sub LVSklady_KeyUp(sender As Object, e As KeyEventArgs) Handles LVSklady.KeyUp

        If e.KeyCode = Keys.Enter Then Vyber()          'odbaveni stisk enter
        If e.KeyCode = Keys.Escape Then Me.Close()      'odbaveni stisk escape
    End Sub

    ''' <summary>
    ''' Changing the choice fires this for both buttons, so the search is cleared and rerun twice.
    ''' </summary>
    Private Sub RBNazev_CheckedChanged(sender As Object, e As EventArgs) Handles RBNazev.CheckedChanged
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
