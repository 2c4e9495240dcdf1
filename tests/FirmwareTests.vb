''' <summary>
''' "Firmware-Update" with the stand-in's loader and the "Hex => Dat Konverter",
''' with the rules they rest on. The tests make their own .hex and .dat files.
''' </summary>
Public Class FirmwareTests

    Private Shared Function Datei(Endung As String, ParamArray Zeilen() As String) As String
        Dim Name = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & Endung)
        IO.File.WriteAllLines(Name, Zeilen)
        Return Name
    End Function

    Private Shared Function Konvertiert(Hex As String) As String()
        Dim Fenster = BlackboxTests.Mit_Service("Hex ein", False)
        Using Nutzer As New Bediener("FW ein!", Hex)
            Bediener.Taste(Fenster, Keys.Control Or Keys.Alt Or Keys.F)
            Fenster.ButtonHexDatKonverter.PerformClick()
            Assert.Equal({"fertig!"}, Nutzer.Meldungen)
        End Using
        Return IO.File.ReadAllLines(Left(Hex, Len(Hex) - 3) & "dat")
    End Function

    <Fact>
    Sub Konverter_schreibt_die_dat_neben_die_hex()
        Assert.Equal({":101000000F1F2F3F4F5F6F7F7767574737271707B0", ":00000001FF"},
                     Konvertiert(Datei(".hex", ":10100000000102030405060708090A0B0C0D0E0F68", ":00000001FF")))
    End Sub

    <Fact>
    Sub Konverter_Versatz_Drehung_Adresse_Prüfsumme_und_leere_Zeilen()
        ' Block 0 never reaches the .dat; 250 at position 3 wraps to 22 (0x16); the row at 1020
        ' becomes all 0xFF and is left out; after the record at FFFE the next one moves up by
        ' 0x10000 and carries the high address byte where Intel HEX has the record type; the row at
        ' 1030 sums to a low byte of 0 and gets the checksum 00.
        Assert.Equal({":101010000D1629374553616F685A4C3E302214062D", ":101030000E1C2A3846546268695B4D3F3123150700",
                      ":10FFF0001F2D3B49576573A38B6C5E504234261806", ":1004000152606E7C8A98A6B4AD9F91837567594BF3", ":00000001FF"},
                     Konvertiert(Datei(".hex", ":1000000001010101010101010101010101010101E0", ":10101000FFFFFFFAFFFFFFFFFFFFFFFFFFFFFFFFE5",
                                       ":10102000F8F1EAE3DCD5CEC7C0B9B2ABA49D968F88", ":10103000000000000000000000000000000000F8B8",
                                       ":0EFFF000111111111111111111111111111115", ":02FFFE002233AC", ":1004000044444444444444444444444444444444AC", ":00000001FF")))
    End Sub

    <Fact>
    Sub Update_startet_den_Loader_und_schreibt_die_Seiten_der_dat()
        Dim Zeilen = {":101000000F1F2F3F4F5F6F7F7767574737271707B0", ":101010000D1629374553616F685A4C3E302214062D", ":101030000E1C2A3846546268695B4D3F3123150700",
                      ":10FFF0001F2D3B49576573A38B6C5E504234261806", ":1004800152606E7C8A98A6B4AD9F91837567594BF3", ":00000001FF"}
        Dim Dat = Datei(".dat", Zeilen)
        Dim Daten = Function(Zeile As Integer) Mid(Zeilen(Zeile), 10, 32)
        Using Gerät As New Ersatzgerät
            Dim Fenster = BlackboxTests.Mit_Service("FW ein!")
            Using Nutzer As New Bediener(Dat)
                Fenster.ButtonFWUpdate.PerformClick()
                Assert.Equal("1", Gerät.Wert("LADER"))
                Fenster.ButtonGerätSuchen.PerformClick()
                Assert.Equal("Loader V1.03", Fenster.LabelFWVersion.Text)
                Fenster.ButtonFWUpdate.PerformClick()
                Assert.Equal({"FW-Update wurde aktiviert. Schalten Sie das Gerät erneut ein." & vbLf & "Warten Sie, bis Gerät am USB-Anschluß erkannt wurde und verbinden Sie wieder das Gerät.",
                              "Es wurde ein Veldaza-Gerät an USB gefunden!",
                              "FW-Update ist erfolgreich abgeschlossen." & vbLf & "Schalten Sie bitte das Gerät erneut ein. Warten Sie, bis Gerät am USB-Anschluß erkannt wurde und verbinden Sie das Gerät wieder."},
                             Nutzer.Meldungen)
            End Using
            ' Pages of 128 bytes, marked in groups of four: the rest of each 512-byte block goes as
            ' 0xFF, and pages 508 to 511 always go, last.
            Dim Leer = Function(Bytes As Integer) New String("F"c, Bytes * 2)
            Assert.Equal(Daten(0) & Daten(1) & Leer(16) & Daten(2) & Leer(64), Gerät.Wert("FW001000"))
            Assert.Equal(Leer(112) & Daten(3), Gerät.Wert("FW00FF80"))
            Assert.Equal(Daten(4) & Leer(112), Gerät.Wert("FW010480"))
            Assert.Equal({Leer(128), Leer(128), Leer(128), Leer(128), Leer(128), Nothing, Nothing},
                         {Gerät.Wert("FW001080"), Gerät.Wert("FW001180"), Gerät.Wert("FW010400"), Gerät.Wert("FW010580"), Gerät.Wert("FW00FE00"), Gerät.Wert("FW010600"), Gerät.Wert("FW001200")})
            Assert.Equal("0", Gerät.Wert("LADER"))
        End Using
    End Sub

    <Fact>
    Sub Falscher_Dateityp_ungültige_dat_und_stummes_Gerät_brechen_ab()
        Dim Fenster As FormMain
        Fenster = BlackboxTests.Mit_Service("Hex ein", False)
        Using Nutzer As New Bediener("FW ein!", Datei(".dat", ":00000001FF"))
            Bediener.Taste(Fenster, Keys.Control Or Keys.Alt Or Keys.F)
            Fenster.ButtonHexDatKonverter.PerformClick()
            Assert.Equal({"Dateityp falsch, es dürfen nur die hex-Dateien gewählt werden!"}, Nutzer.Meldungen)
        End Using

        Using Gerät As New Ersatzgerät(BlackboxTests.Lader)
            Fenster = BlackboxTests.Mit_Service("FW ein!")
            Using Nutzer As New Bediener(Datei(".hex", ":00000001FF"), Datei(".dat", ":101000000F1F2F3F4F5F6F7F7767574737271707B0", ":00000001FF", "x"))
                Fenster.ButtonFWUpdate.PerformClick()
                Fenster.ButtonFWUpdate.PerformClick()
                Assert.Equal({"Dateityp falsch, es dürfen nur die dat-Dateien gewählt werden!",
                              "ausgewählte Datei ist keine gültige Firmware-Source Datei! Versionsupdate abgebrochen."}, Nutzer.Meldungen)
            End Using
        End Using

        ' The loader was found, then the device restarted with its normal firmware.
        Using Gerät As New Ersatzgerät, Nutzer As New Bediener(Datei(".dat", ":101000000F1F2F3F4F5F6F7F7767574737271707B0"))
            Fenster.ButtonFWUpdate.PerformClick()
            Assert.Equal({"Der Vorgang konnte nicht gestartet werden, das Gerät antwortet nicht!" & vbCr & "Schalten Sie das Gerät aus und ein und versuchen Sie es erneut!", "Fehler aufgetreten: "}, Nutzer.Meldungen)
            Assert.Null(Gerät.Wert("FW001000"))
        End Using
    End Sub
End Class
