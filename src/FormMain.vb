' Drives a measuring device over a serial port using line-based text commands. It finds the
' device, reads and writes the measurement table shown in DataGridView1, transfers firmware, reads
' and resets a black-box counter block, and converts a hex image into the scrambled dat format
' that the firmware transfer reads. Every device exchange follows one pattern: open SerialPort1 on
' Gerät.COM_Anschluss, clear SerialReceiveBuffer, write a command ending in LF, let DelayCOM
' collect the reply until it ends in LF or the timer runs out, then release the port through
' Close_COM_Savety. GeräteSuchen has to run first, because it fills Gerät with the port and
' identity that every other operation reads. The hex converter and FWUpdate share one layout: an
' 82945-byte image prefilled with FF, and a record line whose characters 8-9 carry the address
' bits above 16.
Imports System.IO
Imports System.IO.Ports

Public Class FormMain
    Dim OnStart As Boolean
    ''' <summary>
    ''' Filled by GeräteSuchen with port name, type, serial number, firmware and hardware version.
    ''' The read, write, blackbox and firmware handlers open the port named in COM_Anschluss, and
    ''' most of them test FW_Version for the substring "Loader" to decide what is allowed.
    ''' </summary>
    Dim Gerät As Gerät_Struct
    ''' <summary>
    ''' Close_COM_Savety and Programm_Beenden close this stream inside a Try that swallows every
    ''' exception, so a Nothing value here does not stop them from going on to close SerialPort1.
    ''' </summary>
    Dim PortStream_Backup As System.IO.Stream
    ''' <summary>
    ''' Collects reply text from the port, either from the DataReceived handler or from DelayCOM's
    ''' polling. Each command clears it just before writing, so a reply is always read from the
    ''' start of this string.
    ''' </summary>
    Dim SerialReceiveBuffer As String
    ''' <summary>
    ''' ButtonLesen and ButtonSchreiben both ReDim MW, and entries are used from index 1.
    ''' </summary>
    Dim MW() As sMS_Datensatz

    ''' <summary>
    ''' Loads a hex file into a byte image, scrambles every non-blank 16-byte row of 512-byte blocks
    ''' 8 to 161, and writes those rows as 16-byte records to a file of the same name ending in
    ''' "dat". Any parse or conversion error jumps to the message at the end.
    ''' </summary>
    Private Sub ButtonHexDatKonverter_Click(sender As System.Object, e As System.EventArgs) Handles ButtonHexDatKonverter.Click
        Dim Shift As Boolean
        Dim Anzahl As Short, Prüfsumme As Short
        Dim Adr_Reihe() As Short
        Dim Datei As String
        Dim Start_CLI As Integer, String_CLI As Integer, Obj_CLI As Integer
        ' Indexed by 512-byte block number, and only entries 8 to 161 are read. Block 161 ends at
        ' byte 161*512+511 = 82943, inside the image.
        Dim Block_vorhanden(162) As Boolean

        ' From here on, any runtime error, such as a malformed hex line that CShort cannot parse,
        ' or an address beyond the image, ends the conversion with the error message.
        On Error GoTo ERROR_HEX_KONVERTIEREN
        Dim CLI As Integer

        ' Datei lesen
        Datei = ""
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath
        OpenFileDialog1.Title = "Bitte eine *.hex-Datei auswählen..."
        OpenFileDialog1.Filter = "Hex-Dateien (*.hex)|*.hex"
        OpenFileDialog1.ShowDialog()
        OpenFileDialog1.InitialDirectory = ""
        Datei = OpenFileDialog1.FileName
        If Datei = "" Then
            Exit Sub
        End If
        ' Only the last three characters of the path are checked. The file content is validated
        ' only by the parsing below.
        If LCase(Strings.Right(Datei, 3)) <> "hex" Then
            MsgBox("Dateityp falsch, es dürfen nur die hex-Dateien gewählt werden!", MsgBoxStyle.Critical, MSGBOXTitle)
            Exit Sub
        End If

        ' The image covers bytes 0 to 82944, which is 162 blocks of 512 bytes plus one byte.
        ' Prefilling with FF makes every byte the file does not set count as blank in the tests
        ' below.
        ReDim Adr_Reihe(82944)
        For CLI = 0 To 82944
            Adr_Reihe(CLI) = &HFF
        Next

        Shift = False
        Dim Textreihe As String, Start1 As String, Was As String
        Using FileReader As New StreamReader(Datei)
            Do Until FileReader.EndOfStream
                Textreihe = FileReader.ReadLine
                ' Apart from the end record, each line is parsed by fixed positions: characters
                ' 2-3 give the byte count, 4-7 give the 16-bit address, and data starts at
                ' character 10. The record-type digits at 8-9 are not examined.
                If Textreihe <> ":00000001FF" Then
                    Anzahl = CShort("&H" & Mid(Textreihe, 2, 1) & Mid(Textreihe, 3, 1))
                    Start_CLI = CInt("&H" & Mid(Textreihe, 4, 1) & Mid(Textreihe, 5, 1) & Mid(Textreihe, 6, 1) & Mid(Textreihe, 7, 1))
                    ' Once a record starting at 65534 or higher has been seen, every later record
                    ' is placed 0x10000 higher. For example, a following record at 0x0010 lands at
                    ' 0x10010. The record that sets Shift is itself stored unshifted.
                    If Shift = True Then Start_CLI += &H10000
                    For CLI = 1 To Anzahl
                        ' Data byte CLI sits at characters 8+2*CLI and 9+2*CLI, so the first byte
                        ' comes from characters 10-11 and the sixteenth from 40-41.
                        Adr_Reihe(Start_CLI + CLI - 1) = CShort("&H" & Mid(Textreihe, 8 + CLI * 2, 1) & Mid(Textreihe, 9 + CLI * 2, 1))
                    Next
                    If Start_CLI >= 65534 Then
                        Shift = True
                    End If
                End If
            Loop
        End Using

        ' Lets the form repaint between the read pass and the scramble pass.
        Application.DoEvents()

        For CLI = 1 To 161
            Block_vorhanden(CLI) = False
        Next
        ' Blocks 0 to 7, the first 4096 bytes, are never tested, so their content never reaches
        ' the output file. A block counts as present as soon as one byte in it differs from FF.
        For CLI = 8 To 161
            For String_CLI = 0 To 511
                If Adr_Reihe((CLI * 512) + String_CLI) <> 255 Then
                    Block_vorhanden(CLI) = True
                    Exit For
                End If
            Next
        Next

        ' Within a present block, only 16-byte rows that have at least one non-FF byte are
        ' scrambled. Rows that are entirely FF stay untouched and are later left out of the
        ' output.
        For CLI = 8 To 161
            If Block_vorhanden(CLI) = True Then
                For String_CLI = 0 To 31
                    Was = "nicht vorhanden"
                    For Obj_CLI = 0 To 15
                        If Adr_Reihe((CLI * 512) + (String_CLI * 16) + Obj_CLI) <> 255 Then
                            Was = "vorhanden"
                            Exit For
                        End If
                    Next
                    If Was = "vorhanden" Then
                        For Obj_CLI = 0 To 15
                            ' Byte i of the row gets (i+1)*7 added, wrapped into 0-255 by the next
                            ' test. For example, an FF in position 0 becomes 255+7-256 = 6, and
                            ' position 15 gets 112 added.
                            Adr_Reihe((CLI * 512) + (String_CLI * 16) + Obj_CLI) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + Obj_CLI) + ((Obj_CLI + 1) * 7)
                            If Adr_Reihe((CLI * 512) + (String_CLI * 16) + Obj_CLI) > 255 Then
                                Adr_Reihe((CLI * 512) + (String_CLI * 16) + Obj_CLI) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + Obj_CLI) - 256
                            End If
                        Next

                        ' Three five-position rotations follow, with Start1 holding the displaced
                        ' byte as text. New 15 = old 0, new 0 = old 1, new 1 = old 3, new 3 = old
                        ' 7, new 7 = old 15. Position 10 is the only byte the three cycles leave
                        ' in place.
                        Start1 = CStr(Adr_Reihe((CLI * 512) + (String_CLI * 16) + 15))
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 15) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 0)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 0) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 1)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 1) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 3)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 3) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 7)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 7) = CShort(Start1)

                        ' Second cycle: new 14 = old 2, new 2 = old 5, new 5 = old 11, new 11 =
                        ' old 8, new 8 = old 14.
                        Start1 = CStr(Adr_Reihe((CLI * 512) + (String_CLI * 16) + 14))
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 14) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 2)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 2) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 5)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 5) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 11)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 11) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 8)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 8) = CShort(Start1)

                        ' Third cycle: new 13 = old 4, new 4 = old 9, new 9 = old 12, new 12 = old
                        ' 6, new 6 = old 13.
                        Start1 = CStr(Adr_Reihe((CLI * 512) + (String_CLI * 16) + 13))
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 13) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 4)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 4) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 9)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 9) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 12)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 12) = Adr_Reihe((CLI * 512) + (String_CLI * 16) + 6)
                        Adr_Reihe((CLI * 512) + (String_CLI * 16) + 6) = CShort(Start1)
                    End If
                Next
            End If
        Next

        ' The output keeps the folder and base name and swaps the three-letter extension.
        ' StreamWriter replaces any existing file of that name.
        Datei = Mid(Datei, 1, Len(Datei) - 3) & "dat"
        Using FileWriter As New StreamWriter(Datei)

            ' The blank-row test is repeated here on the already scrambled bytes, so the row
            ' selection for output depends on the scrambled values, not on the original ones.
            For CLI = 8 To 161
                If Block_vorhanden(CLI) = True Then
                    For String_CLI = 0 To 31
                        Was = "nicht vorhanden"
                        For Obj_CLI = 0 To 15
                            If Adr_Reihe((CLI * 512) + (String_CLI * 16) + Obj_CLI) <> 255 Then
                                Was = "vorhanden"
                                Exit For
                            End If
                        Next
                        If Was = "vorhanden" Then
                            ' A record is ":10", four hex digits of the low 16 address bits, two
                            ' digits of the bits above 16, 32 data digits and a checksum. For
                            ' example, block 130 row 3 is address 66608 = 0x10430, which gives
                            ' ":1004300" followed by "1".
                            Was = ":10"
                            Start_CLI = ((CLI * 512) + (String_CLI * 16))
                            ' Hex gives no leading zeros, so each of the three checks below adds
                            ' one. That is enough to pad any 16-bit value to four digits.
                            Textreihe = Hex(Start_CLI And &HFFFF)
                            If Len(Textreihe) < 4 Then Textreihe = "0" & Textreihe
                            If Len(Textreihe) < 4 Then Textreihe = "0" & Textreihe
                            If Len(Textreihe) < 4 Then Textreihe = "0" & Textreihe
                            Was = Was & Textreihe
                            ' The high part goes where a hex record type would normally be.
                            ' FWUpdate reads it back from characters 8-9 as the top byte of the
                            ' address.
                            Start_CLI = Start_CLI \ &H10000
                            Textreihe = Hex(Start_CLI And &HFF)
                            If Len(Textreihe) < 2 Then Textreihe = "0" & Textreihe
                            Was = Was & Textreihe
                            For Obj_CLI = 0 To 15
                                Textreihe = Hex(Adr_Reihe((CLI * 512) + (String_CLI * 16) + Obj_CLI))
                                If Len(Textreihe) = 1 Then Textreihe = "0" & Textreihe
                                Was = Was & Textreihe
                            Next

                            Prüfsumme = 0
                            ' Adds every byte pair after the colon: count, address, high byte and
                            ' the 16 data bytes. At most 20*255 = 5100, which fits in a Short.
                            For Obj_CLI = 2 To Len(Was) Step 2
                                Prüfsumme = Prüfsumme + Int("&H" & Mid(Was, Obj_CLI, 2))
                            Next

                            ' The checksum is the two's complement of the sum's low byte. A low
                            ' byte of 0x3C gives 256 - 60 = 196 = 0xC4, a low byte of 0 gives 0.
                            Prüfsumme = CShort((255 - (Prüfsumme And 255) + 1) And 255)
                            ' A checksum below 16 yields one hex digit and is padded to two.
                            Textreihe = Hex(Prüfsumme)
                            If Len(Textreihe) = 1 Then Textreihe = "0" & Textreihe
                            Was = Was & Textreihe
                            FileWriter.WriteLine(Was)
                        End If
                    Next
                End If
            Next

            ' The same end record that the reader skips closes the output.
            FileWriter.WriteLine(":00000001FF")
        End Using

        Application.DoEvents()

        MsgBox("fertig!", MsgBoxStyle.Information, MSGBOXTitle)

        Exit Sub
ERROR_HEX_KONVERTIEREN:
        MsgBox("Fehler aufgetreten: " & Err.Description, MsgBoxStyle.Critical, MSGBOXTitle)

    End Sub

    ''' <summary>
    ''' Only delegates, so the device search can also be called from code.
    ''' </summary>
    Private Sub ButtonGerätSuchen_Click(sender As System.Object, e As System.EventArgs) Handles ButtonGerätSuchen.Click
        GeräteSuchen()
    End Sub

    ''' <summary>
    ''' Probes every serial port with an identification query and keeps the ports whose reply
    ''' contains one of two device substrings. For those it asks for serial number, firmware and
    ''' hardware version. Replies have the form "0;" followed by the value and one trailing
    ''' character, which Mid(…,3) and dropping the last character strip. For example, "0;12345" plus
    ''' LF becomes "12345".
    ''' </summary>
    Sub GeräteSuchen()
        Dim Zähler As Short, Geräte_Anzahl As Short
        ' Both arrays are filled from index 1, and index 0 stays empty.
        Dim COM_Array(0) As String, Geräte_Array(0) As String

        On Error GoTo Error_Geräte_Suchen
        Dim CLI As Short
        Dim Buffer_String As String

        ' verfügbare COM auflisten
        Zähler = 0
        ' Each port name grows the array by one element, so COM_Array(1..Zähler) holds them in
        ' enumeration order.
        For Each Buffer_String In My.Computer.Ports.SerialPortNames
            Zähler = Zähler + 1
            ReDim Preserve COM_Array(Zähler)
            COM_Array(Zähler) = Buffer_String
        Next

        Geräte_Anzahl = 0
        ' SerialPort refuses a new PortName while open, so the port is closed before the loop. The
        ' connected flag is also cleared, so a search that finds nothing leaves it False.
        SerialPort1.Close()
        Gerät.verbunden = False

        ' Alle COM nach Veldaza durchsuchen
        For CLI = 1 To Zähler
            SerialPort1.PortName = COM_Array(CLI)
            ' Opening is allowed to fail silently. A busy or vanished port just leaves IsOpen
            ' False, and the loop moves on to the next name.
            On Error Resume Next
            Err.Clear()
            SerialPort1.Open()
            On Error GoTo Error_Geräte_Suchen

            ' Pauses 50 ms after opening, before the first command is written.
            Delay(50)

            If SerialPort1.IsOpen = True Then
                SerialReceiveBuffer = ""
                ' DelayCOM waits at most 50 ms and returns early as soon as the collected text
                ' ends with LF.
                SerialPort1.Write("IDN:GET:TYPE" & vbLf)
                DelayCOM(50)

                Buffer_String = SerialReceiveBuffer
                ' InStr returns a position, and the Or of the two positions is nonzero when either
                ' substring occurs anywhere in the reply.
                If InStr(Buffer_String, "Veldaza Memory") Or InStr(Buffer_String, "PROFITEST PV SUN MEMORY") Then
                    Gerät.verbunden = True
                    Gerät.COM_Anschluss = COM_Array(CLI)
                    ' The type reply is stripped like the others, but without checking for the
                    ' "0;" prefix.
                    Buffer_String = Mid(Buffer_String, 3)
                    Buffer_String = Mid(Buffer_String, 1, Len(Buffer_String) - 1)
                    Gerät.Gerätetyp = Buffer_String

                    ' In that build variant the shown type is replaced by fixed text, whatever the
                    ' device reported.
                    If Versionsname = "Dranelor" Then
                        Gerät.Gerätetyp = "PV SUN MEMORY"
                    End If

                    SerialReceiveBuffer = ""
                    SerialPort1.Write("IDN:GET:SERIALNO" & vbLf)
                    DelayCOM(50)
                    Buffer_String = SerialReceiveBuffer
                    ' Only a reply starting with "0;" counts the device. When it fails, Gerät
                    ' keeps the port, type and connected flag already written above, but the
                    ' device is not counted.
                    If Mid(Buffer_String, 1, 2) = "0;" Then
                        Buffer_String = Mid(Buffer_String, 3)
                        Buffer_String = Mid(Buffer_String, 1, Len(Buffer_String) - 1)
                        Gerät.Seriennummer = Buffer_String

                        ' Gerät is overwritten for each matching port, so with several devices it
                        ' ends up describing the last one found.
                        Geräte_Anzahl = Geräte_Anzahl + 1
                        ReDim Preserve Geräte_Array(Geräte_Anzahl)
                        Geräte_Array(Geräte_Anzahl) = Gerät.Gerätetyp & ", Seriennummer: " & Gerät.Seriennummer

                        SerialReceiveBuffer = ""
                        SerialPort1.Write("IDN:GET:FIRMWARE" & vbLf)
                        DelayCOM(50)
                        Buffer_String = SerialReceiveBuffer
                        ' Firmware and hardware versions are optional. A reply without "0;" keeps
                        ' whatever value Gerät held before.
                        If Mid(Buffer_String, 1, 2) = "0;" Then
                            Buffer_String = Mid(Buffer_String, 3)
                            Buffer_String = Mid(Buffer_String, 1, Len(Buffer_String) - 1)
                            Gerät.FW_Version = Buffer_String
                        End If

                        SerialReceiveBuffer = ""
                        SerialPort1.Write("IDN:GET:HARDWARE" & vbLf)
                        DelayCOM(50)
                        Buffer_String = SerialReceiveBuffer
                        If Mid(Buffer_String, 1, 2) = "0;" Then
                            Buffer_String = Mid(Buffer_String, 3)
                            Buffer_String = Mid(Buffer_String, 1, Len(Buffer_String) - 1)
                            Gerät.HW_Version = Buffer_String
                        End If
                    End If
                End If

                ' The port is closed after each probe, so every later operation opens it again by
                ' name.
                SerialPort1.Close()
            End If
        Next

        ' Bedeutung der Geräteanzahl
        If Geräte_Anzahl = 0 Then
            MsgBox("Es wurde kein " & Gerätbezeichung & " an USB gefunden!", MsgBoxStyle.Exclamation, MSGBOXTitle)
            Exit Sub
        ElseIf Geräte_Anzahl = 1 Then
            MsgBox("Es wurde ein " & Gerätbezeichung & " an USB gefunden!", MsgBoxStyle.Information, MSGBOXTitle)
            LabelVerbundenesGerät.Text = Geräte_Array(1)
            GerätIstVerbunden()
            Exit Sub
        ElseIf Geräte_Anzahl > 1 Then
            Exit Sub
        End If

        PortStream_Backup = SerialPort1.BaseStream

        Exit Sub
Error_Geräte_Suchen:
        MsgBox("Fehler aufgetreten: " & Err.Description, MsgBoxStyle.Critical, MSGBOXTitle)

    End Sub

    ''' <summary>
    ''' Blocks the caller for Zeit milliseconds while still pumping window messages. TimerDelay_Tick
    ''' ends the wait by disabling the timer, so button clicks and other events can run during the
    ''' pause.
    ''' </summary>
    Sub Delay(Zeit As Short)
        TimerDelay.Interval = Zeit
        TimerDelay.Enabled = True

        Do Until TimerDelay.Enabled = False
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Uses the same TimerDelay as Delay, so the two waits must not overlap. The loop ends when the
    ''' timer ticks, or earlier when the collected reply ends with LF. A reply arriving in pieces is
    ''' therefore accepted at the first chunk that happens to end in LF.
    ''' </summary>
    Public Sub DelayCOM(ByVal Inverval As Integer)
        TimerDelay.Interval = Inverval
        TimerDelay.Enabled = True

        Do
            Application.DoEvents()
            ' Mono never raises DataReceived, so arrived bytes are handed to its handler here.
            If SerialPort1.BytesToRead > 0 Then SerialPort1_DataReceived(SerialPort1, Nothing)
            If SerialReceiveBuffer <> "" Then
                If Strings.Right(SerialReceiveBuffer, 1) = vbLf Then
                    TimerDelay.Enabled = False
                End If
            End If
        Loop Until TimerDelay.Enabled = False
    End Sub

    ''' <summary>
    ''' Appends all bytes that are available as text. A reply that arrives in several pieces is
    ''' joined here in order.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(sender As System.Object, e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        SerialReceiveBuffer = SerialReceiveBuffer + SerialPort1.ReadExisting
    End Sub

    ''' <summary>
    ''' The first tick ends whichever wait loop is running, so the timer behaves as a one-shot.
    ''' </summary>
    Private Sub TimerDelay_Tick(sender As System.Object, e As System.EventArgs) Handles TimerDelay.Tick
        TimerDelay.Enabled = False
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+F asks for a text. One specific entry widens GroupBox1 and shows the firmware and
    ''' blackbox groups, another shows the hex converter button, and any other text changes nothing.
    ''' </summary>
    Private Sub FormMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Modifiers = (Keys.Alt Or Keys.Control) Then
            If e.KeyCode = Keys.F Then
                Dim Password As String

                Password = InputBox("Passwort?")

                If Password = "FW ein!" Then
                    GroupBox1.Width = 415
                    GroupBoxFW.Visible = True
                    GroupBoxBB.Visible = True
                End If

                If Password = "Hex ein" Then
                    ButtonHexDatKonverter.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks window title, message box title and device name for two build variants. For any other
    ''' Versionsname these keep the values they already had.
    ''' </summary>
    Private Sub FormMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If Versionsname = "Caldatia" Then
            Text = "NorveVex"
            MSGBOXTitle = "NorveVex"
            Gerätbezeichung = "Veldaza-Gerät"
        End If

        If Versionsname = "Dranelor" Then
            Text = "PV SUN MEMO Control Center"
            MSGBOXTitle = "PV SUN MEMO Control Center"
            Gerätbezeichung = "PV SUN MEMO-Gerät"
        End If

        OnStart = False
    End Sub

    ''' <summary>
    ''' Copies the identity held in Gerät into the labels and enables the firmware and blackbox
    ''' groups. It is only called after a search has filled Gerät.
    ''' </summary>
    Sub GerätIstVerbunden()
        Gerät.verbunden = True
        LabelVerbundenesGerät.Text = Gerät.Gerätetyp
        LabelSeriennummer.Text = Gerät.Seriennummer
        LabelFWVersion.Text = Gerät.FW_Version
        LabelHWVersion.Text = Gerät.HW_Version

        GroupBoxFW.Enabled = True
        GroupBoxBB.Enabled = True

    End Sub

    ''' <summary>
    ''' Resets the labels to placeholders and disables both groups. Gerät.COM_Anschluss is kept, so
    ''' reading and writing measurement data still find a port name.
    ''' </summary>
    Sub GerätIstNichtVerbunden()
        Gerät.verbunden = False
        LabelVerbundenesGerät.Text = "kein Gerät verbunden"
        LabelSeriennummer.Text = "---"
        LabelFWVersion.Text = "---"
        LabelHWVersion.Text = "---"

        GroupBoxFW.Enabled = False
        GroupBoxBB.Enabled = False

    End Sub

    Private Sub ButtonFWUpdate_Click(sender As System.Object, e As System.EventArgs) Handles ButtonFWUpdate.Click
        FWUpdate()
    End Sub

    ''' <summary>
    ''' Works in two phases. While the device runs normal firmware, it only sends the start command
    ''' so that the device switches to its loader, and asks the user to power-cycle and reconnect.
    ''' Once a new search reports a FW_Version containing "Loader", it reads a dat file into the
    ''' image and sends it in 128-byte blocks, each checked against the device's echo.
    ''' </summary>
    Sub FWUpdate()
        Dim Anzahl As Short
        Dim Adr As Integer
        Dim Adr_Reihe() As Short
        Dim Datei As String
        ' 648 blocks of 128 bytes cover bytes 0 to 82943 of the image, the same range the hex
        ' converter writes.
        Dim Adr_reihen_übertragen(648) As Boolean

        On Error GoTo Error_FW_Update
        Dim Buffer_String As String, Buffer_String_2 As String
        Dim CLI As Integer, Str_CLI As Integer

        ' InStr is 0 when FW_Version lacks "Loader", which means the device still runs its normal
        ' firmware.
        If InStr(Gerät.FW_Version, "Loader") = 0 Then
            SerialPort1.PortName = Gerät.COM_Anschluss
            SerialPort1.Open()
            SerialReceiveBuffer = ""
            SerialPort1.Write("FW:UPDATE:START" & vbLf)
            DelayCOM(50)
            Buffer_String = SerialReceiveBuffer
            ' Only FW:UPDATE:STARTED marks the device as disconnected. Any other reply closes the
            ' port and ends the method without a message.
            If InStr(Buffer_String, "FW:UPDATE:STARTED") <> 0 Then
                On Error Resume Next
                Close_COM_Savety()
                On Error GoTo Error_FW_Update
                GerätIstNichtVerbunden()
                MsgBox("FW-Update wurde aktiviert. Schalten Sie das Gerät erneut ein." & vbLf & "Warten Sie, bis Gerät am USB-Anschluß erkannt wurde und verbinden Sie wieder das Gerät.", MsgBoxStyle.Information, MSGBOXTitle)
            Else
                Close_COM_Savety()
            End If
            Exit Sub
        End If

        ' Datei auswählen
        Datei = ""
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath
        OpenFileDialog1.Title = "Bitte eine *.dat-Datei auswählen..."
        OpenFileDialog1.Filter = "Dat-Dateien (*.dat)|*.dat"
        OpenFileDialog1.ShowDialog()
        OpenFileDialog1.InitialDirectory = ""
        Datei = OpenFileDialog1.FileName
        If Datei = "" Then
            Exit Sub
        End If
        If LCase(Strings.Right(Datei, 3)) <> "dat" Then
            MsgBox("Dateityp falsch, es dürfen nur die dat-Dateien gewählt werden!", MsgBoxStyle.Critical, MSGBOXTitle)
            Exit Sub
        End If

        ' checken ob Datei richtig ist
        Using FileReader As New StreamReader(Datei)
            For CLI = 1 To 5
                If FileReader.EndOfStream = False Then
                    Buffer_String = FileReader.ReadLine
                    If Mid(Buffer_String, 1, 3) <> ":10" Then
                        MsgBox("ausgewählte Datei ist keine gültige Firmware-Source Datei! Versionsupdate abgebrochen.", MsgBoxStyle.Exclamation, MSGBOXTitle)
                        Exit Sub
                    End If
                End If
            Next
        End Using

        Application.DoEvents()

        ' Untouched bytes stay FF, so blocks that the file does not cover are treated as blank
        ' below.
        ReDim Adr_Reihe(82944)
        For CLI = 0 To 82944
            Adr_Reihe(CLI) = &HFF
        Next

        Using FileReader As New StreamReader(Datei)
            Do Until FileReader.EndOfStream
                Buffer_String = FileReader.ReadLine
                If Buffer_String <> ":00000001FF" Then
                    Anzahl = CShort("&H" & Mid(Buffer_String, 2, 1) & Mid(Buffer_String, 3, 1))
                    ' Characters 8-9 become the top address byte, in front of the 16-bit address
                    ' from characters 4-7. For example, ":1004300" followed by "1…" gives 0x010430
                    ' = 66608, the inverse of the converter's record layout.
                    Adr = CInt("&H" & Mid(Buffer_String, 8, 1) & Mid(Buffer_String, 9, 1) & Mid(Buffer_String, 4, 1) & Mid(Buffer_String, 5, 1) & Mid(Buffer_String, 6, 1) & Mid(Buffer_String, 7, 1))

                    ' No bounds check is made here. An address past 82944 raises an error and ends
                    ' in Error_FW_Update.
                    For CLI = 1 To Anzahl
                        Adr_Reihe(Adr + CLI - 1) = CShort("&H" & Mid(Buffer_String, 8 + CLI * 2, 1) & Mid(Buffer_String, 9 + CLI * 2, 1))
                    Next
                End If
            Loop
        End Using

        Application.DoEvents()


        ' Marks every 128-byte block that holds at least one non-FF byte.
        For Str_CLI = 0 To 647
            Adr_reihen_übertragen(Str_CLI) = False
            Dim weiter As Boolean
            weiter = False
            For CLI = 0 To 127
                If Adr_Reihe((Str_CLI * 128) + CLI) <> 255 Then
                    weiter = True
                    Exit For
                End If
            Next
            If weiter = True Then
                Adr_reihen_übertragen(Str_CLI) = True
            End If
        Next

        ' Blocks are widened to groups of four (512 bytes). For example, data only in block 5
        ' marks blocks 4 to 7, so the whole 512-byte page is sent.
        For Str_CLI = 0 To 647 Step 4
            If Adr_reihen_übertragen(Str_CLI) = True Or Adr_reihen_übertragen(Str_CLI + 1) = True Or Adr_reihen_übertragen(Str_CLI + 2) = True Or Adr_reihen_übertragen(Str_CLI + 3) = True Then
                Adr_reihen_übertragen(Str_CLI) = True
                Adr_reihen_übertragen(Str_CLI + 1) = True
                Adr_reihen_übertragen(Str_CLI + 2) = True
                Adr_reihen_übertragen(Str_CLI + 3) = True
            End If
        Next

        ' This count drives the progress bar. It includes blocks 508-511 when they are marked,
        ' although those are sent separately below, so the percentage is capped at 100.
        Dim String_Anzahl As Integer
        String_Anzahl = 0
        For Str_CLI = 0 To 647
            If Adr_reihen_übertragen(Str_CLI) = True Then
                String_Anzahl = String_Anzahl + 1
            End If
        Next

        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ' The port is opened here and only closed on success, failure or in the error handler. In
        ' loader mode the start command must be answered with READY.
        SerialPort1.PortName = Gerät.COM_Anschluss
        SerialPort1.Open()
        SerialReceiveBuffer = ""
        SerialPort1.Write("FW:UPDATE:START" & vbLf)
        DelayCOM(50)
        Buffer_String = SerialReceiveBuffer
        If InStr(Buffer_String, "FW:UPDATE:READY") = 0 Then
            MsgBox("Der Vorgang konnte nicht gestartet werden, das Gerät antwortet nicht!" & vbCr & "Schalten Sie das Gerät aus und ein und versuchen Sie es erneut!", MsgBoxStyle.Critical, MSGBOXTitle)
            ' The message has already been shown. The jump closes the port and hides the progress
            ' bar.
            GoTo Error_FW_Update
        End If

        ' übertragen
        Adr_reihen_übertragen(508) = False
        Adr_reihen_übertragen(509) = False
        Adr_reihen_übertragen(510) = False
        Adr_reihen_übertragen(511) = False
        Dim String_zähler As Integer
        Dim Fehler_gesamt As Integer
        Dim Fehler_pro_abschnitt As Integer
        Dim Prozentanzeige As Integer
        String_zähler = 0
        Fehler_gesamt = 0
        For Str_CLI = 0 To 647
            If Adr_reihen_übertragen(Str_CLI) = True Then
                String_zähler = String_zähler + 1
                Fehler_pro_abschnitt = 0
' Retry target. On each attempt the same command is rebuilt from the image.
firmware_schreiben_fehler_1:
                ' The command is "FW:WB", the block's byte address as six hex digits, 256 data
                ' digits, then LF, for 268 characters in all. For example, block 130 is address
                ' 16640 = 0x004100, so it starts "FW:WB004100".
                Buffer_String = "FW:WB"
                Buffer_String_2 = Hex((Str_CLI * 128 And &HFF0000) \ &H10000)
                If Len(Buffer_String_2) < 2 Then Buffer_String_2 = "0" & Buffer_String_2
                Buffer_String = Buffer_String & Buffer_String_2
                Buffer_String_2 = Hex((Str_CLI * 128 And &HFF00) \ &H100)
                If Len(Buffer_String_2) < 2 Then Buffer_String_2 = "0" & Buffer_String_2
                Buffer_String = Buffer_String & Buffer_String_2
                Buffer_String_2 = Hex(Str_CLI * 128 And &HFF)
                If Len(Buffer_String_2) < 2 Then Buffer_String_2 = "0" & Buffer_String_2
                Buffer_String = Buffer_String & Buffer_String_2

                For CLI = 0 To 127
                    Buffer_String_2 = Hex(Adr_Reihe((Str_CLI * 128) + CLI))
                    If Len(Buffer_String_2) < 2 Then Buffer_String_2 = "0" & Buffer_String_2
                    Buffer_String = Buffer_String & Buffer_String_2
                Next
                SerialReceiveBuffer = ""
                Buffer_String = Buffer_String & vbLf

                ' Sent in 64-character slices, with a wait of up to 10 ms after each. The reply
                ' buffer was cleared before sending, so any early reply text is kept for the check
                ' below.
                Buffer_String_2 = Buffer_String
                Do Until Buffer_String_2 = ""
                    SerialPort1.Write(Mid(Buffer_String_2, 1, 64))
                    Buffer_String_2 = Mid(Buffer_String_2, 65)
                    DelayCOM(10)
                Loop
                Application.DoEvents()
                DelayCOM(100)
                Buffer_String_2 = SerialReceiveBuffer

                ' A good reply is "FW:WB:OK" followed by an exact echo of everything after
                ' "FW:WB", including the LF: 8 + 263 = 271 characters. Any other length or content
                ' counts as a failed block.
                If Len(Buffer_String_2) = 271 Then
                    If Mid(Buffer_String_2, 1, 8) = "FW:WB:OK" Then
                        If Mid(Buffer_String, 6) = Mid(Buffer_String_2, 9) Then
                            Buffer_String = "Ok"
                        Else
                            Buffer_String = "Fehler"
                        End If
                    Else
                        Buffer_String = "Fehler"
                    End If
                Else
                    Buffer_String = "Fehler"
                End If

                ' The error count is kept per block. A block is tried at most six times, and the
                ' sixth failure aborts the whole update and leaves the device in loader mode.
                If Buffer_String = "Fehler" Then
                    Fehler_pro_abschnitt = Fehler_pro_abschnitt + 1
                    Fehler_gesamt = Fehler_gesamt + 1
                    If Fehler_pro_abschnitt <= 5 Then
                        GoTo firmware_schreiben_fehler_1
                    Else
                        MsgBox("Fehler aufgetreten! Die Firmware konnte nicht geschrieben werden!", MsgBoxStyle.Critical, MSGBOXTitle)
                        SerialPort1.Close()
                        ProgressBar1.Visible = False
                        Exit Sub
                    End If

                End If

                ' For example, 10 blocks done out of 40 gives 25 percent.
                Prozentanzeige = CInt(Int((String_zähler * 100) / String_Anzahl))
                If Prozentanzeige > 100 Then Prozentanzeige = 100
                ProgressBar1.Value = Prozentanzeige
            End If
        Next

        ' These four blocks are written even if they are all FF. For block 511, the loop ends
        ' right after the wait, so its reply is never compared and the progress bar is not
        ' advanced for it.
        For Str_CLI = 508 To 511
            String_zähler = String_zähler + 1
            Fehler_pro_abschnitt = 0
firmware_schreiben_fehler_2:
            Buffer_String = "FW:WB"
            Buffer_String_2 = Hex((Str_CLI * 128 And &HFF0000) \ &H10000)
            If Len(Buffer_String_2) < 2 Then Buffer_String_2 = "0" & Buffer_String_2
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex((Str_CLI * 128 And &HFF00) \ &H100)
            If Len(Buffer_String_2) < 2 Then Buffer_String_2 = "0" & Buffer_String_2
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(Str_CLI * 128 And &HFF)
            If Len(Buffer_String_2) < 2 Then Buffer_String_2 = "0" & Buffer_String_2
            Buffer_String = Buffer_String & Buffer_String_2

            For CLI = 0 To 127
                Buffer_String_2 = Hex(Adr_Reihe((Str_CLI * 128) + CLI))
                If Len(Buffer_String_2) < 2 Then Buffer_String_2 = "0" & Buffer_String_2
                Buffer_String = Buffer_String & Buffer_String_2
            Next
            SerialReceiveBuffer = ""
            Buffer_String = Buffer_String & vbLf

            Buffer_String_2 = Buffer_String
            Do Until Buffer_String_2 = ""
                SerialPort1.Write(Mid(Buffer_String_2, 1, 64))
                Buffer_String_2 = Mid(Buffer_String_2, 65)
                DelayCOM(10)
            Loop
            Application.DoEvents()
            DelayCOM(100)

            If Str_CLI = 511 Then Exit For

            Buffer_String_2 = SerialReceiveBuffer

            If Len(Buffer_String_2) = 271 Then
                If Mid(Buffer_String_2, 1, 8) = "FW:WB:OK" Then
                    If Mid(Buffer_String, 6) = Mid(Buffer_String_2, 9) Then
                        Buffer_String = "Ok"
                    Else
                        Buffer_String = "Fehler"
                    End If
                Else
                    Buffer_String = "Fehler"
                End If
            Else
                Buffer_String = "Fehler"
            End If

            If Buffer_String = "Fehler" Then
                Fehler_pro_abschnitt = Fehler_pro_abschnitt + 1
                Fehler_gesamt = Fehler_gesamt + 1
                If Fehler_pro_abschnitt <= 5 Then
                    GoTo firmware_schreiben_fehler_2
                Else
                    MsgBox("Fehler aufgetreten! Die Firmware konnte nicht geschrieben werden!", MsgBoxStyle.Critical, MSGBOXTitle)
                    SerialPort1.Close()
                    ProgressBar1.Visible = False
                    Exit Sub
                End If

            End If

            Prozentanzeige = CInt(Int((String_zähler * 100) / String_Anzahl))
            If Prozentanzeige > 100 Then Prozentanzeige = 100
            ProgressBar1.Value = Prozentanzeige
        Next

        ' After success the port is released and the form shows no device, so the user has to
        ' search again once the restarted device reappears.
        MsgBox("FW-Update ist erfolgreich abgeschlossen." & vbLf & "Schalten Sie bitte das Gerät erneut ein. Warten Sie, bis Gerät am USB-Anschluß erkannt wurde und verbinden Sie das Gerät wieder.", MsgBoxStyle.Information, MSGBOXTitle)

        ProgressBar1.Visible = False
        On Error Resume Next
        Close_COM_Savety()
        GerätIstNichtVerbunden()

        Exit Sub
Error_FW_Update:
        SerialPort1.Close()
        ProgressBar1.Visible = False
        ' Error 57 is the runtime's device I/O error, which is why the message suggests the device
        ' was unplugged.
        If Err.Number = 57 Then
            MsgBox("Fehler aufgetreten: " & Err.Description & vbLf & "Eventuell wurde Gerät von USB entfernt, schließen Sie bitte das Gerät wieder an.", MsgBoxStyle.Critical, MSGBOXTitle)
        Else
            MsgBox("Fehler aufgetreten: " & Err.Description, MsgBoxStyle.Critical, MSGBOXTitle)
        End If

    End Sub

    ''' <summary>
    ''' Closing the form runs Programm_Beenden, whose End statement stops the process at once.
    ''' </summary>
    Private Sub FormMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Programm_Beenden()
    End Sub

    Private Sub ButtonSchließen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSchließen.Click
        Programm_Beenden()
    End Sub

    ''' <summary>
    ''' Releases the port and then ends the application with End, so no code after a call to this
    ''' method runs.
    ''' </summary>
    Sub Programm_Beenden()
        ' Funktion: Programm beenden und COM-Port schließen
        Try
            PortStream_Backup.Close()
        Catch ex As Exception

        End Try

        If SerialPort1.IsOpen = True Then
            SerialPort1.Close()
            Delay(100)
        End If

        End
    End Sub

    ''' <summary>
    ''' Releases the backup stream and then the port, with a 100 ms pause after closing it. Callers
    ''' wrap it in On Error Resume Next, so its own failures do not surface.
    ''' </summary>
    Sub Close_COM_Savety()
        ' Funktion: COM-Port schließen
        Try
            PortStream_Backup.Close()
        Catch ex As Exception

        End Try

        If SerialPort1.IsOpen = True Then
            SerialPort1.Close()
            Delay(100)
        End If
    End Sub

    Private Sub ButtonBBNullen_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBBNullen.Click
        On Error GoTo Error_BB_Nullen
        Dim Buffer_String As String

        ' A nonzero InStr means the loader firmware is active, which has no blackbox commands.
        If InStr(Gerät.FW_Version, "Loader") Then
            MsgBox("Loader-FW ist aktiv, es ist keine Auswertung der Blackbox möglich!", MsgBoxStyle.Exclamation, MSGBOXTitle)
            Exit Sub
        End If

        SerialPort1.PortName = Gerät.COM_Anschluss
        SerialPort1.Open()

        SerialReceiveBuffer = ""
        SerialPort1.Write("BB:RESET" & vbLf)
        DelayCOM(50)
        Buffer_String = SerialReceiveBuffer

        ' Success is recognized only by the substring in the reply. Any other reply, including
        ' none within 50 ms, shows a generic error.
        If InStr(Buffer_String, "BB:RESETTED") <> 0 Then
            MsgBox("Blackbox wurde zurückgesetzt.", MsgBoxStyle.Information, MSGBOXTitle)
        Else
            MsgBox("Fehler aufgetreten!", MsgBoxStyle.Critical, MSGBOXTitle)
        End If

        On Error Resume Next
        Close_COM_Savety()
        On Error GoTo Error_BB_Nullen

        Exit Sub
Error_BB_Nullen:
        SerialPort1.Close()
        ProgressBar1.Visible = False
        MsgBox("Fehler aufgetreten: " & Err.Description, MsgBoxStyle.Critical, MSGBOXTitle)
    End Sub

    ''' <summary>
    ''' Reads the blackbox reply into Blackbox_Data: after the three-character prefix come ten
    ''' counters of four hex digits each, then 21 protocol entries of five hex bytes each. The
    ''' result is shown modally after the port has been closed.
    ''' </summary>
    Private Sub ButtonBBLesen_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBBLesen.Click
        On Error GoTo Error_BB_Lesen
        Dim Buffer_String As String, CLI As Integer

        If InStr(Gerät.FW_Version, "Loader") Then
            MsgBox("Loader-FW ist aktiv, es ist keine Auswertung der Blackbox möglich!", MsgBoxStyle.Exclamation, MSGBOXTitle)
            Exit Sub
        End If

        SerialPort1.PortName = Gerät.COM_Anschluss
        SerialPort1.Open()

        SerialReceiveBuffer = ""
        SerialPort1.Write("BB:READ" & vbLf)
        DelayCOM(50)

        Buffer_String = SerialReceiveBuffer

        ' The reply only has to contain "BB:" somewhere, but parsing always drops the first three
        ' characters, so the prefix is expected at the start.
        If InStr(Buffer_String, "BB:") <> 0 Then
            Buffer_String = Mid(Buffer_String, 4)
            ' Each counter is four hex digits converted to Short. A value of 0x8000 or more
            ' overflows CShort and ends in the error handler.
            Blackbox_Data.Overvoltage = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data.OverCurrent = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data.Overheat_Befor_KSM = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data.Overheat_While_KSM = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data._14V_Error_Befor_KSM = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data._14V_Error_While_KSM = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data.Verpolung_1 = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data.Verpolung_2 = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data.Verpolung_3 = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)
            Blackbox_Data.Dauerkurzschluss = CShort(Int("&H" & Mid(Buffer_String, 1, 4)))
            Buffer_String = Mid(Buffer_String, 5)

            ' ReDim(21) makes 22 entries, of which only 0 to 20 are filled.
            ReDim Blackbox_Data.DauerKS_Protokoll(21)
            For CLI = 0 To 20
                ' Voltage bytes are multiplied by 4, so 0x64 = 100 becomes 400. The current byte
                ' is divided by 10 and rounded by CShort, so 0x25 = 37 becomes 3.7 and is stored
                ' as 4.
                Blackbox_Data.DauerKS_Protokoll(CLI).Spannung_1s_vor_KSM = CShort(Int("&H" & Mid(Buffer_String, 1, 2)) * 4)
                Buffer_String = Mid(Buffer_String, 3)
                Blackbox_Data.DauerKS_Protokoll(CLI).Kurzschlussstrom = CShort(Int("&H" & Mid(Buffer_String, 1, 2)) / 10)
                Buffer_String = Mid(Buffer_String, 3)
                Blackbox_Data.DauerKS_Protokoll(CLI).Spannung_1s_nach_KSM = CShort(Int("&H" & Mid(Buffer_String, 1, 2)) * 4)
                Buffer_String = Mid(Buffer_String, 3)
                Blackbox_Data.DauerKS_Protokoll(CLI).Spannung_2s_nach_KSM = CShort(Int("&H" & Mid(Buffer_String, 1, 2)) * 4)
                Buffer_String = Mid(Buffer_String, 3)
                Blackbox_Data.DauerKS_Protokoll(CLI).Spannung_3s_nach_KSM = CShort(Int("&H" & Mid(Buffer_String, 1, 2)) * 4)
                Buffer_String = Mid(Buffer_String, 3)
            Next

        Else
            ' Without a recognizable reply the port is released and the dialog is not shown.
            MsgBox("Gerät antwortet nicht korrekt!", MsgBoxStyle.Critical, MSGBOXTitle)
            On Error Resume Next
            Close_COM_Savety()
            Exit Sub
        End If

        On Error Resume Next
        Close_COM_Savety()
        On Error GoTo Error_BB_Lesen

        ' The port is closed before the modal dialog opens, so the device is free while the data
        ' is viewed.
        FormBlackbox.ShowDialog()

        Exit Sub
Error_BB_Lesen:
        SerialPort1.Close()
        ProgressBar1.Visible = False
        MsgBox("Fehler aufgetreten: " & Err.Description, MsgBoxStyle.Critical, MSGBOXTitle)
    End Sub

    ''' <summary>
    ''' Reads the device's measurement table, which is stored as linked records. It fetches header
    ''' record 0, then follows the chain of object records, and for each object the chain of its
    ''' string records. Each string record becomes one MW entry, and MW is then copied into the
    ''' grid. Consecutive failed replies are retried, and a sixth failure in a row aborts.
    ''' </summary>
    Private Sub ButtonLesen_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLesen.Click
        Dim Zähler_Start As Integer, Zähler_Ende As Integer, Anzahl_Strings As Integer
        Dim Buffer_String As String, Buffer_String_2 As String, Buffer_Zahl As Double, Buffer_String_4 As String, Buffer_String_5 As String
        Dim Prozent_Gesamt_Neu As Integer
        Dim CLI_1 As Integer, CLI_2 As Integer, CLI_3 As Integer, CLI_4 As Integer, CLI_5 As Integer, Fehler_in_Folge As Short
        Dim Obj_Adr As Integer, Str_Adr As Integer
        On Error GoTo Error_MW_Lesen
        Fehler_in_Folge = 0
        DataGridView1.Rows.Clear()

        If InStr(Gerät.FW_Version, "Loader") Then
            MsgBox("Loader-FW ist aktiv, es ist keine Übertragung der Messdaten möglich!", MsgBoxStyle.Exclamation, MSGBOXTitle)
            Exit Sub
        End If

        ' In Visual Basic, an empty port name also compares equal to vbNullString, so both cases
        ' stop here.
        If Gerät.COM_Anschluss = vbNullString Then
            MsgBox("Es ist kein Gerät verbunden. Klicken Sie bitte auf die Taste 'Gerät suchen', um Verbindung zu einem Gerät herzustellen!", MsgBoxStyle.Exclamation, MSGBOXTitle)
            Exit Sub
        End If

        SerialPort1.PortName = Gerät.COM_Anschluss
        SerialPort1.Open()

        SerialReceiveBuffer = ""
        SerialPort1.Write("MW:READ0000" & vbLf)
        DelayCOM(100)
        Buffer_String = SerialReceiveBuffer

        If InStr(Buffer_String, "MW:WAS:READ") <> 0 Then
            ' Positions 12-15 hold the object count and 16-19 the next free record number, as
            ' written by ButtonSchreiben. Zähler_Ende is therefore the total of object and string
            ' records. Example: 2 objects and 3 strings send "0002" and "0006", giving Zähler_Ende 5
            ' and MW(3); MW(0) stays unused.
            Zähler_Start = CInt(Int("&H" & Mid(Buffer_String, 12, 4)))
            Zähler_Ende = CInt(Int("&H" & Mid(Buffer_String, 16, 4)) - 1)
            ReDim MW(Zähler_Ende - Zähler_Start)
        Else
            GoTo Error_MW_Lesen
        End If

        Label1.Text = "Messdaten werden gelesen..."
        ProgressBar2.Value = 0
        Panel1.Visible = True

        ' CLI_2 counts the string records read so far and is the MW index, starting at 1. The
        ' first object is always record 1, and Str_Adr is replaced by each object's reply before
        ' it is used.
        CLI_2 = 0
        Obj_Adr = 1
        Str_Adr = 2
        ' Runs once per object named in the header. The next record requested is always the one
        ' named in the previous reply, not a computed number.
        For CLI_1 = 1 To Zähler_Start
try_again:
            ' Lesen ansprechen
            SerialReceiveBuffer = ""
            ' Record numbers are sent as four hex digits, so record 10 is requested as
            ' "MW:READ000A".
            Buffer_String_2 = Hex(Obj_Adr)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Delay(10)
            SerialPort1.Write("MW:READ" & Buffer_String_2 & vbLf)
            DelayCOM(100)

            Buffer_String = SerialReceiveBuffer
            If InStr(Buffer_String, "MW:WAS:READ") <> 0 Then
                ' reset long_time_error
                Fehler_in_Folge = 0

                ' lesen
                Obj_Adr = CInt(Int("&H" & Mid(Buffer_String, 20, 4)))
                Anzahl_Strings = CInt(Int("&H" & Mid(Buffer_String, 24, 4)))
                Str_Adr = CInt(Int("&H" & Mid(Buffer_String, 28, 4)))

                ' Objektname
                Buffer_String_4 = ""
                ' Only the first nine name bytes (18 hex digits) are read, and "00" bytes are
                ' skipped. ButtonSchreiben pads names with spaces, which Trim removes further down.
                For CLI_4 = 0 To 8
                    Buffer_String_2 = Mid(Buffer_String, 36 + (CLI_4 * 2), 2)
                    If Buffer_String_2 <> "00" Then
                        Buffer_String_4 = Buffer_String_4 & Chr(CInt("&H" & Buffer_String_2))
                    End If
                Next

            Else
                ' Fehler_in_Folge counts consecutive failed reads and is reset by every good reply. A
                ' sixth failure in a row aborts.
                Fehler_in_Folge = Fehler_in_Folge + 1
                If Fehler_in_Folge > 5 Then GoTo Error_MW_Lesen
                GoTo try_again
            End If

            ' Progress is records read over Zähler_Ende. For example, with 2 objects and 3
            ' strings, after the first object and its two strings this gives (1+2)*100/5 = 60.
            Prozent_Gesamt_Neu = CInt(Int(((CLI_1 + CLI_2) * 100) / Zähler_Ende))
            If Prozent_Gesamt_Neu > 100 Then Prozent_Gesamt_Neu = 100
            ProgressBar2.Value = Prozent_Gesamt_Neu
            Application.DoEvents()

            ' The object's string count decides how many string records are followed. Each reply's
            ' positions 20-23 give the next string record.
            For CLI_3 = 1 To Anzahl_Strings
try_again_2:
                ' Lesen ansprechen
                SerialReceiveBuffer = ""
                Buffer_String_2 = Hex(Str_Adr)
                Do While Len(Buffer_String_2) < 4
                    Buffer_String_2 = "0" & Buffer_String_2
                Loop
                Delay(10)
                SerialPort1.Write("MW:READ" & Buffer_String_2 & vbLf)
                DelayCOM(100)

                Buffer_String = SerialReceiveBuffer
                If InStr(Buffer_String, "MW:WAS:READ") <> 0 Then
                    ' reset long_time_error
                    Fehler_in_Folge = 0
                    ' MW holds exactly the number of strings from the header. More string records
                    ' than that in the chain would run past MW's end and end in the error handler.
                    CLI_2 = CLI_2 + 1

                    Prozent_Gesamt_Neu = CInt(Int(((CLI_1 + CLI_2) * 100) / Zähler_Ende))
                    If Prozent_Gesamt_Neu > 100 Then Prozent_Gesamt_Neu = 100
                    ProgressBar2.Value = Prozent_Gesamt_Neu
                    Application.DoEvents()

                    ' lesen
                    Str_Adr = CInt(Int("&H" & Mid(Buffer_String, 20, 4)))
                    ' The object name is copied onto every string entry of that object, so each
                    ' grid row carries its object name.
                    MW(CLI_2).Objektname = Trim(Buffer_String_4)

                    ' Strangname bestimmen
                    Buffer_String_5 = ""
                    For CLI_4 = 0 To 8
                        Buffer_String_2 = Mid(Buffer_String, 24 + (CLI_4 * 2), 2)
                        If Buffer_String_2 <> "00" Then
                            Buffer_String_5 = Buffer_String_5 & Chr(CInt("&H" & Buffer_String_2))
                        End If

                    Next
                    MW(CLI_2).Stringname = Trim(Buffer_String_5)

                    ' Datum / Uhrzeit
                    Buffer_String_2 = ""
                    ' The date uses year 56-59, month 60-61 and day 62-63, then hour, minute and
                    ' second as two digits each. A year of FFFF shows the placeholder;
                    ' ButtonSchreiben writes FFFF there for every string.
                    If Mid(Buffer_String, 56, 4) = "FFFF" Then
                        Buffer_String_2 = "--.--.---- --:--:--"
                    Else
                        Buffer_String_2 = Buffer_String_2 & Format(Int("&H" & Mid(Buffer_String, 62, 2)), "00") & "."
                        Buffer_String_2 = Buffer_String_2 & Format(Int("&H" & Mid(Buffer_String, 60, 2)), "00") & "."
                        Buffer_String_2 = Buffer_String_2 & Format(Int("&H" & Mid(Buffer_String, 56, 4)), "0000") & " "
                        Buffer_String_2 = Buffer_String_2 & Format(Int("&H" & Mid(Buffer_String, 64, 2)), "00") & ":"
                        Buffer_String_2 = Buffer_String_2 & Format(Int("&H" & Mid(Buffer_String, 66, 2)), "00") & ":"
                        Buffer_String_2 = Buffer_String_2 & Format(Int("&H" & Mid(Buffer_String, 68, 2)), "00")
                    End If
                    ' The date shows day, month and year in that order, followed by the time.
                    MW(CLI_2).DatumUhrzeit = Buffer_String_2

                    ' Uoc
                    Buffer_String_2 = Mid(Buffer_String, 70, 4)
                    If Buffer_String_2 = "FFFF" Then
                        MW(CLI_2).Uoc = "---"
                    Else
                        ' Uoc is whole volts, so "0190" gives "400V".
                        MW(CLI_2).Uoc = Int("&H" & Buffer_String_2).ToString & "V"
                    End If

                    ' Isc
                    Buffer_String_2 = Mid(Buffer_String, 74, 4)
                    If Buffer_String_2 = "FFFF" Then
                        MW(CLI_2).Isc = "---"
                    Else
                        ' Isc is in tenths of an ampere, so "0055" = 85 gives "8.5A".
                        MW(CLI_2).Isc = Format(Int("&H" & Buffer_String_2) / 10, "0.0") & "A"
                    End If

                    ' Riso, Uiso
                    Buffer_String_2 = Mid(Buffer_String, 82, 4)
                    If Buffer_String_2 = "FFFF" Then
                        MW(CLI_2).Uiso = "---"
                        MW(CLI_2).Riso = "---"
                    Else
                        ' The Uiso text chosen here decides how Riso is scaled below: at exactly
                        ' "250V" Riso is in tenths of a megohm, and otherwise in whole megohms.
                        Buffer_String_2 = Int("&H" & Buffer_String_2) & "V"
                        MW(CLI_2).Uiso = Buffer_String_2

                        Buffer_String_2 = Mid(Buffer_String, 78, 4)
                        If MW(CLI_2).Uiso = "250V" Then
                            ' At 250 V, "0003" gives 0.3 and shows "<0.5MOhm", "0007" gives
                            ' "0.7MOhm", "000A" gives "1MOhm", and anything above 20 shows
                            ' ">20MOhm".
                            Buffer_Zahl = CDbl(Int("&H" & Buffer_String_2) / 10)
                            If Buffer_Zahl < 0.5 Then
                                MW(CLI_2).Riso = "<0.5MOhm"
                            Else
                                If Buffer_Zahl > 20 Then
                                    MW(CLI_2).Riso = ">20MOhm"
                                Else
                                    If Buffer_Zahl < 1 Then
                                        MW(CLI_2).Riso = Format(Buffer_Zahl, "0.0") & "MOhm"
                                    Else
                                        MW(CLI_2).Riso = Format(Buffer_Zahl, "0") & "MOhm"
                                    End If
                                End If
                            End If
                        Else
                            ' At any other test voltage, values below 1 or above 20 are shown as
                            ' limits, and 0x0F = 15 shows "15MOhm".
                            Buffer_Zahl = CDbl(Int("&H" & Buffer_String_2))
                            If Buffer_Zahl < 1 Then
                                MW(CLI_2).Riso = "<1MOhm"
                            Else
                                If Buffer_Zahl > 20 Then
                                    MW(CLI_2).Riso = ">20MOhm"
                                Else
                                    MW(CLI_2).Riso = Buffer_Zahl.ToString & "MOhm"
                                End If
                            End If

                        End If

                    End If

                    ' Ue
                    Buffer_String_2 = Mid(Buffer_String, 86, 4)
                    If Buffer_String_2 = "FFFF" Then
                        MW(CLI_2).Ue = "---"
                    Else
                        MW(CLI_2).Ue = Int("&H" & Buffer_String_2).ToString & "V"
                    End If

                    Buffer_String_2 = Mid(Buffer_String, 90, 4)
                    If Buffer_String_2 = "FFFF" Then
                        MW(CLI_2).Rlow = "---"
                    Else
                        ' Rlow is in tenths of an ohm, so 0x0C = 12 shows "1.2Ohm". Anything above
                        ' 10 ohm shows ">10Ohm".
                        Buffer_Zahl = CDbl(Int("&H" & Buffer_String_2) / 10)
                        If Buffer_Zahl > 10 Then
                            MW(CLI_2).Rlow = ">10Ohm"
                        Else
                            MW(CLI_2).Rlow = Format(Buffer_Zahl, "0.0") & "Ohm"
                        End If
                    End If

                    Buffer_String_2 = Mid(Buffer_String, 94, 4)
                    If Buffer_String_2 = "FFFF" Then
                        MW(CLI_2).E = "---"
                    Else
                        MW(CLI_2).E = Int("&H" & Buffer_String_2).ToString & "W/m²"
                    End If

                    Buffer_String_2 = Mid(Buffer_String, 98, 4)
                    ' The empty marker for temperature is FF9D, not FFFF. This matches the filler
                    ' ButtonSchreiben writes.
                    If Buffer_String_2 = "FF9D" Then
                        MW(CLI_2).T = "---"
                    Else
                        ' Treated as a signed 16-bit value, so "FFF6" = 65526 becomes -10. 0x8000
                        ' itself stays 32768, because the test is strictly greater.
                        Buffer_Zahl = CDbl(Int("&H" & Buffer_String_2))
                        If Buffer_Zahl > 32768 Then Buffer_Zahl = Buffer_Zahl - 65536
                        MW(CLI_2).T = Buffer_Zahl.ToString & "°C"
                    End If

                    Buffer_String_2 = Mid(Buffer_String, 102, 4)
                    If Buffer_String_2 = "FFFF" Then
                        MW(CLI_2).N = "---"
                    Else
                        ' N is in tenths of a degree, so "01C2" = 450 shows "45.0°".
                        MW(CLI_2).N = Format(Int("&H" & Buffer_String_2) / 10, "0.0") & "°"
                    End If

                    Buffer_String_2 = Mid(Buffer_String, 106, 4)
                    If Buffer_String_2 = "FFFF" Then
                        MW(CLI_2).Ib = "---"
                    Else
                        ' Ib is in hundredths of an ampere, so "04D2" = 1234 shows "12.34A".
                        MW(CLI_2).Ib = Format(Int("&H" & Buffer_String_2) / 100, "0.00") & "A"
                    End If

                Else
                    Fehler_in_Folge = Fehler_in_Folge + 1
                    If Fehler_in_Folge > 5 Then GoTo Error_MW_Lesen
                    GoTo try_again_2
                End If
            Next

        Next

        ' The grid is filled from MW(1) onward, and grid row index is MW index minus one.
        For CLI_5 = 1 To MW.Length - 1
            DataGridView1.Rows.Add()
            DataGridView1.Item(0, CLI_5 - 1).Value = MW(CLI_5).Objektname
            DataGridView1.Item(1, CLI_5 - 1).Value = MW(CLI_5).Stringname
            DataGridView1.Item(2, CLI_5 - 1).Value = MW(CLI_5).DatumUhrzeit
            DataGridView1.Item(3, CLI_5 - 1).Value = MW(CLI_5).Uoc
            DataGridView1.Item(4, CLI_5 - 1).Value = MW(CLI_5).Isc
            DataGridView1.Item(5, CLI_5 - 1).Value = MW(CLI_5).Riso
            DataGridView1.Item(6, CLI_5 - 1).Value = MW(CLI_5).Uiso
            DataGridView1.Item(7, CLI_5 - 1).Value = MW(CLI_5).Ue
            DataGridView1.Item(8, CLI_5 - 1).Value = MW(CLI_5).Rlow
            DataGridView1.Item(9, CLI_5 - 1).Value = MW(CLI_5).E
            DataGridView1.Item(10, CLI_5 - 1).Value = MW(CLI_5).T
            DataGridView1.Item(11, CLI_5 - 1).Value = MW(CLI_5).N
            DataGridView1.Item(12, CLI_5 - 1).Value = MW(CLI_5).Ib
        Next

        On Error Resume Next
        Close_COM_Savety()
        On Error GoTo Error_MW_Lesen

        Label1.Text = "Messdaten wurden gelesen"
        ' The status text stays visible for one second before the panel hides.
        Delay(1000)
        Panel1.Visible = False

        Exit Sub

' Also reached by the GoTo statements above without a runtime error, in which case the message
' carries an empty description.
Error_MW_Lesen:
        Panel1.Visible = False
        If Err.Number = 57 Then
            MsgBox("Fehler aufgetreten: " & Err.Description & vbLf & "Eventuell wurde Gerät von USB entfernt, schließen Sie bitte das Gerät wieder an.", MsgBoxStyle.Critical, MSGBOXTitle)
        Else
            MsgBox("Fehler aufgetreten: " & Err.Description, MsgBoxStyle.Critical, MSGBOXTitle)
        End If
        On Error Resume Next
        Close_COM_Savety()
    End Sub

    ''' <summary>
    ''' Throughout the form, the grid's last row is treated as the empty entry row, so data rows run
    ''' from 0 to Count-2. This handler leaves exactly one data row.
    ''' </summary>
    Private Sub ButtonNeu_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNeu.Click
        DataGridView1.Rows.Clear()
        DataGridView1.Rows.Add()
        DataGridView1.Item(0, 0).Value = "Objekt1"
        DataGridView1.Item(1, 0).Value = "String1"
    End Sub

    ''' <summary>
    ''' Turns the grid into the device's linked record layout and writes it. Runs of consecutive
    ''' rows with the same object name form one object, and each row is one string. After the header
    ''' record come all object records, then all string records, then five zeroed records, the
    ''' current time and a reinit command. Fehler_Cli is shared by every stage and never reset, so
    ''' six failed replies in total abort the write.
    ''' </summary>
    Private Sub ButtonSchreiben_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSchreiben.Click
        Dim Adr_max As Integer, String_max As Integer, Objekt_Liste() As sMS_Objsatz, String_adr As Integer
        Dim String_max2 As Integer
        Dim String_Liste() As sMS_Strsatz
        Dim CLI As Integer, Buffer_String As String, Buffer_String_2 As String
        Dim Fehler_Cli As Short
        On Error GoTo ERROR_MW_SCHREIBEN
        Dim Objekt_Zähler As Integer
        Dim String_Zähler As Integer
        Dim Objekt_Name_bearbeitet As String
        Objekt_Name_bearbeitet = ""

        If Gerät.COM_Anschluss = vbNullString Then
            MsgBox("Es ist kein Gerät verbunden. Klicken Sie bitte auf die Taste 'Gerät suchen', um Verbindung zu einem Gerät herzustellen!", MsgBoxStyle.Exclamation, MSGBOXTitle)
            Exit Sub
        End If

        ' A count of 1 means only the entry row exists.
        If DataGridView1.Rows.Count() = 1 Then
            MsgBox("Es sind keine Messdaten vorhanden. Geben Sie bitte mindenstens ein Objekt und ein String in die Tabelle ein!", MsgBoxStyle.Exclamation, MSGBOXTitle)
            Exit Sub
        End If

        ReDim MW(DataGridView1.Rows.Count() - 1)

        Adr_max = 0
        String_max = 0
        String_max2 = 0
        String_adr = 1
        For CLI = 1 To DataGridView1.Rows.Count() - 1
            ' An unset cell also compares equal to "" here, so an object name is required in every
            ' row.
            If DataGridView1.Item(0, CLI - 1).Value = "" Then
                MsgBox("In der Zeile " & CLI.ToString & " fehlt die Bezeichnung des Obejktes!", MsgBoxStyle.Exclamation, MSGBOXTitle)
                Exit Sub
            End If
            ' Only the previous row is compared, so an object name that appears again after a
            ' different one starts a new object.
            If DataGridView1.Item(0, CLI - 1).Value <> Objekt_Name_bearbeitet Then
                Adr_max = Adr_max + 1
                ReDim Preserve Objekt_Liste(Adr_max)
                Objekt_Name_bearbeitet = DataGridView1.Item(0, CLI - 1).Value
                Objekt_Liste(Adr_max).Obj_Name = Objekt_Name_bearbeitet
                String_max2 = 1
            Else
                String_max2 = String_max2 + 1
            End If

            ' A blank string name is filled with its position inside the object and written back
            ' into the grid. For example, the third row of an object becomes "String3".
            If DataGridView1.Item(1, CLI - 1).Value = "" Then
                DataGridView1.Item(1, CLI - 1).Value = "String" & String_max2.ToString
            End If

            String_max = String_max + 1
            ReDim Preserve String_Liste(String_max)
            String_Liste(String_max).Str_Name = DataGridView1.Item(1, CLI - 1).Value
        Next

        ' Objects get record numbers 1 to Adr_max and strings the numbers after them. For example,
        ' 2 objects and 3 strings give objects 1-2, strings 3-5, and String_adr ends at 6, which
        ' the header sends.
        For Objekt_Zähler = 1 To Adr_max
            Objekt_Liste(Objekt_Zähler).Adr = CShort(String_adr)
            String_adr = String_adr + 1
        Next
        ' The first object's previous link and the last object's next link are never set and stay
        ' 0.
        For Objekt_Zähler = 2 To Adr_max
            Objekt_Liste(Objekt_Zähler).Adr_voriges_Obj = Objekt_Liste(Objekt_Zähler - 1).Adr
        Next
        For Objekt_Zähler = 1 To Adr_max - 1
            Objekt_Liste(Objekt_Zähler).Adr_nächstes_Obj = Objekt_Liste(Objekt_Zähler + 1).Adr
        Next

        For String_Zähler = 1 To String_max
            String_Liste(String_Zähler).Adr = CShort(String_adr)
            String_adr = String_adr + 1
        Next
        ' String links run through all strings across object borders, so the last string of one
        ' object links to the first string of the next object.
        For String_Zähler = 2 To String_max
            String_Liste(String_Zähler).Adr_voriger_Str = String_Liste(String_Zähler - 1).Adr
        Next
        For String_Zähler = 1 To String_max - 1
            String_Liste(String_Zähler).Adr_nächster_Str = String_Liste(String_Zähler + 1).Adr
        Next

        Objekt_Name_bearbeitet = ""
        Objekt_Zähler = 0
        String_Zähler = 0
        String_max2 = 0

        ' A second pass records each object's first and last string record and counts its strings.
        ' The count starts from 0 because new array elements start zeroed.
        For CLI = 1 To DataGridView1.Rows.Count() - 1
            String_Zähler = String_Zähler + 1
            If DataGridView1.Item(0, CLI - 1).Value <> Objekt_Name_bearbeitet Then
                Objekt_Name_bearbeitet = DataGridView1.Item(0, CLI - 1).Value
                Objekt_Zähler = Objekt_Zähler + 1
                Objekt_Liste(Objekt_Zähler).Adr_erster_Str = String_Liste(String_Zähler).Adr
                String_max2 = 1
            End If

            Objekt_Liste(Objekt_Zähler).Anzahl_Strings = CShort(Objekt_Liste(Objekt_Zähler).Anzahl_Strings + 1)
            Objekt_Liste(Objekt_Zähler).Adr_letzter_Str = String_Liste(String_Zähler).Adr

        Next


        ' übertragen =============================================================================================================================================
        SerialPort1.PortName = Gerät.COM_Anschluss
        SerialPort1.Open()

        Label1.Text = "Messdaten werden geschrieben..."
        ProgressBar2.Value = 0
        Panel1.Visible = True

' Header retry target. The header is rebuilt on each attempt.
Schleife_3:
        SerialReceiveBuffer = ""
        ' Header record 0 carries the object count and the next free record number. ButtonLesen
        ' reads these back as Zähler_Start and Zähler_Ende + 1.
        Buffer_String = "MW:WRITE0000"
        ' The header is "MW:WRITE0000", the object count and the next free record number, each as
        ' four hex digits. For example, 2 objects and 3 strings give "MW:WRITE000000020006".
        Buffer_String_2 = Hex(Adr_max)
        Do While Len(Buffer_String_2) < 4
            Buffer_String_2 = "0" & Buffer_String_2
        Loop
        Buffer_String = Buffer_String & Buffer_String_2
        Buffer_String_2 = Hex(String_adr)
        Do While Len(Buffer_String_2) < 4
            Buffer_String_2 = "0" & Buffer_String_2
        Loop
        Buffer_String = Buffer_String & Buffer_String_2
        Buffer_String = Buffer_String & vbLf

        Delay(10)
        Buffer_String_2 = Buffer_String
        Do Until Buffer_String_2 = ""
            SerialPort1.Write(Mid(Buffer_String_2, 1, 64))
            Buffer_String_2 = Mid(Buffer_String_2, 65)
            DelayCOM(10)
        Loop
        Application.DoEvents()
        DelayCOM(200)

        Buffer_String_2 = SerialReceiveBuffer
        If InStr(Buffer_String_2, "MW:WRITTEN") = 0 Then
            Fehler_Cli = Fehler_Cli + 1
            If Fehler_Cli <= 5 Then
                GoTo Schleife_3
            Else
                GoTo ERROR_MW_SCHREIBEN
            End If
        End If

        String_Zähler = 0
        For Objekt_Zähler = 1 To Adr_max
Schleife_2:
            SerialReceiveBuffer = ""
            ' An object record is its record number, its own address, the previous and next
            ' object, the string count, and the first and last string, each as four hex digits,
            ' followed by the name.
            Buffer_String = "MW:WRITE"
            Buffer_String_2 = Hex(Objekt_Zähler)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(Objekt_Liste(Objekt_Zähler).Adr)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(Objekt_Liste(Objekt_Zähler).Adr_voriges_Obj)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(Objekt_Liste(Objekt_Zähler).Adr_nächstes_Obj)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(Objekt_Liste(Objekt_Zähler).Anzahl_Strings)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(Objekt_Liste(Objekt_Zähler).Adr_erster_Str)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(Objekt_Liste(Objekt_Zähler).Adr_letzter_Str)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2

            ' Names are sent as the hex code of each character, padded to 16 with spaces (0x20).
            ' Longer names are sent in full, but ButtonLesen keeps only the first nine characters.
            For CLI = 1 To Len(Objekt_Liste(Objekt_Zähler).Obj_Name)
                Buffer_String_2 = Mid(Objekt_Liste(Objekt_Zähler).Obj_Name, CLI, 1)
                Buffer_String_2 = Hex(Asc(Buffer_String_2))
                Buffer_String = Buffer_String & Buffer_String_2
            Next
            For CLI = Len(Objekt_Liste(Objekt_Zähler).Obj_Name) + 1 To 16
                Buffer_String = Buffer_String & Hex(Asc(" "))
            Next

            Buffer_String = Buffer_String & vbLf

            Delay(10)
            Buffer_String_2 = Buffer_String
            Do Until Buffer_String_2 = ""
                SerialPort1.Write(Mid(Buffer_String_2, 1, 64))
                Buffer_String_2 = Mid(Buffer_String_2, 65)
                DelayCOM(10)
            Loop
            Application.DoEvents()
            DelayCOM(200)

            Buffer_String_2 = SerialReceiveBuffer
            If InStr(Buffer_String_2, "MW:WRITTEN") <> 0 Then
                ' No strings have been written yet, so progress counts objects only.
                CLI = CInt(Int(((Objekt_Zähler + String_Zähler) * 100) / (Adr_max + String_max)))
                If CLI > 100 Then CLI = 100
                ProgressBar2.Value = CLI
                Application.DoEvents()
            Else
                Fehler_Cli = Fehler_Cli + 1
                If Fehler_Cli <= 5 Then
                    GoTo Schleife_2
                Else
                    GoTo ERROR_MW_SCHREIBEN
                End If

            End If
        Next

        For String_Zähler = 1 To String_max
Schleife:
            SerialReceiveBuffer = ""
            Buffer_String = "MW:WRITE"
            ' String records follow the objects, so string j is written as record Adr_max + j.
            Buffer_String_2 = Hex(Adr_max + String_Zähler)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(String_Liste(String_Zähler).Adr)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(String_Liste(String_Zähler).Adr_voriger_Str)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String_2 = Hex(String_Liste(String_Zähler).Adr_nächster_Str)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2

            For CLI = 1 To Len(String_Liste(String_Zähler).Str_Name)
                Buffer_String_2 = Mid(String_Liste(String_Zähler).Str_Name, CLI, 1)
                Buffer_String_2 = Hex(Asc(Buffer_String_2))
                Buffer_String = Buffer_String & Buffer_String_2
            Next
            For CLI = Len(String_Liste(String_Zähler).Str_Name) + 1 To 16
                Buffer_String = Buffer_String & Hex(Asc(" "))
            Next

            ' After the name, every measurement field is sent as F digits, with FF9D in the
            ' temperature field. ButtonLesen then shows each value as "---" and the date as the
            ' placeholder.
            Buffer_String = Buffer_String & "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF9DFFFFFFFF"
            Buffer_String = Buffer_String & vbLf

            Delay(10)
            Buffer_String_2 = Buffer_String
            Do Until Buffer_String_2 = ""
                SerialPort1.Write(Mid(Buffer_String_2, 1, 64))
                Buffer_String_2 = Mid(Buffer_String_2, 65)
                DelayCOM(10)
            Loop
            Application.DoEvents()
            DelayCOM(200)

            Buffer_String_2 = SerialReceiveBuffer
            If InStr(Buffer_String_2, "MW:WRITTEN") <> 0 Then
                ' After its loop, Objekt_Zähler is Adr_max + 1, hence the -1. For example, 2
                ' objects and 3 strings give (3+1-1)*100/5 = 60 after the first string.
                CLI = CInt(Int(((Objekt_Zähler + String_Zähler - 1) * 100) / (Adr_max + String_max)))
                If CLI > 100 Then CLI = 100
                ProgressBar2.Value = CLI
                Application.DoEvents()
            Else
                Fehler_Cli = Fehler_Cli + 1
                If Fehler_Cli <= 5 Then
                    GoTo Schleife
                Else
                    GoTo ERROR_MW_SCHREIBEN
                End If

            End If
        Next

' Writes five all-zero records right after the last string. The retry label sits before the For,
' so any failure restarts all five.
Schleife_6:
        For CLI = 1 To 5
            SerialReceiveBuffer = ""
            Buffer_String = "MW:WRITE"
            Buffer_String_2 = Hex(Adr_max + String_max + CLI)
            Do While Len(Buffer_String_2) < 4
                Buffer_String_2 = "0" & Buffer_String_2
            Loop
            Buffer_String = Buffer_String & Buffer_String_2
            Buffer_String = Buffer_String & "0000000000000000000000000000000000000000000000000000000000000000000000000000000000"
            Buffer_String = Buffer_String & vbLf

            Delay(10)
            Buffer_String_2 = Buffer_String
            Do Until Buffer_String_2 = ""
                SerialPort1.Write(Mid(Buffer_String_2, 1, 64))
                Buffer_String_2 = Mid(Buffer_String_2, 65)
                DelayCOM(10)
            Loop
            Application.DoEvents()
            DelayCOM(100)

            Buffer_String_2 = SerialReceiveBuffer
            If InStr(Buffer_String_2, "MW:WRITTEN") <> 0 Then

            Else
                Fehler_Cli = Fehler_Cli + 1
                If Fehler_Cli <= 5 Then
                    GoTo Schleife_6
                Else
                    GoTo ERROR_MW_SCHREIBEN
                End If
            End If

        Next

        ' The device clock is set as seconds, minutes, 24-hour hours, day, month and two-digit
        ' year, two digits each. For example, 14:05:09 starts the payload with "090514". The loop
        ' repeats until the device confirms or the shared error count exceeds five.
        Do
            SerialReceiveBuffer = ""
            Buffer_String = "MW:TIME:WRITE"
            Buffer_String = Buffer_String & Format(Now, "ssmmHHddMMyy")
            Buffer_String = Buffer_String & vbLf

            Delay(10)
            Buffer_String_2 = Buffer_String
            Do Until Buffer_String_2 = ""
                SerialPort1.Write(Mid(Buffer_String_2, 1, 64))
                Buffer_String_2 = Mid(Buffer_String_2, 65)
                DelayCOM(10)
            Loop
            Application.DoEvents()
            DelayCOM(200)

            Buffer_String_2 = SerialReceiveBuffer
            If InStr(Buffer_String_2, "MW:TIME:WRITTEN") <> 0 Then
                Exit Do
            Else
                Fehler_Cli = Fehler_Cli + 1
                If Fehler_Cli <= 5 Then

                Else
                    GoTo ERROR_MW_SCHREIBEN
                End If
            End If
        Loop

        ' The final command is retried under the same shared error limit. Only its confirmation
        ' leads to the success message.
        Do
            SerialReceiveBuffer = ""
            Buffer_String = "MW:REINIT" & vbLf

            Delay(10)
            Buffer_String_2 = Buffer_String
            Do Until Buffer_String_2 = ""
                SerialPort1.Write(Mid(Buffer_String_2, 1, 64))
                Buffer_String_2 = Mid(Buffer_String_2, 65)
                DelayCOM(10)
            Loop
            Application.DoEvents()
            DelayCOM(200)

            Buffer_String_2 = SerialReceiveBuffer
            If InStr(Buffer_String_2, "MW:REINITIALISED") <> 0 Then
                Exit Do
            Else
                Fehler_Cli = Fehler_Cli + 1
                If Fehler_Cli <= 5 Then

                Else
                    GoTo ERROR_MW_SCHREIBEN
                End If
            End If
        Loop

        On Error Resume Next
        Close_COM_Savety()
        On Error GoTo ERROR_MW_SCHREIBEN

        Label1.Text = "Messdaten wurden ins Gerät geschrieben"
        Delay(1000)
        Panel1.Visible = False

        Exit Sub
' Also reached through GoTo when a reply was wrong, with an empty error description.
ERROR_MW_SCHREIBEN:
        ProgressBar1.Visible = False
        Panel1.Visible = False
        If Err.Number = 57 Then
            MsgBox("Fehler aufgetreten: " & Err.Description & vbLf & "Eventuell wurde Gerät von USB entfernt, schließen Sie bitte das Gerät wieder an.", MsgBoxStyle.Critical, MSGBOXTitle)
        Else
            MsgBox("Fehler aufgetreten: " & Err.Description, MsgBoxStyle.Critical, MSGBOXTitle)
        End If
        On Error Resume Next
        Close_COM_Savety()
    End Sub

    ''' <summary>
    ''' Writes the grid as semicolon-separated text: a 13-column header, then one line per data row,
    ''' each of its 13 cells followed by ";", so every data line ends with a semicolon. The rows
    ''' come from the grid as it stands, so names filled in by ButtonSchreiben are included.
    ''' </summary>
    Private Sub ButtonExport_Click(sender As System.Object, e As System.EventArgs) Handles ButtonExport.Click
        On Error GoTo ERROR_MW_EXPORT
        Dim Datei As String
        Dim CLI_1 As Integer, CLI_2 As Integer, Buffer_String As String
        Datei = ""
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Title = "Messdaten speichern unter..."
        SaveFileDialog1.Filter = "csv-Dateien (*.csv)|*.csv"
        SaveFileDialog1.ShowDialog()
        SaveFileDialog1.InitialDirectory = ""
        Datei = SaveFileDialog1.FileName
        If Datei = "" Then
            Exit Sub
        End If
        If LCase(Strings.Right(Datei, 3)) <> "csv" Then
            MsgBox("Dateityp falsch, es dürfen nur die csv-Dateien ausgewählt werden!", MsgBoxStyle.Critical, MSGBOXTitle)
            Exit Sub
        End If

        ' StreamWriter replaces an existing file with the same name.
        Using FileWriter As StreamWriter = New StreamWriter(Datei)
            Buffer_String = "Objekt;String;Datum/Uhrzeit;Uoc;Isc;Riso;Uiso;Ue;Rlow;E;T;N;Ib"
            FileWriter.WriteLine(Buffer_String)
            For CLI_2 = 1 To DataGridView1.Rows.Count() - 1
                Buffer_String = ""
                For CLI_1 = 0 To 12
                    Buffer_String = Buffer_String + (DataGridView1.Item(CLI_1, CLI_2 - 1).Value + ";")
                Next
                FileWriter.WriteLine(Buffer_String)
            Next

        End Using

        Application.DoEvents()

        MsgBox("Messdaten wurden exportiert", MsgBoxStyle.Information, MSGBOXTitle)

        Exit Sub
ERROR_MW_EXPORT:
        MsgBox("Fehler aufgetreten: " & Err.Description, MsgBoxStyle.Critical, MSGBOXTitle)
    End Sub

    ''' <summary>
    ''' Numbers the new object by the count of object-name runs plus one. For example, rows A, A, B
    ''' form two runs and give "Objekt3".
    ''' </summary>
    Private Sub ButtonObjektPlus_Click(sender As System.Object, e As System.EventArgs) Handles ButtonObjektPlus.Click
        Dim CLI As Short, Obj_Name_bearbeitet As String
        Obj_Name_bearbeitet = ""
        CLI = 1
        For CLI_2 As Integer = 1 To (DataGridView1.Rows.Count() - 1)
            If DataGridView1.Item(0, CLI_2 - 1).Value <> Obj_Name_bearbeitet Then
                CLI = CLI + 1
                Obj_Name_bearbeitet = DataGridView1.Item(0, CLI_2 - 1).Value
            End If
        Next
        DataGridView1.Rows.Add()
        ' After Add, the new row is at Count-2, because the entry row stays last.
        DataGridView1.Item(0, DataGridView1.Rows.Count() - 2).Value = "Objekt" & CLI.ToString
        DataGridView1.Item(1, DataGridView1.Rows.Count() - 2).Value = "String1"
        ' Scrolls so that the last grid row is visible after the addition.
        DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.Rows.Count() - 1

    End Sub

    ''' <summary>
    ''' Takes the object of the last data row. The new string is numbered by how many rows anywhere
    ''' in the grid carry that object name, plus one. With no data rows there is no object, and
    ''' nothing is added.
    ''' </summary>
    Private Sub ButtonStringPlus_Click(sender As System.Object, e As System.EventArgs) Handles ButtonStringPlus.Click
        Dim CLI As Short, Objekt_Name As String
        If DataGridView1.Rows.Count() = 1 Then Exit Sub
        Objekt_Name = DataGridView1.Item(0, DataGridView1.Rows.Count() - 2).Value
        CLI = 1
        For CLI_2 As Integer = 1 To (DataGridView1.Rows.Count() - 1)
            If DataGridView1.Item(0, CLI_2 - 1).Value = Objekt_Name Then
                CLI = CLI + 1
            End If
        Next
        DataGridView1.Rows.Add()
        ' For example, if the last object already appears in two rows, the new row is named
        ' "String3".
        DataGridView1.Item(0, DataGridView1.Rows.Count() - 2).Value = Objekt_Name
        DataGridView1.Item(1, DataGridView1.Rows.Count() - 2).Value = "String" & CLI.ToString
        DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.Rows.Count() - 1
    End Sub
End Class
