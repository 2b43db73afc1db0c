''' <summary>
''' Colours grid rows and list view items by comparing two numeric fields per entry.
''' DataGridViewColor matches each grid row to the semicolon lines of data\pol_obj.txt by its idObj
''' cell and also writes a status text, while ListViewColor reads the two values from subitems 5 and
''' 6. Rows that no rule matches keep whatever colour they already had.
''' </summary>
Public Class LVColor

    ''' <summary>
    ''' Colours each row from the lines in data\pol_obj.txt whose first field equals the row's idObj
    ''' cell, and writes the status into column kFakturaci.
    ''' </summary>
    Public Sub DataGridViewColor(ByRef gvData As DataGridView, ByVal idObj As Integer, ByVal kFakturaci As Integer, ByVal vyrizeno As Integer)
        ' The loop stops one row short of Rows.Count, so the last grid row is never coloured, and
        ' the file is reopened and read from its start for every row.
        For r = 0 To gvData.Rows.Count - 2
            Using reader As New System.IO.StreamReader(IO.Path.Combine("data", "pol_obj.txt"))
                Dim count As Integer = 0
                Dim p_plus As Boolean = False
                Dim p_minus As Boolean = False
                While Not reader.EndOfStream
                    Dim poleObj = reader.ReadLine.Split(";"c)
                    ' Matching lines are counted even when field 6 is Text, so a Text line can
                    ' push count above 1 without setting either flag.
                    If gvData(idObj, r).Value = poleObj(0) Then
                        count = count + 1
                        If Not poleObj(6) = "Text" Then
                            ' Dots become commas before CDbl, which parses with the current
                            ' culture; "12.5" becomes "12,5".
                            poleObj(5) = Replace(poleObj(5), ".", ",")
                            poleObj(6) = Replace(poleObj(6), ".", ",")
                            Dim pr As Double = CDbl(poleObj(5))
                            Dim po As Double = CDbl(poleObj(6))

                            If pr <= po Then
                                p_plus = True
                            End If
                            If pr > po Then
                                p_minus = True
                            End If
                        End If
                    End If
                End While

                ' One matching line with 10 and 12 sets only p_plus, giving YellowGreen and Ano; a
                ' row with no matching lines keeps its colour and status.
                If p_plus And count = 1 Then
                    gvData.Rows(r).DefaultCellStyle.BackColor = Color.YellowGreen
                    gvData(kFakturaci, r).Value = "Ano"
                End If
                If p_minus And count = 1 Then
                    gvData.Rows(r).DefaultCellStyle.BackColor = Color.Salmon
                    gvData(kFakturaci, r).Value = "Ne"
                End If

                If p_plus And p_minus = False And count > 1 Then
                    gvData.Rows(r).DefaultCellStyle.BackColor = Color.YellowGreen
                    gvData(kFakturaci, r).Value = "Ano"
                End If
                ' Two matching lines, one with 10;12 and one with 15;8, set both flags and give
                ' Khaki with Část.
                If p_plus And p_minus And count > 1 Then
                    gvData.Rows(r).DefaultCellStyle.BackColor = Color.Khaki
                    gvData(kFakturaci, r).Value = "Část"
                End If
                If p_plus = False And p_minus And count > 1 Then
                    gvData.Rows(r).DefaultCellStyle.BackColor = Color.Salmon
                    gvData(kFakturaci, r).Value = "Ne"
                End If
                ' Checked last, so Vyřízeno and white override any colour set above.
                If gvData(vyrizeno, r).Value = "Ano" Then
                    gvData.Rows(r).DefaultCellStyle.BackColor = Color.White
                    gvData(kFakturaci, r).Value = "Vyřízeno"
                End If

            End Using
        Next
    End Sub

    Public Sub ListViewColor(ByRef lv As ListView)
        For i = 0 To lv.Items.Count - 1

            If lv.Items(i).SubItems(6).Text = "Text" Then
                lv.Items(i).BackColor = Color.Khaki
            Else

                Dim pr As Double = 0
                If lv.Items(i).SubItems(5).Text <> "" Then
                    pr = CDbl(lv.Items(i).SubItems(5).Text.Replace(".", ","))
                End If
                Dim po As Double = 0
                If lv.Items(i).SubItems(6).Text <> "" Then
                    po = CDbl(lv.Items(i).SubItems(6).Text.Replace(".", ","))
                End If
                ' Unlike the grid, equal values give Salmon here, and an empty subitem counts as
                ' 0.
                If pr < po Then
                    lv.Items(i).BackColor = Color.YellowGreen
                End If
                If pr >= po Then
                    lv.Items(i).BackColor = Color.Salmon
                End If
            End If
        Next
    End Sub
End Class
