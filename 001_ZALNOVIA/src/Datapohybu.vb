''' <summary>
''' Holds the string fields of one stock movement record, with Count starting at nine.
''' </summary>
Public Class DataPohybu
    Property Id As String
    Property Ids As String
    Property Typ As String
    Property Nazev As String
    Property IdSklad As String
    Property IdsSklad As String
    Property Mnozstvi As String
    Property IdDod As String
    Property NazDod As String
    Property StavZas As String
    Property Count As Integer = 9
End Class
