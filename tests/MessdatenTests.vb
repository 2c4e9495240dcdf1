''' <summary>
''' The group "Messdaten": neu, + Objekt, + String, lesen, schreiben, exportieren, the
''' rules that lesen formats by and the checks that the handlers make.
''' </summary>
Public Class MessdatenTests

    Private Shared Function Zeilen(Tabelle As DataGridView) As List(Of String)
        Dim Ergebnis As New List(Of String)
        For Each Zeile As DataGridViewRow In Tabelle.Rows
            If Not Zeile.IsNewRow Then Ergebnis.Add(String.Join(";", Zeile.Cells.Cast(Of DataGridViewCell).Select(Function(Zelle) CStr(Zelle.Value))))
        Next
        Return Ergebnis
    End Function

    Private Shared Function Gefunden(Fenster As FormMain) As FormMain
        Using Nutzer As New Bediener
            Fenster.Show()
            Fenster.ButtonGerätSuchen.PerformClick()
        End Using
        Return Fenster
    End Function

    <Fact>
    Sub Neu_Objekt_und_String_benennen_die_Zeilen()
        Dim Fenster As New FormMain
        Fenster.Show()
        Fenster.ButtonStringPlus.PerformClick()
        Assert.Empty(Zeilen(Fenster.DataGridView1))
        Fenster.ButtonNeu.PerformClick()
        Assert.Equal({"Objekt1;String1;;;;;;;;;;;"}, Zeilen(Fenster.DataGridView1))

        Fenster.ButtonObjektPlus.PerformClick()
        Fenster.ButtonStringPlus.PerformClick()
        Assert.Equal({"Objekt1;String1;;;;;;;;;;;", "Objekt2;String1;;;;;;;;;;;", "Objekt2;String2;;;;;;;;;;;"}, Zeilen(Fenster.DataGridView1))
    End Sub

    <Fact>
    Sub Objekt_zählt_Folgen_gleicher_Namen_und_String_alle_Zeilen_des_Objekts()
        Dim Fenster As New FormMain
        Fenster.Show()
        Fenster.ButtonNeu.PerformClick()
        Fenster.ButtonObjektPlus.PerformClick()
        Fenster.ButtonObjektPlus.PerformClick()
        Fenster.DataGridView1.Item(0, 2).Value = "Objekt1"
        Fenster.ButtonStringPlus.PerformClick()
        Fenster.ButtonObjektPlus.PerformClick()
        Assert.Equal({"Objekt1;String1", "Objekt2;String1", "Objekt1;String1", "Objekt1;String3", "Objekt4;String1"},
                     Zeilen(Fenster.DataGridView1).Select(Function(Zeile) Left(Zeile, InStr(Zeile, ";;") - 1)))
    End Sub

    <Fact>
    Sub Lesen_zeigt_die_Strings_des_Geräts()
        Using Gerät As New Ersatzgerät
            Dim Fenster = Gefunden(New FormMain)
            Using Nutzer As New Bediener
                Fenster.ButtonLesen.PerformClick()
                Assert.Empty(Nutzer.Meldungen)
            End Using
            Assert.Equal({"Dach Nord;String1;15.06.2026 10:30:05;812V;8,2A;0,7MOhm;250V;20V;0,5Ohm;910W/m²;25°C;30,0°;2,50A",
                          "Dach Nord;String2;15.06.2026 10:42:17;798V;7,9A;12MOhm;500V;12V;0,3Ohm;905W/m²;-10°C;30,0°;2,44A",
                          "Garage;String1;02.07.2026 14:05:00;640V;9,5A;>20MOhm;1000V;8V;1,2Ohm;1012W/m²;31°C;15,0°;3,01A"},
                         Zeilen(Fenster.DataGridView1))
        End Using
    End Sub

    ''' <summary>Data of a device with one object "Regeln" whose strings carry the given Riso, Uiso, Rlow and T.</summary>
    Private Shared Function Regeldaten(ParamArray Werte()() As String) As String()
        Dim Daten As New List(Of String) From {"TYPE=Veldaza Memory", "SERIALNO=1", "FIRMWARE=V1", "HARDWARE=A"}
        Dim Name = Function(Text As String) String.Concat(Text.PadRight(16).Select(Function(Zeichen) Hex(AscW(Zeichen))))
        Daten.Add("MW0000=0001" & Hex(Werte.Length + 2).PadLeft(4, "0"c))
        Daten.Add("MW0001=000100000000" & Hex(Werte.Length).PadLeft(4, "0"c) & "0002" & Hex(Werte.Length + 1).PadLeft(4, "0"c) & Name("Regeln"))
        For CLI = 1 To Werte.Length
            Daten.Add("MW" & Hex(CLI + 1).PadLeft(4, "0"c) & "=" & Hex(CLI + 1).PadLeft(4, "0"c) & "0000" & Hex(CLI + 2).PadLeft(4, "0"c) & Name("S" & CLI) &
                      "07EA060F0A1E05" & "03200052" & Werte(CLI - 1)(0) & Werte(CLI - 1)(1) & "0014" & Werte(CLI - 1)(2) & "0384" & Werte(CLI - 1)(3) & "012C00FA")
        Next
        Return Daten.ToArray()
    End Function

    <Fact>
    Sub Lesen_Riso_Skalen_und_Grenzen_Rlow_negative_T_und_leere_Werte()
        Using Gerät As New Ersatzgerät(Regeldaten(
                {"0004", "00FA", "0065", "FFF6"}, {"0005", "00FA", "0064", "8000"}, {"007B", "00FA", "0005", "FFFF"},
                {"00C9", "00FA", "0005", "0000"}, {"0000", "01F4", "0005", "0000"}, {"0014", "01F4", "0005", "0000"},
                {"0015", "03E8", "0005", "0000"}, {"0007", "FFFF", "FFFF", "FF9D"}))
            Dim Fenster = Gefunden(New FormMain)
            Using Nutzer As New Bediener
                Fenster.ButtonLesen.PerformClick()
            End Using
            Dim Riso_Uiso_Rlow_T = Zeilen(Fenster.DataGridView1).Select(Function(Zeile) String.Join(" ", Zeile.Split(";"c).Where(Function(Wert, Spalte) {5, 6, 8, 10}.Contains(Spalte))))
            Assert.Equal({"<0.5MOhm 250V >10Ohm -10°C", "0,5MOhm 250V 10,0Ohm 32768°C", "12MOhm 250V 0,5Ohm -1°C",
                          ">20MOhm 250V 0,5Ohm 0°C", "<1MOhm 500V 0,5Ohm 0°C", "20MOhm 500V 0,5Ohm 0°C",
                          ">20MOhm 1000V 0,5Ohm 0°C", "--- --- --- ---"}, Riso_Uiso_Rlow_T)
        End Using
    End Sub

    <Fact>
    Sub Schreiben_dann_Lesen_zeigt_die_eingegebenen_Objekte_und_Strings()
        Using Gerät As New Ersatzgerät
            Dim Fenster = Gefunden(New FormMain)
            Fenster.ButtonNeu.PerformClick()
            Fenster.ButtonObjektPlus.PerformClick()
            Fenster.ButtonStringPlus.PerformClick()
            Fenster.DataGridView1.Item(0, 0).Value = "Dach West"
            Fenster.DataGridView1.Item(1, 2).Value = "Ost"
            Using Nutzer As New Bediener
                Fenster.ButtonSchreiben.PerformClick()
                Fenster.ButtonLesen.PerformClick()
                Assert.Empty(Nutzer.Meldungen)
            End Using
            Dim Leer = ";--.--.---- --:--:--;---;---;---;---;---;---;---;---;---;---"
            Assert.Equal({"Dach West;String1" & Leer, "Objekt2;String1" & Leer, "Objekt2;Ost" & Leer}, Zeilen(Fenster.DataGridView1))
            Assert.Equal("00020006", Gerät.Wert("MW0000"))
            Assert.Equal(New String("0"c, 82), Gerät.Wert("MW000A"))
            Assert.Equal(12, Len(Gerät.Wert("ZEIT")))
        End Using
    End Sub

    <Fact>
    Sub Schreiben_verlangt_Zeilen_mit_Objektnamen()
        Using Gerät As New Ersatzgerät
            Dim Fenster = Gefunden(New FormMain)
            Using Nutzer As New Bediener
                Fenster.ButtonSchreiben.PerformClick()
                Fenster.ButtonNeu.PerformClick()
                Fenster.ButtonStringPlus.PerformClick()
                Fenster.DataGridView1.Item(0, 1).Value = ""
                Fenster.ButtonSchreiben.PerformClick()
                Assert.Equal({"Es sind keine Messdaten vorhanden. Geben Sie bitte mindenstens ein Objekt und ein String in die Tabelle ein!",
                              "In der Zeile 2 fehlt die Bezeichnung des Obejktes!"}, Nutzer.Meldungen)
            End Using
            Assert.Equal("00020006", Gerät.Wert("MW0000"))
        End Using
    End Sub

    <Fact>
    Sub Exportieren_schreibt_Kopfzeile_und_eine_Zeile_je_String()
        Dim Datei = IO.Path.GetTempFileName() & ".csv"
        Dim Fenster As New FormMain
        Fenster.Show()
        Fenster.ButtonNeu.PerformClick()
        Fenster.ButtonObjektPlus.PerformClick()
        Using Nutzer As New Bediener(Datei)
            Fenster.ButtonExport.PerformClick()
            Assert.Equal({"Messdaten wurden exportiert"}, Nutzer.Meldungen)
        End Using
        Assert.Equal({"Objekt;String;Datum/Uhrzeit;Uoc;Isc;Riso;Uiso;Ue;Rlow;E;T;N;Ib", "Objekt1;String1;;;;;;;;;;;;", "Objekt2;String1;;;;;;;;;;;;"},
                     IO.File.ReadAllLines(Datei))
    End Sub

    <Fact>
    Sub Ohne_Gerät_und_mit_falschem_Dateityp_gibt_es_nur_Meldungen()
        Dim Datei = IO.Path.GetTempFileName() & ".txt"
        Dim Fenster As New FormMain
        Fenster.Show()
        Using Nutzer As New Bediener(Datei)
            Fenster.ButtonLesen.PerformClick()
            Fenster.ButtonSchreiben.PerformClick()
            Fenster.ButtonExport.PerformClick()
            Dim Kein_Gerät = "Es ist kein Gerät verbunden. Klicken Sie bitte auf die Taste 'Gerät suchen', um Verbindung zu einem Gerät herzustellen!"
            Assert.Equal({Kein_Gerät, Kein_Gerät, "Dateityp falsch, es dürfen nur die csv-Dateien ausgewählt werden!"}, Nutzer.Meldungen)
        End Using
        Assert.False(IO.File.Exists(Datei))
    End Sub
End Class
