''' <summary>
''' The start and the device search, through FormMain as the program shows it.
''' </summary>
Public Class GeraetTests

    <Fact>
    Sub Start_setzt_Titel_und_Meldungstitel()
        Dim Fenster As New FormMain
        Fenster.Show()
        Assert.Equal("NorveVex", Fenster.Text)
        Assert.Equal("NorveVex", MSGBOXTitle)
        Assert.Equal("Veldaza-Gerät", Gerätbezeichung)
    End Sub

    <Fact>
    Sub GerätSuchen_findet_das_Ersatzgerät()
        Dim Fenster As New FormMain
        Fenster.Show()
        Using Gerät As New Ersatzgerät, Nutzer As New Bediener
            Fenster.ButtonGerätSuchen.PerformClick()
            Assert.Equal({"Es wurde ein Veldaza-Gerät an USB gefunden!"}, Nutzer.Meldungen)
        End Using
        Assert.Equal("Veldaza Memory", Fenster.LabelVerbundenesGerät.Text)
        Assert.Equal("VM-240731", Fenster.LabelSeriennummer.Text)
        Assert.Equal("V2.14", Fenster.LabelFWVersion.Text)
        Assert.Equal("Rev. C", Fenster.LabelHWVersion.Text)
    End Sub

    <Fact>
    Sub GerätSuchen_ohne_Gerät_warnt()
        Dim Fenster As New FormMain
        Fenster.Show()
        Using Nutzer As New Bediener
            Fenster.ButtonGerätSuchen.PerformClick()
            Assert.Equal({"Es wurde kein Veldaza-Gerät an USB gefunden!"}, Nutzer.Meldungen)
        End Using
        Assert.Equal("kein Gerät verbunden", Fenster.LabelVerbundenesGerät.Text)
    End Sub
End Class
