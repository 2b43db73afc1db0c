''' <summary>
''' Shows a modal window listing the rows of data\pol_obj.txt whose first field equals the id passed
''' to ShowIn, and highlights rows whose second column contains the search text. ShowIn must be
''' called to set idObj before ShowDialog fires Load, which builds the columns and fills the list.
''' Activated and each key release in the search box rerun the highlighting, and closing the form by
''' any route raises CloseForm.
''' </summary>
Public Class ViewDetailObj
    Public Event CloseFormOk(ByVal sklad As String)
    Public Event CloseForm()
    Dim idObj As String
    Public Sub ShowIn(ByVal cisObj As String)
        idObj = cisObj
        ShowDialog()
    End Sub
    Private Sub Hledej()
        Dim x As Integer
        With LVObj
            .SelectedItems.Clear()
            .HideSelection = False
            For x = 0 To .Items.Count - 1
                .Items(x).BackColor = SystemColors.Window
                .Items(x).ForeColor = SystemColors.WindowText
                ' Matching is case-insensitive and looks only at the second column. With an empty
                ' search box nothing matches, so every row is just reset to the default colours.
                ' For example, "ab" highlights "XAB1".
                If .Items(x).SubItems.Item(1).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                    .Focus()
                    .Items(x).Selected = True
                    .Items(x).ForeColor = Color.White
                    .Items(x).BackColor = Color.Blue
                End If
            Next
            ' Only the first matching row is scrolled into view.
            If .SelectedItems.Count <> 0 Then .SelectedItems(0).EnsureVisible()
            .HideSelection = True
            TBHledej.Focus()
        End With
    End Sub
    Private Sub ViewDetailObj_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If TBHledej.Text <> "" Then
            Hledej()
        End If
        TBHledej.Select()
    End Sub
    Private Sub TBHledej_KeyUp(sender As Object, e As KeyEventArgs) Handles TBHledej.KeyUp
        Hledej()
    End Sub
    
    Private Sub ViewDetailObj_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim lvi As New ListViewItem
        LVObj.Items.Clear()

        With LVObj
            ' Columns are added only when none exist, so loading the form again does not repeat
            ' the headers.
            If .Columns.Count = 0 Then
                .View = View.Details
                .FullRowSelect = True
                .Columns.Add("Id obj.", 60)
                .Columns.Add("Číslo obj.", 80)
                .Columns.Add("Id položky", 60)
                .Columns.Add("Název položky", 150)
                .Columns.Add("Cena", 60)
                .Columns.Add("Množství", 60)
                .Columns.Add("Skladem", 60)
            End If
        End With

        Dim s As String
        Dim pole() As String

        Using objReader As New IO.StreamReader("data\pol_obj.txt")
            Do While Not objReader.EndOfStream
                s = objReader.ReadLine
                pole = s.Split(New Char() {";"c})
                ' The id comparison is exact and case-sensitive, and fields 0 to 6 fill the seven
                ' columns in order.
                If idObj = pole(0) Then 
                    lvi = LVObj.Items.Add(pole(0))
                    lvi.SubItems.Add(pole(1))
                    lvi.SubItems.Add(pole(2))
                    lvi.SubItems.Add(pole(3))
                    lvi.SubItems.Add(pole(4))
                    lvi.SubItems.Add(pole(5))
                    lvi.SubItems.Add(pole(6))

                End If
            Loop
        End Using
        ' The label shows how many rows matched idObj.
        LObj.Text = LVObj.Items.Count

        Dim t As New ZALNOVIA.LVColor
        t.ListViewColor(LVObj)

    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        Me.Close()
    End Sub
    Private Sub ViewDetailObj_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' This runs on every close, including the one from BOk.
        RaiseEvent CloseForm()
    End Sub
End Class
