''' <summary>
''' The service prompt, "Blackbox auslesen" and "Blackbox nullen", with the rules
''' by which ButtonBBLesen_Click parses the reply.
''' </summary>
Public Class BlackboxTests

    ''' <summary>A device whose loader runs.</summary>
    Friend Shared ReadOnly Lader As String() = {"TYPE=Veldaza Memory", "SERIALNO=1", "FIRMWARE=V1", "LOADER=Loader V1.03", "HARDWARE=A", "LADER=1"}

    Friend Shared Function Mit_Service(Eingabe As String, Optional Suchen As Boolean = True) As FormMain
        Dim Fenster As New FormMain
        Fenster.Show()
        Using Nutzer As New Bediener(Eingabe)
            If Suchen Then Fenster.ButtonGerätSuchen.PerformClick()
            Bediener.Taste(Fenster, Keys.Control Or Keys.Alt Or Keys.F)
        End Using
        Return Fenster
    End Function

    <Fact>
    Sub Service_zeigt_Firmware_und_Blackbox_und_in_der_Firmware_den_Konverter()
        Dim Fenster = Mit_Service("FW ein!", False)
        Assert.True(Fenster.GroupBoxFW.Visible And Fenster.GroupBoxBB.Visible And Not Fenster.ButtonHexDatKonverter.Visible)
        Assert.Equal(415, Fenster.GroupBox1.Width)

        ' The converter button sits in the firmware group: it shows once that group is shown too.
        Fenster = Mit_Service("Hex ein", False)
        Assert.False(Fenster.ButtonHexDatKonverter.Visible Or Fenster.GroupBoxFW.Visible Or Fenster.GroupBoxBB.Visible)
        Using Nutzer As New Bediener("FW ein!")
            Bediener.Taste(Fenster, Keys.Control Or Keys.Alt Or Keys.F)
        End Using
        Assert.True(Fenster.ButtonHexDatKonverter.Visible)

        Fenster = Mit_Service("fw ein!", False)
        Assert.False(Fenster.GroupBoxFW.Visible Or Fenster.GroupBoxBB.Visible)
        Assert.NotEqual(415, Fenster.GroupBox1.Width)
    End Sub

    <Fact>
    Sub Auslesen_zeigt_Zähler_und_Protokoll()
        Using Gerät As New Ersatzgerät
            Dim Fenster = Mit_Service("FW ein!")
            Using Nutzer As New Bediener
                Fenster.ButtonBBLesen.PerformClick()
                Assert.Empty(Nutzer.Meldungen)
                Assert.Equal({"Überspannung 3", "Überstrom 1", "Übertemperatur vor KSM 0", "Übertemperatur während KSM 2",
                              "14V-Fehler vor KSM 0", "14V-Fehler während KSM 1", "Verpolung 1 4", "Verpolung 2 0", "Verpolung 3 1",
                              "Dauerkurzschluss 2", "1 1000V 4A 800V 720V 600V", "2 848V 6A 760V 680V 480V", "3 720V 1A 640V 600V 560V"},
                             Nutzer.Blackbox.Take(13))
                Assert.Equal({"4 0V 0A 0V 0V 0V", "21 0V 0A 0V 0V 0V"}, {Nutzer.Blackbox(13), Nutzer.Blackbox(30)})
                Assert.Equal(31, Nutzer.Blackbox.Count)
            End Using
        End Using
    End Sub

    <Fact>
    Sub Nullen_setzt_die_Blackbox_zurück()
        Using Gerät As New Ersatzgerät
            Dim Fenster = Mit_Service("FW ein!")
            Using Nutzer As New Bediener
                Fenster.ButtonBBNullen.PerformClick()
                Fenster.ButtonBBLesen.PerformClick()
                Assert.Equal({"Blackbox wurde zurückgesetzt."}, Nutzer.Meldungen)
                Assert.Equal({"Überspannung 0", "Dauerkurzschluss 0", "1 0V 0A 0V 0V 0V"}, {Nutzer.Blackbox(0), Nutzer.Blackbox(9), Nutzer.Blackbox(10)})
            End Using
        End Using
    End Sub

    <Fact>
    Sub Auslesen_liest_vier_Hexziffern_je_Zähler_und_skaliert_mit_Banker_Rundung()
        Using Gerät As New Ersatzgerät("TYPE=Veldaza Memory", "SERIALNO=1", "FIRMWARE=V1", "HARDWARE=A",
                                       "ZAEHLER=4660 0 0 0 0 0 0 0 0 32767", "PROTOKOLL1=255 15 1 0 64", "PROTOKOLL21=0 25 0 0 0", "PROTOKOLL2=0 255 0 0 0")
            Dim Fenster = Mit_Service("FW ein!")
            Using Nutzer As New Bediener
                Fenster.ButtonBBLesen.PerformClick()
                Assert.Equal({"Überspannung 4660", "Dauerkurzschluss 32767", "1 1020V 2A 4V 0V 256V", "2 0V 26A 0V 0V 0V", "21 0V 2A 0V 0V 0V"},
                             {Nutzer.Blackbox(0), Nutzer.Blackbox(9), Nutzer.Blackbox(10), Nutzer.Blackbox(11), Nutzer.Blackbox(30)})
            End Using
        End Using
    End Sub

    <Fact>
    Sub Loader_und_Antwort_ohne_BB_werden_abgewiesen()
        Dim Fenster As FormMain
        Using Gerät As New Ersatzgerät(Lader)
            Fenster = Mit_Service("FW ein!")
            Using Nutzer As New Bediener
                Fenster.ButtonBBLesen.PerformClick()
                Fenster.ButtonBBNullen.PerformClick()
                Assert.Equal({"Loader-FW ist aktiv, es ist keine Auswertung der Blackbox möglich!", "Loader-FW ist aktiv, es ist keine Auswertung der Blackbox möglich!"}, Nutzer.Meldungen)
            End Using
        End Using

        ' Found with its normal firmware, then restarted into the loader, which knows no BB:READ.
        Using Gerät As New Ersatzgerät
            Fenster = Mit_Service("FW ein!")
        End Using
        Using Gerät As New Ersatzgerät(Lader), Nutzer As New Bediener
            Fenster.ButtonBBLesen.PerformClick()
            Assert.Equal({"Gerät antwortet nicht korrekt!"}, Nutzer.Meldungen)
            Assert.Equal(Nothing, Nutzer.Blackbox.FirstOrDefault())
        End Using
    End Sub
End Class
