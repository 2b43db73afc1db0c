' The library's example: lists the stock cards of one accounting database through ZALNOVIA.DejZas.
'   ZalnoviaExample.exe "<Pohoda folder>" "<database>" "<user>" "<password>"
' The library works in the current folder: requests in xml\, answers in xml\response\ and data\.
Imports System.IO
Imports System.Windows.Forms
Imports ZALNOVIA

Module Program
    <STAThread>
    Function Main(args As String()) As Integer
        If args.Length < 4 Then
            Console.Error.WriteLine("ZalnoviaExample ""<Pohoda folder>"" ""<database>"" ""<user>"" ""<password>""")
            Return 2
        End If
        For Each slozka In {"xml", Path.Combine("xml", "response"), "data"}
            Directory.CreateDirectory(slozka)
        Next
        Dim okno As New Okno(args)
        Application.Run(okno)
        Return okno.Vysledek
    End Function
End Module

''' <summary>Asks for the stock cards when shown, prints them when EndDejZas arrives, and closes.</summary>
Class Okno
    Inherits Form

    Private ReadOnly args As String()
    Private WithEvents Zasoby As New DejZas
    Public Vysledek As Integer = 1

    Sub New(args As String())
        Me.args = args
        Text = "ZALNOVIA - zásoby"
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        Zasoby.dejZasoby(args(0), "", args(1), args(2), args(3), "", Nothing, Nothing)
    End Sub

    Private Sub Zasoby_EndDejZas(karty As List(Of DataZasoby), chyba As String) Handles Zasoby.EndDejZas
        If chyba <> "" Then Console.Error.WriteLine(chyba)
        For Each karta In karty
            Console.WriteLine(karta.Kod & vbTab & karta.Name & vbTab & karta.Mnozstvi)
        Next
        Vysledek = If(chyba = "", 0, 1)
        Close()
    End Sub
End Class
