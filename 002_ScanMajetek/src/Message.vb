''' <summary>
''' A small notice form. The constructor puts the text into LText, and loading places the form in
''' the bottom-right corner of the primary screen's working area. BGW1 then beeps and waits five
''' seconds off the UI thread before its completion handler closes the form.
''' </summary>
Public Class Message
    Private WithEvents BGW1 As New System.ComponentModel.BackgroundWorker
    Public Sub New(text As String)

        ' Toto volání vyžaduje návrhář formulářů Windows Forms.
        InitializeComponent()

        ' Přidejte libovolný kód pro inicializaci potřebný po volání funkce InitializeComponent().
        LText.Text = text
    End Sub
    Private Sub Message_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Width - Me.Width, Screen.PrimaryScreen.WorkingArea.Height - Me.Height)
        BGW1.RunWorkerAsync()
    End Sub
    Private Sub BGW1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
        Beep()
        Threading.Thread.Sleep(5000)
    End Sub
    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        Me.Close()
    End Sub
End Class
