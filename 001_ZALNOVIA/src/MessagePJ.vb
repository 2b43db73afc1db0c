Public Class MessagePJ

    Private WithEvents tm As New System.Windows.Forms.Timer

    ''' <summary>
    ''' time is in seconds, so 5 gives a 5000 ms timer that closes the dialog. With 0 or less it
    ''' waits for Ok or the close box. ShowDialog blocks until closed, however it closes, and the
    ''' timer is stopped then.
    ''' </summary>
    Public Sub ShowIn(ByVal txtHlavicka As String, ByVal txtLabel As String, ByVal time As Integer, ByVal btnOk As Boolean)
        LPocet.Text = ""
        LText.Text = txtLabel
        BOk.Visible = btnOk
        Me.Text = txtHlavicka
        If txtHlavicka = "Chyba" Then
            PicBox1.Image = My.Resources.cancel_big
        Else
            PicBox1.Image = My.Resources.info042
        End If
        If time > 0 Then
            tm.Interval = time * 1000
            tm.Start()
        End If
        Me.ShowDialog()
        tm.Stop()
    End Sub

    ''' <summary>
    ''' Not modal. Update repaints now so the text shows while the caller keeps working.
    ''' </summary>
    Public Sub ShowInx(ByVal Ltext As String, ByVal Hlav As String)
        LPocet.Text = ""
        BOk.Visible = False
        Me.Text = Hlav
        Me.LText.Text = Ltext
        Me.Update()
    End Sub

    Public Sub Pocet(ByVal poc As String)
        LPocet.Text = poc
        Me.Update()
    End Sub

    Private Sub tm_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tm.Tick
        tm.Stop()
        Me.Close()
    End Sub

    Private Sub BOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BOk.Click
        Me.Close()
    End Sub

End Class
