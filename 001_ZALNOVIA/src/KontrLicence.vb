''' <summary>
''' The licence expiry check that ZpracNast.LoadIni runs at every start.
''' </summary>
Public Class KontrLicence

    ''' <summary>
    ''' What ends the program when the licence has expired.
    ''' </summary>
    Public Shared Ukonceni As Action = Sub() Environment.Exit(1)

    ''' <summary>
    ''' True when the licence is unlimited or its expiry is not before today. Otherwise tells the
    ''' user that the licence has expired and ends the program.
    ''' </summary>
    Public Function TesDatumStanLic(platnost As Date, neomezeno As Boolean) As Boolean
        If neomezeno OrElse platnost.Date >= Date.Today Then Return True
        MessageBox.Show("Platnost licence skončila " & platnost.ToShortDateString() & "." & vbNewLine & "Program bude ukončen.", "Licence", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Ukonceni()
        Return False
    End Function

End Class
