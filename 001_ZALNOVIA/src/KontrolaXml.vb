' Runs an XML import through an external program and reports whether it failed. DejIni writes an
' ini file that names the input XML, the response folder and the database. VolejPohodu then runs
' the executable with that ini, removes the ini and settles the response file. DejChybu finally
' scans that response for error notes. DejIni must run first with the same name, because
' VolejPohodu passes only the ini path. All paths sit under the current working directory, in xml,
' xml\response and data.
Imports System.IO
Imports System.Xml

Public Class KontrolaXml
    ''' <summary>
    ''' Returns the note of the last element, in reading order, whose state is error, so an item
    ''' error read after a pack error replaces it. An empty string means no error was found. A
    ''' leftover .tmp copy is first promoted over the file itself.
    ''' </summary>
    Function DejChybu(ByVal soubor As String) As String
        Dim chyba As String = ""

        If System.IO.File.Exists(soubor & ".tmp") Then
            If System.IO.File.Exists(soubor) Then System.IO.File.Delete(soubor)
            Rename(soubor & ".tmp", soubor)
        End If
        If System.IO.File.Exists(soubor) Then

            Using reader As XmlReader = XmlReader.Create(soubor)
                While reader.Read()
                    If reader.NodeType = XmlNodeType.Element And reader.Name = "rsp:responsePack" Then
                        If reader.GetAttribute("state") = "error" Then
                            chyba = reader.GetAttribute("note")
                        End If
                    End If
                    If reader.NodeType = XmlNodeType.Element And reader.Name = "rsp:responsePackItem" Then
                        If reader.GetAttribute("state") = "error" Then
                            chyba = reader.GetAttribute("note")
                        End If
                    End If
                End While
            End Using

        Else
            chyba = "Xml soubor nenalezen."
        End If
        Return chyba
    End Function

    ''' <summary>
    ''' Returns an empty string on success, otherwise a message that names xlName followed by the
    ''' error note or exception text. With doData the response is moved into data and checked there,
    ''' otherwise it is checked in xml\response.
    ''' </summary>
    Function VolejPohodu(ByVal xlName As String, ByVal pathPohoda As String, ByVal nameUziv As String, ByVal passUziv As String, ByVal doData As Boolean) As String
        Dim vysledek As String = ""

        Try
            ' Each argument is quoted so that spaces in the user name, password or path survive.
            ' The ini path must match the one DejIni wrote.
            Dim arg As String = "/XML """ & nameUziv & """ """ & passUziv & """ """ & Directory.GetCurrentDirectory & "\xml\" & xlName & ".ini"""

            Dim p As Process
            p = Process.Start(pathPohoda & "\pohoda.exe", arg)
            ' Waiting is required because the response file is only inspected after the program
            ' exits.
            p.WaitForExit()
            p.Close()

            If System.IO.File.Exists(Directory.GetCurrentDirectory & "\xml\" & xlName & ".ini") Then System.IO.File.Delete(Directory.GetCurrentDirectory & "\xml\" & xlName & ".ini")
            ' A .tmp response replaces any older response of the same name, the same way DejChybu
            ' does.
            If System.IO.File.Exists(Directory.GetCurrentDirectory & "\xml\response\" & xlName & ".xml.tmp") Then

                If System.IO.File.Exists(Directory.GetCurrentDirectory & "\xml\response\" & xlName & ".xml") Then System.IO.File.Delete(Directory.GetCurrentDirectory & "\xml\response\" & xlName & ".xml")
                Rename(Directory.GetCurrentDirectory & "\xml\response\" & xlName & ".xml.tmp", Directory.GetCurrentDirectory & "\xml\response\" & xlName & ".xml")

            End If

            If doData Then
                If System.IO.File.Exists(Directory.GetCurrentDirectory & "\xml\response\" & xlName & ".xml") Then

                    ' File.Move fails when the target exists, so an older data file is deleted
                    ' first.
                    If System.IO.File.Exists(Directory.GetCurrentDirectory & "\data\" & xlName & ".xml") Then System.IO.File.Delete(Directory.GetCurrentDirectory & "\data\" & xlName & ".xml")

                    System.IO.File.Move(Directory.GetCurrentDirectory & "\xml\response\" & xlName & ".xml", Directory.GetCurrentDirectory & "\data\" & xlName & ".xml")

                End If

            End If

            Dim kontrola As New KontrolaXml
            Dim re As String = ""
            If doData Then
                re = kontrola.DejChybu(Directory.GetCurrentDirectory & "\data\" & xlName & ".xml")
            Else
                re = kontrola.DejChybu(Directory.GetCurrentDirectory & "\xml\response\" & xlName & ".xml")
            End If

            If re <> "" Then vysledek = "Import neproběhl: " & xlName & vbNewLine & re

        Catch ex As System.Exception
            vysledek = "Import neproběhl: " & xlName & " " & ex.Message

        End Try

        Return vysledek

    End Function


    ''' <summary>
    ''' Overwrites xml\&lt;iniName&gt;.ini. Its input_xml entry expects the request at
    ''' xml\&lt;iniName&gt;.xml, which this method does not create.
    ''' </summary>
    Public Sub DejIni(ByVal iniName As String, ByVal database As String)

        If System.IO.File.Exists(Directory.GetCurrentDirectory & "\xml\" & iniName & ".ini") Then System.IO.File.Delete(Directory.GetCurrentDirectory & "\xml\" & iniName & ".ini")
        Using objWriter As New System.IO.StreamWriter(Directory.GetCurrentDirectory & "\xml\" & iniName & ".ini")
            objWriter.WriteLine("[XML]")
            objWriter.WriteLine("input_xml=" & Directory.GetCurrentDirectory & "\xml\" & iniName & ".xml")
            objWriter.WriteLine("response_dir=" & Directory.GetCurrentDirectory & "\xml\response")
            objWriter.WriteLine("database=" & database)
            objWriter.WriteLine("check_duplicity=0")
            objWriter.WriteLine("action_after_processing=1")
            objWriter.WriteLine("format_output=1")
        End Using

    End Sub

End Class
