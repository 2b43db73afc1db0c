''' <summary>
''' A progress window: ShowIn sets the bar style, title and three labels, shows the form and records
''' the start time, and each later change to the percent label rewrites the elapsed-time label from
''' that start.
''' </summary>
Public Class Progress

    Private timV As Date

    Public Sub ShowIn(typPB As ProgressBarStyle, txtHlavicka As String, txtPopis As String, txtProcento As String, txtTime As String)
        PB.Style = typPB
        Text = txtHlavicka
        LProgress.Text = txtPopis
        LProc.Text = txtProcento
        LTime.Text = txtTime
        Show()
        timV = Now
    End Sub

    Private Sub LProc_TextChanged(sender As Object, e As EventArgs) Handles LProc.TextChanged
        Dim timA As TimeSpan, timZ As Date = Nothing
        timZ = Now
        ' The span's Days are not shown, so the displayed hours restart after 24.
        timA = timZ - timV
        ' LTime is refreshed only when LProc changes. Example: 1 h 5 min 9 s gives "01.05.09".
        LTime.Text = timA.Hours.ToString("00") + "." + timA.Minutes.ToString("00") + "." + timA.Seconds.ToString("00")
    End Sub
End Class
