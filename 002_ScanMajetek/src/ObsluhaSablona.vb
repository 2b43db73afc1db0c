' Moves template settings between the form Hlavni and a semicolon-separated string.
' DejRetezSablona writes seven fields: type, template name, two path labels, two radio button
' states and the data path. RozdelRetezSablona reads the same layout back but skips the first two
' fields, so the template name in the combo box is left as it is.
Imports ZALNOVIA
Public Class ObsluhaSablona
    Dim sablNast As New SablNast

#Region "Šablona - dát/rozdělit řetězec, naplnit comboBox"
    Public Function DejRetezSablona(typ As String) As String
        With Hlavni
            Return typ & ";" & .CBSablona.Text & ";" & .LPathSReader.Text & ";" & .LPathSreaderNice.Text & ";" & _
           CStr(.RBZar.Checked) & ";" & CStr(.RBDropBox.Checked) & ";" & .TBDBPath.Text

        End With

    End Function

    ''' <summary>
    ''' Fields missing at the end get defaults. An empty string falls back to ClearSabl(False),
    ''' which keeps the template name.
    ''' </summary>
    Public Sub RozdelRetezSablona(txt As String)
        With Hlavni
            If Not txt = "" Then
                Dim pole = Split(txt, ";")
                Dim pocet As Int32 = pole.length

                If pocet > 2 Then .LPathSReader.Text = pole(2) Else .LPathSReader.Text = ""
                If pocet > 3 Then .LPathSreaderNice.Text = pole(3) Else .LPathSreaderNice.Text = ""
                If pocet > 4 Then .RBZar.Checked = pole(4) Else .RBZar.Checked = False
                If pocet > 5 Then .RBDropBox.Checked = pole(5) Else .RBDropBox.Checked = True
                If pocet > 6 Then .TBDBPath.Text = pole(6) Else .TBDBPath.Text = ""
            Else
                ClearSabl(False)
            End If
        End With

    End Sub

    Public Sub ClearSabl(cela As Boolean)
        With Hlavni
            If cela Then .CBSablona.Text = ""

            .LPathSReader.Text = ""
            .LPathSreaderNice.Text = ""
            .RBZar.Checked = True
            .RBDropBox.Checked = False

        End With
    End Sub
    ''' <summary>
    ''' Adds every entry that is not Nothing without clearing existing items, so calling it twice
    ''' lists them twice.
    ''' </summary>
    Public Sub NaplnCBSabl(pole)
        If pole.length > 0 Then
            For i = 0 To pole.length - 1
                If Not pole(i) = Nothing Then
                    Hlavni.CBSablona.Items.Add(pole(i))
                End If
            Next
        End If
    End Sub
#End Region
End Class
