''' <summary>
''' Shows a list of file names in a four-column list view, splitting each name on underscores into a
''' timestamp, a device code marked by a leading "#", an identifier marked by "$", and the full
''' name. Typing in the search box highlights every row whose date or device column, chosen by the
''' two radio buttons, contains the typed text, ignoring case. Enter, double-click or OK writes the
''' first selected row's full name into Hlavni.selFile and closes the form, while BVse writes "vse"
''' instead. On close, Hlavni is enabled and selected again.
''' </summary>
Public Class ViewFile
    Private listSpecFile As List(Of String)
    Private lvwColumnSorter As ListViewColumnSorter

    Public Sub New(ByVal specFile As List(Of String), bVse_visible As Boolean)

        ' This call is required by the designer.
        InitializeComponent()
        listSpecFile = specFile
        BVse.Visible = bVse_visible
    End Sub
    Private Sub ViewFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LVFile.Columns.Add("Datum", 120)
        LVFile.Columns.Add("Zařízení", 80)
        LVFile.Columns.Add("Identifikace", 100)
        LVFile.Columns.Add("Název souboru", 380)
        LVFile.View = View.Details
        ' DejRow always returns four entries, so every guard below holds and each name yields one
        ' row with all four columns filled.
        Dim dItemi As New ListViewItem
        For i As Integer = 0 To listSpecFile.Count - 1
            Dim listReco As List(Of String) = DejRow(listSpecFile(i))
            If listReco.Count > 0 Then dItemi = LVFile.Items.Add(DejDatTime(listReco(0)))
            If listReco.Count > 1 Then dItemi.SubItems.Add(listReco(1))
            If listReco.Count > 2 Then dItemi.SubItems.Add(listReco(2))
            If listReco.Count > 3 Then dItemi.SubItems.Add(listReco(3))
        Next

        ' Create an instance of a ColumnHeader sorter class and assign it 
        ' to the ListView control.
        lvwColumnSorter = New ListViewColumnSorter(1)
        ' Assigning the sorter makes the list view use it both now and on every later Sort call
        ' from the column-click handler.
        LVFile.ListViewItemSorter = lvwColumnSorter
        ' The count is converted implicitly to text for the label.
        LPocFile.Text = LVFile.Items.Count
        ' Checking RBDatum here raises its CheckedChanged handler, which clears the search box and
        ' resets row colors.
        If RBDatum.Checked = False And RBZarizeni.Checked = False Then
            RBDatum.Checked = True
        End If


    End Sub
    ''' <summary>
    ''' Inserts separators into a digit run by fixed positions, e.g. "12345678901234" becomes
    ''' "1234.56.78 90:12:34". Shorter input is cut at the last complete field, so fewer than four
    ''' characters give "".
    ''' </summary>
    Private Function DejDatTime(dat As String) As String
        Dim nDat As String = ""
        If dat.Length > 3 Then nDat = dat.Substring(0, 4)
        If dat.Length > 5 Then nDat = nDat + "." + dat.Substring(4, 2)
        If dat.Length > 7 Then nDat = nDat + "." + dat.Substring(6, 2)
        If dat.Length > 9 Then nDat = nDat + " " + dat.Substring(8, 2)
        If dat.Length > 11 Then nDat = nDat + ":" + dat.Substring(10, 2)
        If dat.Length > 13 Then nDat = nDat + ":" + dat.Substring(12, 2)
        Return nDat
    End Function
    ''' <summary>
    ''' For "123_#AB_$X9.txt", the result is "123", "AB", "X9.txt" and the full name. The first
    ''' field is kept only when it is numeric and the name contains an underscore. If several
    ''' segments carry "#" or "$", the last one wins.
    ''' </summary>
    Private Function DejRow(nazFile As String) As List(Of String)
        Dim ls As New List(Of String)
        Dim split As String() = nazFile.Split({"_"c})
        If split.Length > 1 Then
            If IsNumeric(split(0)) = True Then
                ls.Add(split(0))
            Else
                ls.Add("")
            End If
        Else
            ls.Add("")
        End If
        Dim zarizeni As String = ""
        For i As Integer = 0 To split.Length - 1
            If split(i).Length > 0 AndAlso split(i).Substring(0, 1) = "#" Then
                zarizeni = split(i).Substring(1)
            End If
        Next
        ls.Add(zarizeni)
        Dim identifikace As String = ""
        For i As Integer = 0 To split.Length - 1
            If split(i).Length > 0 AndAlso split(i).Substring(0, 1) = "$" Then
                identifikace = split(i).Substring(1)
            End If
        Next
        ls.Add(identifikace)
        If split.Length > 0 Then
            ls.Add(nazFile)
        Else
            ls.Add("")
        End If
        Return ls
    End Function
    Private Sub ViewFile_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Hlavni.Enabled = True
        Hlavni.Select()
    End Sub
    ''' <summary>
    ''' Every row is first reset to default colors, so highlights from an earlier search never
    ''' linger. Empty search text matches nothing.
    ''' </summary>
    Private Sub Hledej()
        With LVFile
            .SelectedItems.Clear()
            .HideSelection = False
            For lv As Integer = 0 To .Items.Count - 1
                .Items(lv).BackColor = SystemColors.Window
                .Items(lv).ForeColor = SystemColors.WindowText
                ' The date search runs against the formatted text in column 0, so typed dots and
                ' colons must match that layout.
                If RBZarizeni.Checked Then
                    If .Items.Item(lv).SubItems(1).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items.Item(lv).Selected = True
                        .Items.Item(lv).ForeColor = Color.White
                        .Items.Item(lv).BackColor = Color.Blue
                    End If
                Else
                    If .Items.Item(lv).SubItems(0).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items.Item(lv).Selected = True
                        .Items.Item(lv).ForeColor = Color.White
                        .Items.Item(lv).BackColor = Color.Blue
                    End If
                End If
            Next lv
            ' Scrolls so the first match is on screen before focus goes back to the search box.
            If .SelectedItems.Count <> 0 Then
                .SelectedItems(0).EnsureVisible()
            End If
            .HideSelection = True
            TBHledej.Focus()
        End With
    End Sub
    ''' <summary>
    ''' With ok False, as from Enter, an empty search box leaves Hlavni.selFile unchanged, but the
    ''' form still closes. Column 3 holds the unsplit file name.
    ''' </summary>
    Private Sub Vyber(ok As Boolean)
        If TBHledej.Text <> "" Or ok Then
            If LVFile.SelectedItems.Count > 0 Then
                Hlavni.selFile = LVFile.SelectedItems(0).SubItems(3).Text
            Else
                Hlavni.selFile = ""
            End If

        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' The search runs on every key release, including Enter, so the selection Vyber reads is
    ''' current.
    ''' </summary>
    Private Sub TBHledej_KeyUp(sender As Object, e As KeyEventArgs) Handles TBHledej.KeyUp
        Hledej()
        If e.KeyCode = Keys.Enter Then
            Vyber(False)
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub LVFile_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LVFile.MouseDoubleClick
        Vyber(True)
    End Sub

    ''' <summary>
    ''' Re-running the search restores the highlights when the form regains focus.
    ''' </summary>
    Private Sub ViewFile_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If TBHledej.Text <> "" Then
            Hledej()
        End If
        TBHledej.Select()
    End Sub

    ''' <summary>
    ''' Clicking the sorted column reverses its order, and clicking any other column sorts it
    ''' ascending.
    ''' </summary>
    Private Sub LVFile_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles LVFile.ColumnClick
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
        LVFile.Sort()

    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        Vyber(True)
    End Sub

    ''' <summary>
    ''' Clearing the text makes Hledej remove all highlights before searching the new column.
    ''' </summary>
    Private Sub RBZarizeni_CheckedChanged(sender As Object, e As EventArgs) Handles RBZarizeni.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBDatum_CheckedChanged(sender As Object, e As EventArgs) Handles RBDatum.CheckedChanged
        TBHledej.Text = ""
        Hledej()
        TBHledej.Select(0, 0)
    End Sub

    Private Sub BVse_Click(sender As Object, e As EventArgs) Handles BVse.Click
        ' "vse" is passed back in place of a file name.
        Hlavni.selFile = "vse"
        Me.Close()
    End Sub
End Class
