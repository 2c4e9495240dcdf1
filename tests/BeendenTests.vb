''' <summary>
''' "Schließen": End ends the process that runs it, so the program runs as a process of
''' its own under the test's display, and xdotool clicks and types as a user does.
''' </summary>
Public Class BeendenTests

    Private Shared Function XDoTool(Argumente As String) As String()
        Dim Start As New ProcessStartInfo("xdotool", Argumente) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using Aufruf = Process.Start(Start)
            Dim Ausgabe = Aufruf.StandardOutput.ReadToEnd()
            Aufruf.WaitForExit()
            Return Ausgabe.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    ''' <summary>Waits until the number of visible windows titled NorveVex is the given one.</summary>
    Private Shared Sub Fenster_zählen(Anzahl As Integer)
        For Versuch = 1 To 200
            If XDoTool("search --onlyvisible --name ^NorveVex$").Length = Anzahl Then Exit Sub
            Threading.Thread.Sleep(100)
        Next
        Throw New TimeoutException("Fenster: " & Anzahl)
    End Sub

    Private Shared Function Mitte(Knopf As Control) As String
        Dim Punkt = Knopf.PointToScreen(New Drawing.Point(Knopf.Width \ 2, Knopf.Height \ 2))
        Return Punkt.X & " " & Punkt.Y
    End Function

    <Fact>
    Sub Schließen_beendet_das_Programm_und_gibt_die_Schnittstelle_frei()
        ' The program's window opens centred like this one, so its buttons lie at the same points.
        Dim Vorlage As New FormMain
        Vorlage.Show()
        Application.DoEvents()
        Dim Suchen = Mitte(Vorlage.ButtonGerätSuchen), Schließen = Mitte(Vorlage.ButtonSchließen)
        Vorlage.Hide()
        Dim Fenster = XDoTool("search --onlyvisible --name ^NorveVex$").Length

        Using Gerät As New Ersatzgerät
            Dim Programm = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NorveVex.exe") & """") With {.UseShellExecute = False})
            Fenster_zählen(Fenster + 1)
            Threading.Thread.Sleep(1000)
            XDoTool("mousemove " & Suchen & " click 1")
            Fenster_zählen(Fenster + 2)
            XDoTool("key Return")
            Fenster_zählen(Fenster + 1)
            XDoTool("mousemove " & Schließen & " click 1")
            Assert.True(Programm.WaitForExit(20000))

            ' The port is free again: a new start finds the device.
            Dim Neu As New FormMain
            Neu.Show()
            Using Nutzer As New Bediener
                Neu.ButtonGerätSuchen.PerformClick()
                Assert.Equal({"Es wurde ein Veldaza-Gerät an USB gefunden!"}, Nutzer.Meldungen)
            End Using
        End Using
    End Sub
End Class
