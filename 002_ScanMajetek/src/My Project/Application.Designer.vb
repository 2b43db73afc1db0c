Option Strict On
Option Explicit On

Namespace My
    Partial Friend Class MyApplication
        ' The program starts with the main window.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ScanMajetek.Hlavni
        End Sub
    End Class
End Namespace
