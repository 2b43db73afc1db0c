' Backs up a Pohoda company database by starting pohoda.exe in the background, but only after
' checking that Pohoda is not running and that the database has no SQL Server session. Zaloha runs
' the check on the calling thread. If the check passes, BGW1 starts the process and waits for it
' to end. The caller learns the outcome only through DejVysl.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class ZalohaPohoda

    ''' <summary>
    ''' Raised once per Zaloha call: False when the pre-check fails, otherwise the Boolean produced
    ''' by DoWork.
    ''' </summary>
    Public Event DejVysl(ByVal ok As Boolean)

    WithEvents BGW1 As New BackgroundWorker

    Public Sub Zaloha(ByVal pathPohoda As String, ByVal zakDatabase As String, ByVal sqlServerName As String, ByVal sqlName As String, ByVal sqlPassword As String, MS_Password As Boolean, ByVal neniSql As Boolean)
        Dim args(1) As String

        If Me.TestPohodaSql(zakDatabase, sqlServerName, sqlName, sqlPassword, MS_Password, neniSql) Then
            args(0) = pathPohoda
            ' The database name and the /Z switch form one argument string, e.g. zakDatabase "ABC"
            ' gives "ABC /Z", passed unchanged to pohoda.exe.
            args(1) = zakDatabase & " " & "/Z"
            ' RunWorkerAsync throws while the worker is still busy, so a second Zaloha call must
            ' wait for DejVysl from the first.
            BGW1.RunWorkerAsync(args)
        Else
            MessageBox.Show("Nelze provést zálohu. Není sw Pohoda spuštěn?", "Chyba zálohy", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RaiseEvent DejVysl(False)
        End If
    End Sub

    Private Shared WithEvents sqlConnection As SqlConnection

    ''' <summary>
    ''' Returns True only when the backup may start: no process named pohoda and, when the SQL check
    ''' runs, no session on zakDatabase. Exit Function returns the function's default value, False.
    ''' </summary>
    Private Function TestPohodaSql(ByVal zakDatabase As String, ByVal sqlServerName As String, ByVal sqlName As String, ByVal sqlPass As String, ByVal MS_Password As Boolean, neniSql As Boolean) As Boolean

        Dim pohodaNeni As Boolean = True
        Dim ProcessList As Process()
        ProcessList = Process.GetProcesses()

        Dim pohodaJe As Boolean = False
        For i As Integer = 0 To ProcessList.Length - 1
            Try
                If ProcessList(i).ProcessName.ToLower = "pohoda" Then
                    pohodaJe = True
                End If
            Catch ex As InvalidOperationException
                ' The process ended after the list was taken.
            End Try
        Next
        If pohodaJe = True Then
            pohodaNeni = False
            Exit Function
        End If

        ' The SQL check is skipped when no database is named or neniSql is set; then only the
        ' process check decides.
        If Not zakDatabase = "" And Not neniSql Then
            Dim sqlConStr As String
            ' MS_Password False uses Windows authentication; True sends the given SQL login and
            ' password.
            If MS_Password = False Then
                sqlConStr = "Server=" & sqlServerName & ";Trusted_Connection=yes;"
            Else
                sqlConStr = "Server=" & sqlServerName & ";User ID=" & sqlName & ";Password=" & sqlPass & "; Trusted_Connection=false;"
            End If

            sqlConnection = New SqlConnection(sqlConStr)
            Try
                sqlConnection.Open()

                Dim sqlCmd As New SqlCommand
                sqlCmd.Connection = sqlConnection
                ' Groups the sessions in sys.sysprocesses by database; any row whose name equals
                ' zakDatabase exactly blocks the backup.
                sqlCmd.CommandText = "SELECT DB_NAME(dbid) AS DBName, COUNT(dbid) AS NumberOfConnections, loginame FROM sys.sysprocesses GROUP BY DB_NAME(dbid), loginame ORDER BY DB_NAME(dbid)"

                Dim sdr As SqlDataReader
                sdr = sqlCmd.ExecuteReader
                Do While sdr.Read
                    Dim datab As String = sdr(0).ToString
                    If datab = zakDatabase Then
                        pohodaNeni = False
                    End If
                Loop
            Catch ex As Exception
                ' A check that fails (no server, no right to read the view) blocks the backup too.
                pohodaNeni = False
            Finally
                sqlConnection.Close()
            End Try

        End If
        Return pohodaNeni
    End Function

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
        Dim ok As Boolean = False
        Dim chyba As String = ""
        Dim args As String() = DirectCast(e.Argument, String())
        Try

            ' pohoda.exe is taken from the folder in args(0). WaitForExit keeps the worker busy
            ' until that process ends, and ok becomes True once it exits, whatever its exit code.
            Dim proc As Process = Process.Start(args(0) & "\pohoda.exe", args(1))
            proc.WaitForExit()
            proc.Close()
            ok = True

        Catch ex As Exception
            MessageBox.Show("Záloha neproběhla správně.", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        e.Result = ok

    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        ' e.Result holds the Boolean set in DoWork and is converted back for the event.
        RaiseEvent DejVysl(e.Result)
    End Sub

End Class
