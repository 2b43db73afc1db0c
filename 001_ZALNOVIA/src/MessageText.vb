''' <summary>
''' Modal prompt dialog: Ok copies the text box into textMess before closing, while Cancel closes
''' and leaves textMess as it was.
''' </summary>
Public Class MessageText
    Public Property textMess As String = ""
    Public Sub ShowIn(txtForm As String, txtLabel As String)
        Me.Text = txtForm
        LText.Text = txtLabel
        Me.ShowDialog()
    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        textMess = TBText.Text
        Me.Close()
    End Sub

    Private Sub BCancel_Click(sender As Object, e As EventArgs) Handles BCancel.Click
        Me.Close()
    End Sub
End Class
