Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test as the program runs: on one STA thread (the default form instances belong to the
''' thread) in a fresh work folder, and answers the message boxes that the code shows.
''' </summary>
Public Class Ui
    ''' <summary>Caption and text of each message box shown, in order.</summary>
    Public Shared Zpravy As New List(Of String)
    ''' <summary>Answers for the coming message boxes; OK (or the first button) when empty.</summary>
    Public Shared Odpovedi As New Queue(Of DialogResult)
    ''' <summary>Called with each other dialog (ShowDialog) that opens; it must close it.</summary>
    Public Shared NaDialog As Action(Of Form)

    Public Shared Function NovaSlozka() As String
        Dim cesta = Path.Combine(Path.GetTempPath(), "scanmaj_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(cesta)
        Return cesta
    End Function

    ''' <summary>Runs the action on a new STA thread in a new work folder; rethrows its failure.</summary>
    Public Shared Sub Spust(akce As Action(Of String))
        Dim slozka = NovaSlozka()
        ' Earlier tests' forms and fonts are finalized now, not while a worker thread draws a
        ' message box: Mono's drawing library is not safe for both at once.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Dim chyba As Exception = Nothing
        Zpravy.Clear()
        Odpovedi.Clear()
        NaDialog = Nothing
        Dim vlakno As New Thread(Sub()
                                     Dim hlidac As New Windows.Forms.Timer With {.Interval = 150}
                                     AddHandler hlidac.Tick, AddressOf Hlidej
                                     hlidac.Start()
                                     ' Boxes shown while NaDialog runs (inside the timer's tick) are
                                     ' answered when the nested loop goes idle.
                                     Dim naNecinnost As EventHandler = Sub() Hlidej(Nothing, EventArgs.Empty)
                                     AddHandler Application.Idle, naNecinnost
                                     ' Mono's WindowsFormsSynchronizationContext posts to the first UI
                                     ' thread of the process only, so BackgroundWorkers report back to
                                     ' this thread through a context of its own.
                                     WindowsFormsSynchronizationContext.AutoInstall = False
                                     Dim kotva As New Control
                                     Dim h = kotva.Handle ' BeginInvoke needs the control's handle made on this thread
                                     SynchronizationContext.SetSynchronizationContext(New Kontext With {.Kotva = kotva})
                                     Try
                                         Directory.SetCurrentDirectory(slozka)
                                         akce(slozka)
                                     Catch ex As Exception
                                         chyba = ex
                                     Finally
                                         hlidac.Stop()
                                         RemoveHandler Application.Idle, naNecinnost
                                         For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                             f.Dispose()
                                         Next
                                     End Try
                                 End Sub)
        vlakno.SetApartmentState(ApartmentState.STA)
        vlakno.Start()
        If Not vlakno.Join(TimeSpan.FromSeconds(120)) Then Throw New TimeoutException("test thread hangs")
        If chyba IsNot Nothing Then Throw New Exception(chyba.Message, chyba)
    End Sub

    ''' <summary>Lets the form's messages run for a while (e.g. for a BackgroundWorker to end).</summary>
    Public Shared Sub Cekej(podminka As Func(Of Boolean), Optional sekund As Integer = 20)
        Dim konec = Now.AddSeconds(sekund)
        While Not podminka() AndAlso Now < konec
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        If Not podminka() Then Throw New TimeoutException("condition not met")
    End Sub

    Private Class Kontext
        Inherits SynchronizationContext
        Public Kotva As Control
        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            Kotva.BeginInvoke(d, state)
        End Sub
        Public Overrides Sub Send(d As SendOrPostCallback, state As Object)
            Kotva.Invoke(d, state)
        End Sub
        Public Overrides Function CreateCopy() As SynchronizationContext
            Return Me
        End Function
    End Class

    Private Shared ReadOnly Zodpovezene As New HashSet(Of Form)

    Private Shared Sub Hlidej(sender As Object, e As EventArgs)
        Zodpovezene.RemoveWhere(Function(f) Not f.Visible)
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse Not f.Visible OrElse Zodpovezene.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Zodpovezene.Add(f)
                Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                Zpravy.Add(f.Text & ": " & text)
                Dim odpoved = If(Odpovedi.Count > 0, Odpovedi.Dequeue(), DialogResult.OK)
                ' A box shown by a worker thread is answered on that thread.
                f.BeginInvoke(New MethodInvoker(Sub() f.DialogResult = odpoved))
            ElseIf NaDialog IsNot Nothing AndAlso sender IsNot Nothing Then
                NaDialog(f)
            End If
        Next
    End Sub
End Class
