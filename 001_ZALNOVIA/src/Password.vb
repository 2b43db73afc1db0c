''' <summary>
''' The OK button or the Enter key runs OverHeslo, which sets ok and closes the form, so callers
''' read ok after the form closes.
''' </summary>
Public Class Password

    Public ok As Boolean = False

    Private Sub OverHeslo()
        ' The input is lowercased first, so any casing of the expected text passes.
        If TBPass.Text.ToLower = "change_me" Then
            ok = True
        Else
            MessageBox.Show("Nesprávné heslo.", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TBPass.Text = ""
            ok = False
        End If

        ' Close also runs after a wrong entry, so the form ends with ok False instead of allowing
        ' a retry.
        Close()
    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        OverHeslo()
    End Sub

    Private Sub TBPass_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TBPass.KeyPress
        ' Chr(13) is the carriage return that the Enter key produces.
        If e.KeyChar.ToString = Chr(13) Then
            OverHeslo()
        End If
    End Sub
End Class
