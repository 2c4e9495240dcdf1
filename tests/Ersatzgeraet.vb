''' <summary>
''' Starts the stand-in device through stubs/start.sh behind /dev/ttyUSB0, with a data file of the
''' test's own (the shipped sample, or the given lines), and stops it again.
''' </summary>
Friend Class Ersatzgerät
    Implements IDisposable

    Public Shared ReadOnly Stubs As String = IO.Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "/../../../../stubs/")
    Public ReadOnly Datei As String = IO.Path.GetTempFileName()
    Private ReadOnly Skript As Process

    Sub New(ParamArray Daten() As String)
        Dim Start As New ProcessStartInfo("bash", """" & Stubs & "start.sh"" sh -c ""echo bereit; exec cat""") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        IO.File.WriteAllLines(Datei, If(Daten.Length = 0, IO.File.ReadAllLines(Stubs & "geraet.txt"), Daten))
        Start.EnvironmentVariables("GERAET_DATEN") = Datei
        Skript = Process.Start(Start)
        Skript.StandardOutput.ReadLine()
    End Sub

    ''' <summary>The stand-in's state as its data file holds it, by key.</summary>
    Public Function Wert(Schlüssel As String) As String
        For Each Zeile As String In IO.File.ReadAllLines(Datei)
            If Zeile.StartsWith(Schlüssel & "=") Then Return Mid(Zeile, Len(Schlüssel) + 2)
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Skript.StandardInput.Close()
        Skript.WaitForExit()
    End Sub
End Class
