''' <summary>
''' Clears the internal note (Pozn2) of every IM and DM record of each company database on a
''' background worker.
''' </summary>
Public Class DelIntNote

    ''' <summary>
    ''' Runs the clearing off the UI thread; its completion handler closes the progress window that
    ''' SmazPoznamky opened.
    ''' </summary>
    Private WithEvents BGW1 As New System.ComponentModel.BackgroundWorker
    Dim progress As New ZALNOVIA.Progress

    Private Sub BGW1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGW1.DoWork
        ' The argument order must match the Args array built in SmazPoznamky.
        Dim PathPohoda As String = e.Argument(0)
        Dim IcZak As String = e.Argument(1)
        Dim Database As String = e.Argument(2)
        Dim NotMicrosoftPass As Boolean = e.Argument(3)
        Dim ServerName As String = e.Argument(4)
        Dim NameAdmin As String = e.Argument(5)
        Dim PassAdmin As String = e.Argument(6)
        Dim databazeFirmy As List(Of String) = e.Argument(7)

        ' With no company list, only the set database is cleared.
        If databazeFirmy.Count = 0 Then
            ' Built in the same "IC;database" form as company entries, so the loop below reads it
            ' the same way.
            databazeFirmy.Add(IcZak & ";" & Database)
        End If

        For i = 0 To databazeFirmy.Count - 1
            ' Each entry is "IC;database".
            Dim field As String() = databazeFirmy.Item(i).Split(";")
            ' An entry without a second field keeps the previous database; for the first entry,
            ' that is the set database.
            If field.Length > 1 Then
                Database = field(1)
            End If

            ' A name containing ".mdb" in any case is opened as an Access file through Jet OLE DB.
            ' Any other name is used as a SQL Server catalog.
            If Database.ToLower.Contains(".mdb") Then
                Try
                    Dim bn As New ObsluhaNastaveni
                    Dim PathMDB As String = bn.PathMDB(PathPohoda, Database)
                    ' An empty path means the file was not found. Exit For also skips every
                    ' database after this one.
                    If PathMDB = "" Then
                        System.Windows.Forms.MessageBox.Show("Nenalezen soubor s daty (ani v alternativní cestě ProgramData)", "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit For
                    End If
                    Dim conStr As String = "Provider=microsoft.Jet.oledb.4.0;Data Source=" & PathMDB
                    Dim conn As New System.Data.OleDb.OleDbConnection(conStr)
                    conn.Open()

                    For Each tabulka As String In {"IM", "DM"}
                        Dim sqlQuery As New System.Data.OleDb.OleDbCommand
                        sqlQuery.Connection = conn
                        ' OLE DB matches "?" placeholders by position, so the parameter name is
                        ' not used. The table name comes only from the fixed IM/DM list.
                        sqlQuery.CommandText = "UPDATE [" & tabulka & "] SET [Pozn2] = ?"
                        sqlQuery.Parameters.AddWithValue("@Pozn2", "")
                        sqlQuery.ExecuteNonQuery()
                    Next

                    conn.Close()
                    ' Each database overwrites e.Result, so the completion handler sees only the
                    ' outcome of the last database processed.
                    e.Result = True
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Result = False
                End Try

            Else
                Dim conStr As String
                ' False means Windows authentication. True means a SQL login with the admin name
                ' and password.
                If NotMicrosoftPass = False Then
                    conStr = "Server=" & ServerName & ";" & "Initial Catalog=" & Database & ";" & "Trusted_Connection=yes;"
                Else
                    conStr = "Server=" & ServerName & ";" & "Initial Catalog=" & Database & ";" & "User ID=" & NameAdmin & ";" & "Password=" & PassAdmin & "; Trusted_Connection=false;"
                End If
                Try
                    Dim Conn As New SqlClient.SqlConnection(conStr)
                    Conn.Open()

                    For Each tabulka As String In {"IM", "DM"}
                        Dim sC As New SqlClient.SqlCommand
                        sC.Connection = Conn
                        sC.CommandText = "UPDATE [" & tabulka & "] SET [Pozn2] = @Pozn2"
                        sC.Parameters.AddWithValue("@Pozn2", "")
                        sC.ExecuteNonQuery()
                    Next

                    Conn.Close()
                    e.Result = True
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show("Nahlášena chyba: " & ex.Message, "Chyba", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Result = False
                End Try
            End If
        Next
    End Sub

    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        With Hlavni
            progress.Close()
            ' A failure has already been shown by DoWork, so only success is announced here.
            ' Either way, the main form is activated again afterwards.
            If (e.Result) Then
                System.Windows.Forms.MessageBox.Show("Interní poznámky smazány.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            .Activate()
        End With
    End Sub

    ''' <summary>
    ''' When Kontr_nastaveni fails, nothing runs; it has already told the user what is missing.
    ''' </summary>
    Public Sub SmazPoznamky()
        Dim bon As New ObsluhaNastaveni
        If bon.Kontr_nastaveni = True Then
            progress.ShowIn(ProgressBarStyle.Marquee, "Mazání poznámek", "Mazání interních poznámek majetku a drobného majetku.", "", "")
            With Hlavni
                ' DoWork splits each entry as "IC;database" and treats an empty list as the set
                ' database alone.
                Dim databazeFirmy As List(Of String) = New ZALNOVIA.CisFirmyFunkce().Dej_pole_firem(.MultiLicence, .fileNameFirmy)
                Dim Args() As Object = {.PathPohoda, .IcZak, .Database, .NotMicrosoftPass, .ServerName, .NameAdmin, .PassAdmin, databazeFirmy}
                ' The arguments are read from Hlavni on the UI thread, so the worker never touches
                ' the form.
                BGW1.RunWorkerAsync(Args)
            End With
        End If
    End Sub
End Class
