' Configures and tests a DMX pixel converter over a serial port, and uploads Intel HEX firmware to
' a bootloader on the same port. Device commands and DMX frames begin with a short break made with
' BreakState and then a command byte with its fields. Bootloader page frames instead begin with a
' 0x98 byte. Fader moves are collected in the DMX array and sent by DMXTimer_Tick.
' Serial_DataReceived has two modes, chosen by the AvrFlasher check box: short replies that start
' with a letter, or framed bootloader packets read by a state machine with 0x66 escaping. For an
' upload, ReadFlashHEXFile fills AVRFlashBuffer, and TimerAVRFlash_Tick sends one page each time
' an 0xA2 packet sets AVRFlashState to SEND_NEXT_DATA; settings can also be saved to and loaded
' from a five-line text file.
Imports System
Imports System.IO.Ports
Imports System.IO

Public Class Form1

    ' Deklaration der benötigten Variablen
    Private RefreshMode As Byte = 0             ' In welchen Modus befindet sich der Pixel Konverter
    ''' <summary>
    ''' 514 bytes, of which DMXTimer_Tick sends the first 513. Index 0 stays 0 as the start code,
    ''' and indices 1 to 512 carry channels 1 to 512. DMX_ChannelChanged writes channel values at
    ''' start address plus fader tag minus one. Index 513 is never sent.
    ''' </summary>
    Private DMX(0 To 513) As Byte               ' Vorbereiten des Pakets für die Dxt-Pixel-Prpo
    ''' <summary>
    ''' DMX_ChannelChanged sets this flag and DMXTimer_Tick clears it, so a DMX frame goes out only
    ''' when at least one fader has moved since the last send.
    ''' </summary>
    Private DMXChanged As Boolean = False

    ' Serielles Paket vom Bootloader
    Private Class cAVRFlashPacket
        ''' <summary>
        ''' Taken from the first byte after the start byte. Serial_DataReceived acts on a packet's
        ''' command only when this is 1.
        ''' </summary>
        Public direction As Byte
        ''' <summary>
        ''' Taken from the second byte. Serial_DataReceived selects its action by this value, for
        ''' example 0xA2 to request the next page or 0xA3 to report the page size.
        ''' </summary>
        Public command As Byte
        ''' <summary>
        ''' Built little-endian from the third and fourth bytes. It sizes Buff and sets the byte
        ''' count at which the footer is expected.
        ''' </summary>
        Public datalen As UShort
        ''' <summary>
        ''' Taken from the fifth byte. The packet is accepted only if this byte plus the sum of all
        ''' Buff bytes is 0 modulo 256.
        ''' </summary>
        Public chksum As UShort
        ''' <summary>
        ''' Holds exactly datalen payload bytes. It is set to Nothing at each start byte and resized
        ''' once the length is known.
        ''' </summary>
        Public Buff() As Byte
    End Class

    ''' <summary>
    ''' A single instance, reused for every incoming bootloader packet. Its fields are overwritten
    ''' as the next packet's bytes arrive.
    ''' </summary>
    Private AVRFlashPacket As New cAVRFlashPacket
    ''' <summary>
    ''' Counts the bytes taken since the start byte: 0 is direction, 1 is command, 2 and 3 are
    ''' length, 4 is checksum, and 5 onward are data stored at Buff(count - 5).
    ''' </summary>
    Private AVRFlashPacketCnt As Long = 0
    ''' <summary>
    ''' Running sum of the payload bytes modulo 256. It is compared with chksum when the closing
    ''' 0x98 arrives.
    ''' </summary>
    Private AVRFlashPacketCksum As UShort = 0
    ''' <summary>
    ''' IDLE waits for a 0x98 start byte, RCV_DATA collects header and payload, and RCV_FOOTER
    ''' expects the closing 0x98 before the packet is checked and handled.
    ''' </summary>
    Private Enum eAVRFlashPacketState As Integer
        IDLE = 0
        RCV_DATA = 1
        RCV_FOOTER = 2
    End Enum
    Private AVRFlashPacketState As eAVRFlashPacketState = eAVRFlashPacketState.IDLE

    ' Status des AVR-Flashens
    Private Enum eAVRFlashState As Integer
        IDLE = 0
        ''' <summary>
        ''' Set only when an 0xA2 packet arrives. TimerAVRFlash_Tick sends a page only in this state
        ''' and then returns to IDLE, so each page waits for its own request.
        ''' </summary>
        SEND_NEXT_DATA = 1
    End Enum

    ' Aktueller Status des AVR-Flashens
    Private AVRFlashState As eAVRFlashState = eAVRFlashState.IDLE

    ' Dateiname und Dateizugriff
    Private AVRFlashFile As String
    ''' <summary>
    ''' File number from FreeFile. The file is open only while ReadFlashHEXFile runs.
    ''' </summary>
    Private AVRFlashFileID As Integer

    ' Speicher für AVR-Flash, gelesene Daten und Upload-Zeiger
    Private AVRFlashBuffer() As Byte
    ''' <summary>
    ''' Index of the next AVRFlashBuffer byte to send. StartAVRFlash resets it to 0 and
    ''' TimerAVRFlash_Tick advances it by one per data byte.
    ''' </summary>
    Private AVRFlashBufferCnt As UShort = 0

    ' Start-Adresse
    Private AVRFlashStartAddress As UInteger = 0

    ' Von der seriellen Schnittstelle gelesene Daten werden hier zwischengespeichert
    Private PufferString As String

    ' Delegaten zum sicheren Threadübergang
    Private Delegate Sub DelegateSub()
    ''' <summary>
    ''' Serial_DataReceived runs on a thread owned by the SerialPort. Calling StopAVRFlash through
    ''' Me.Invoke with this delegate makes its control changes happen on the UI thread.
    ''' </summary>
    Private DoStopAVRFlash As New DelegateSub(AddressOf StopAVRFlash)
    Private Delegate Sub DelegateStringSub(ByVal S As String)
    ''' <summary>
    ''' Used with Me.Invoke in the same way, so that log lines are appended to the AVRFlash text box
    ''' on the UI thread.
    ''' </summary>
    Private DelAVRFlashTextOut As New DelegateStringSub(AddressOf AVRFlashTextOut)

    ' Produktinformationen
    Private ProductID As UShort                     ' Die ID des Produkts (zu Text konvertieren)
    ''' <summary>
    ''' Taken from the four little-endian bytes of an 0xA3 packet. TimerAVRFlash_Tick sizes every
    ''' page frame by it, so an upload uses whatever value arrived last, or 0 if none has.
    ''' </summary>
    Private PageSize As UInteger                    ' Die Größe eines Flashpage im Controller
    ''' <summary>
    ''' Rebuilt character by character from the payload of each 0xFE packet.
    ''' </summary>
    Public CurrentAVRVer As String = ""

    ' Hilfsvariable zum Abfragen ob die Form geladen wurde
    Private FormLoaded As Boolean = False
    ''' <summary>
    ''' Set by DE_Button and EN_Button. The Select Case blocks match only "deutsch" and "english",
    ''' so any other value shows none of those messages.
    ''' </summary>
    Private Language As String = "deutsch"

    ''' <summary>
    ''' Declared WithEvents so that Serial_DataReceived can handle its DataReceived event.
    ''' Form1_FormClosing disposes it and sets it to Nothing.
    ''' </summary>
    Private WithEvents Serial As New SerialPort

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Serial_DataReceived sets controls and shows message boxes directly from the serial
        ' thread when handling device replies. Turning this check off stops WinForms from throwing
        ' for those cross-thread calls.
        Control.CheckForIllegalCrossThreadCalls = False

        ' Beim Öffnen des Programmes werden einige Standartwerte eingetragen.

        AvrFlasher.Visible = False

        StartAdresse.Value = 1
        StartAdresse.Minimum = 1
        StartAdresse.Maximum = 512
        ' Setting Farben here raises Farben_ValueChanged. UpdateMaxVPixel returns at once because
        ' FormLoaded is still False, so the SegmentLength maximum set just below is kept.
        Farben.Value = 3
        Farben.Minimum = 1
        Farben.Maximum = 6
        SegmentLength.Value = 1
        SegmentLength.Minimum = 1
        ' 375 equals floor(375 * 3 * 2^0 / 3), the value UpdateMaxVPixel gives for mode 0 and 3
        ' colours, which are the starting values.
        SegmentLength.Maximum = 375

        ' Es wird nach Verfügbaren eingeschlossenen Ports gesucht

        PortsRefresh.PerformClick()
        ' The compact height, matching the hidden flasher group. AvrFlasher_CheckedChanged
        ' switches between 300 and 550.
        Me.Height = 300

        ' From here on, UpdateMaxVPixel recalculates SegmentLength.Maximum whenever colours or
        ' refresh mode change.
        FormLoaded = True


    End Sub

    ' Wenn das Programm geschlossen wird, den TürSchließdienst spielen.

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Wenn noch Verbindung zum Port besteht, den port schließen

        If Not Serial Is Nothing Then

            ' Wenn noch Verbindung zum Port besteht, den port schließen

            If Serial.IsOpen Then
                ' The port is closed and disposed only if it is open. A closed port keeps its
                ' object until the form goes away.
                Serial.Close()
                Serial.Dispose()
                ' Setting the field to Nothing detaches the WithEvents handler, so no further
                ' DataReceived events reach the form.
                Serial = Nothing
            End If

        End If


    End Sub

    ' Sendet Konfigurationsdaten an den Pixel Converter 
    Private Sub Config_button_Click(sender As Object, e As EventArgs) Handles Config_button.Click

        ' A 513-byte zeroed array is built, but only its first 7 bytes are written to the port.
        Dim frame() As Byte = New Byte() {}
        Array.Resize(frame, 513)
        For b = 0 To 512
            frame(b) = 0
        Next
        ' Layout: a leading byte 0xA5, start address high and low, colour count, segment length
        ' high and low, and refresh mode. For example, start 300 and length 375 give 0x01 0x2C and
        ' 0x01 0x77.
        frame(0) = &HA5
        frame(1) = CType(StartAdresse.Value, Int16) >> 8
        frame(2) = CType(StartAdresse.Value, Int16) And 255
        frame(3) = CType(Farben.Value, Byte)
        frame(4) = CType(SegmentLength.Value, Int16) >> 8
        frame(5) = CType(SegmentLength.Value, Int16) And 255
        frame(6) = RefreshMode
        Try

            ' The break comes before the bytes, as for every command to the device. BreakState on
            ' a closed port throws, and the Catch below reports that as no port open.
            Serial.BreakState = True
            Threading.Thread.Sleep(1)
            Serial.BreakState = False
            Serial.Write(frame, 0, 7)
        Catch ex As Exception
            ' Any exception from the break or the write is shown with this one message.
            MessageBox.Show("Kein Port geöffnet !")
        End Try



    End Sub

    ' Schalt einen Kanal an
    Private Sub TestButton_Click(sender As Object, e As EventArgs) Handles TestButton.Click

        ' Sized to 521 further down, so the writes up to Startadr + 8 stay inside the array for
        ' any start address up to 512.
        Dim frame() As Byte = New Byte() {}
        Dim Startadr As Int16 = 0

        ' The port is checked up front, because here BreakState and Write are not wrapped in Try.
        If Not Serial.IsOpen Then
            MessageBox.Show("Kein Port geöffnet !")
            Exit Sub
        End If

        Startadr = CType(StartAdresse.Value, Int16)
        Array.Resize(frame, 521)
        For b = 0 To 512
            frame(b) = 0
        Next
        ' Start code 0, then 0xFF on channels Startadr, Startadr + 4 and Startadr + 8. Start
        ' address 1 lights channels 1, 5 and 9. The 8 bytes past channel 512 are never sent, so
        ' near the end only the channels up to 512 light.
        frame(0) = 0
        frame(Startadr) = &HFF
        frame(Startadr + 1) = 0
        frame(Startadr + 2) = 0
        frame(Startadr + 3) = 0
        frame(Startadr + 4) = &HFF
        frame(Startadr + 5) = 0
        frame(Startadr + 6) = 0
        frame(Startadr + 7) = 0
        frame(Startadr + 8) = &HFF

        Serial.BreakState = True
        Threading.Thread.Sleep(1)
        Serial.BreakState = False
        ' 513 bytes are sent: the start code and 512 channels.
        Serial.Write(frame, 0, 513)

    End Sub

    ' Behandlung der einzelnen Modusauswahlknöppe
    Private Sub Refresh_CheckedChanged(sender As RadioButton, e As EventArgs) Handles Refresh_DMX.CheckedChanged, Refresh_5Hz.CheckedChanged, Refresh_10Hz.CheckedChanged, Refresh_20Hz.CheckedChanged, Refresh_40Hz.CheckedChanged
        ' Getsetzten Modus speichern
        If sender.Checked Then RefreshMode = CType(sender.Tag, Byte)
        ' CheckedChanged fires for both the radio button being cleared and the one being set. Only
        ' the set one stores its Tag as the mode, but both calls update the labels and the
        ' maximum.
        UpdateMaxLedAnzeige()
        UpdateMaxVPixel()
    End Sub

    ' Die maximale Anzahl der LEDs wird abhängig von der gewählten Anzahl Farben neuberechnet und angezeigt

    Private Sub Farben_ValueChanged(sender As Object, e As EventArgs) Handles Farben.ValueChanged
        ' Both the LED labels and the segment-length maximum depend on the colour count.
        UpdateMaxLedAnzeige()
        UpdateMaxVPixel()

    End Sub

    ' Wenn sich die DMX-Startadresse ändert, muss die Schiebereglerbeschriftung geändert werden

    Private Sub StartAdresseChanged(sender As Object, e As EventArgs) Handles StartAdresse.ValueChanged

        ' Only the fader labels and fader visibility depend on the start address. The DMX array
        ' keeps the values already written at the old addresses.
        updateDmxAdressAnzeige()
    End Sub

    ' Aktualisieren der DMX-Kanaladressenbeschriftung
    ' Begrenzung der Maximalen DMX-Kanaladresse auf 512
    Private Sub updateDmxAdressAnzeige()

        ' The labels show the first and last address the ten faders cover. For example, start 100
        ' shows 100 to 109, and start 505 gives 514, which is shown as 512.
        FaderAdressMin.Text = CStr(StartAdresse.Value)
        If StartAdresse.Value + 9 > 512 Then
            FaderAdressMax.Text = "512"
        Else
            FaderAdressMax.Text = StartAdresse.Value + 9
        End If

        ' Sichtbarkeit der einzelnen Fader anpassen, sodass sie bei aktuellem Maximum des Pixelconverts keine DMX-Adresse außerhalb 512 erreichen

        For i = 1 To 10
            ' Fader i drives channel start + i - 1, so it is shown only while that channel is no
            ' higher than 512. With start 505, Kanal1 to Kanal8 are shown and Kanal9 and Kanal10
            ' are hidden.
            Kanalfader.Controls.Find("Kanal" & i.ToString(), True)(0).Visible = StartAdresse.Value <= (513 - i)
        Next

    End Sub
    ' Aktualisieren der Anzeige mit der maximalen Anzahl verfügbarer LEDs
    ' Nutzt in der .DISA-Datei stehende Formel
    Private Sub UpdateMaxLedAnzeige()
        ' Each label is base × 3 / colours, rounded down. The bases double per mode: 375, 750,
        ' 1500, 3000, 6000. With 3 colours the labels read 375 to 6000; with 4 they read 281, 562,
        ' 1125, 2250, 4500.
        LabelDmx.Text = "max. " & Math.Floor((375 * 3 / Convert.ToDouble(Farben.Value))).ToString() & " LEDs"
        Label40Hz.Text = "max. " & Math.Floor((750 * 3 / Convert.ToDouble(Farben.Value))).ToString() & " LEDs"
        Label20Hz.Text = "max. " & Math.Floor((1500 * 3 / Convert.ToDouble(Farben.Value))).ToString() & " LEDs"
        Label10Hz.Text = "max. " & Math.Floor((3000 * 3 / Convert.ToDouble(Farben.Value))).ToString() & " LEDs"
        Label5Hz.Text = "max. " & Math.Floor((6000 * 3 / Convert.ToDouble(Farben.Value))).ToString() & " LEDs"
    End Sub

    ' Aktualisieren der anzeige mit der maximalen Anzahl verfügbarer LEDs
    ' Nutzt in der .DISA-Datei 
    Private Sub UpdateMaxVPixel()
        If Not FormLoaded Then Exit Sub
        ' Maximum = floor(375 × 3 × 2^mode / colours). For example, mode 0 with 3 colours gives
        ' 375, mode 2 with 3 colours gives 1500, and mode 4 with 1 colour gives 18000. Lowering
        ' the maximum below the current value pulls the value down to it.
        SegmentLength.Maximum = Math.Floor((375 * 3 * 2 ^ RefreshMode / Farben.Value))
    End Sub


    ' Aktualisieren der verfügbaren Ports.

    Private Sub PortsRefresh_Click(sender As Object, e As EventArgs) Handles PortsRefresh.Click
        ' The list is rebuilt from the port names the system reports, and the first one is
        ' preselected.
        ComPorts.Items.Clear()

        For Each ser As String In My.Computer.Ports.SerialPortNames
            ComPorts.Items.Add(ser)
        Next

        If (ComPorts.Items.Count > 0) Then
            ComPorts.SelectedIndex = 0
        End If
        ' White marks a port that is not yet connected. ConnectButton_Click turns it green and
        ' DisconnectButton_Click turns it red.
        ComPorts.BackColor = Color.FromArgb(&HFF, &HFF, &HFF)

    End Sub

    ' Port verbinden, Parameter setzten

    Private Sub ConnectButton_Click(sender As Object, e As EventArgs) Handles ConnectButton.Click

        ' An empty port list means there is nothing to select, so no connection is tried.
        If ComPorts.Items.Count = 0 Then
            MessageBox.Show("Bitte einen Port Auswählen !")

        Else


            With Serial
                .Parity = Parity.None
                .DataBits = 8
                .StopBits = StopBits.Two
                ' 250000 baud, 8 data bits, no parity and 2 stop bits are the DMX512 line
                ' settings. All frames sent to the device use them.
                .BaudRate = 250000

                Try
                    ' PortName and Open are inside the Try, so a busy or missing port shows the
                    ' message below and leaves the colour unchanged.
                    .PortName = ComPorts.SelectedItem
                    .Open()
                    ComPorts.BackColor = Color.FromArgb(0, 255, 0)
                    ' The query is sent straight after opening. A reply starting with 'J' is then
                    ' reported by Serial_DataReceived.
                    IdYourSelf()
                Catch ex As Exception
                    MessageBox.Show("Port nicht verfügbar oder schon in Verwendung!")
                End Try
            End With

        End If
    End Sub

    ' Wenn ein DMX-Gerät kein BREAK mehr erkennt, geht es in Standby.
    ' Nachdem es sich aus dem Standby reaktiviert hat, sendet es den counter länge 1, ID=0xB4 (Identify your self)
    ' Das Geräte-Programm antwortet darauf, in dem es die Mode, Laufzeit, Segmentlänge und Adresse überträgt.
    Private Sub IdYourSelf()
        ' A two-byte frame: 0xB4 followed by a zero byte, sent after a break.
        Dim frame() As Byte = New Byte() {}
        Array.Resize(frame, 2)
        frame(0) = &HB4
        Serial.BreakState = True
        Threading.Thread.Sleep(1)
        Serial.BreakState = False
        Serial.Write(frame, 0, 2)

    End Sub

    ' Trenne den Port

    Private Sub DisconnectButton_Click(sender As Object, e As EventArgs) Handles DisconnectButton.Click

        ' The port is only closed, not disposed, so ConnectButton_Click can open the same object
        ' again.
        If Not Serial Is Nothing Then

            ' Wenn noch Verbindung zum Port besteht, den port schließen

            If Serial.IsOpen Then
                Serial.Close()
                ComPorts.BackColor = Color.FromArgb(255, 0, 0)
            End If

        End If

    End Sub

    ' DMX Kanal geändert.
    Private Sub DMX_ChannelChanged(sender As VScrollBar, e As EventArgs) Handles Kanal1.ValueChanged, Kanal2.ValueChanged, Kanal3.ValueChanged, Kanal4.ValueChanged, Kanal5.ValueChanged, Kanal6.ValueChanged, Kanal7.ValueChanged, Kanal8.ValueChanged, Kanal9.ValueChanged, Kanal10.ValueChanged

        ' Stoppen des Timer Tick Events, Tick wird zur Kollisionsvermeidung später automatisch aufgerufen und das ausgewählte Kanal wird übertragen
        DMXTimer.Enabled = False

        ' Kanalwert in das DMX-Paket schreiben
        DMX(CShort(StartAdresse.Value) + CShort(sender.Tag) - 1) = 255 - sender.Value
        ' The write above maps Kanal1 to the start address. With start 100, Kanal3 writes
        ' DMX(102). The bar value is inverted against 255 before storing. Turning the timer off
        ' and back on leaves the send to DMXTimer_Tick instead of this handler.
        DMXChanged = True

        ' Aktivieren des Timers
        DMXTimer.Enabled = True

        ' The tooltip shows the same channel number and inverted value that were written into DMX.
        Dim toolTipText As String = ""

        Select Case Language

            Case "deutsch"
                toolTipText = "Kanal " & (StartAdresse.Value + sender.Tag - 1).ToString() & ": " & (255 - sender.Value).ToString()

            Case "english"
                toolTipText = "Channel" & (StartAdresse.Value + sender.Tag - 1).ToString() & ": " & (255 - sender.Value).ToString()

        End Select


        ' The tooltip stays empty for a language other than the two matched ones.
        ToolTip1.SetToolTip(sender, toolTipText)

    End Sub

    ' Auf Daten warten
    Private Sub Serial_DataReceived(sender As Object, e As SerialDataReceivedEventArgs) Handles Serial.DataReceived
        ' Raised on the SerialPort's thread. The AvrFlasher check box decides whether the bytes
        ' are read as device replies or as bootloader packets.
        Dim b As Byte
        Dim logText As String

        ' Static, so that an 0x66 escape byte and the byte after it are joined even when they
        ' arrive in different events.
        Static escapeNext As Boolean = False
        ' Bytes of a device reply that has not yet arrived whole.
        Static pending As String = ""

        logText = ""


        With Serial

            ' Avr-flash nicht aktiv, also bitstrom holen und auslesen

            If Not AvrFlasher.Checked Then
                ' Every available byte is appended to pending, one character per byte value.
                For i As Integer = 1 To .BytesToRead
                    b = CByte(.ReadByte())
                    pending = pending & ChrW(b)
                Next
                ' A reply can arrive over several events. It is read only when whole: 'J' 3 bytes,
                ' 'L' 7, any other 2.
                If pending.Length = 0 OrElse pending.Length < If(pending(0) = "L"c, 7, If(pending(0) = "J"c, 3, 2)) Then Exit Sub
                ' The whole pending text becomes the reply and pending is cleared. Bytes that
                ' arrived after the first reply in the same text are cleared along with it.
                PufferString = pending
                pending = ""

                ' The first byte picks the reply kind; a first byte that is not 'J', 'K' or 'L' is
                ' dropped without a message.
                Select Case Convert.ToByte(PufferString(0))

                    Case Asc("J")

                        ' 'J' with the following bytes 0 and 19 confirms the connection; other
                        ' values show nothing.
                        If Convert.ToByte(PufferString(1)) = 0 And Convert.ToByte(PufferString(2)) = 19 Then
                            Select Case Language
                                Case "deutsch"
                                    MessageBox.Show("'DXT DMX Pixel Converter PRO' verbunden")
                                Case "english"
                                    MessageBox.Show("'DXT DMX Pixel Converter  PRO' connected")
                            End Select


                        End If

                    Case Asc("K")

                        ' 'K' with 170 in the second byte means the configuration was accepted;
                        ' any other byte shows the error message.
                        If Convert.ToByte(PufferString(1)) = 170 Then
                            Select Case Language
                                Case "deutsch"
                                    MessageBox.Show("Konfiguration erfolgreich !")
                                Case "english"
                                    MessageBox.Show("Configuration succesessful !")
                            End Select

                        Else
                            Select Case Language
                                Case "deutsch"
                                    MessageBox.Show("Fehler !")
                                Case "english"
                                    MessageBox.Show("Error !")
                            End Select

                        End If

                    Case Asc("L")

                        Dim deviceValue As Integer = 0

                        ' The start address comes big-endian from bytes 1 and 2 and is zero-based,
                        ' so bytes 0x00 0x00 give address 1 and 0x01 0x00 give 257.
                        deviceValue = Convert.ToByte(PufferString(1)) * 256
                        deviceValue = deviceValue + Convert.ToByte(PufferString(2))
                        StartAdresse.Value = deviceValue + 1

                        deviceValue = Convert.ToByte(PufferString(3))

                        ' Byte 3 is the colour count. Setting it raises Farben_ValueChanged with
                        ' the old refresh mode still in place.
                        Farben.Value = deviceValue


                        deviceValue = Convert.ToByte(PufferString(4)) * 256
                        deviceValue = deviceValue + Convert.ToByte(PufferString(5))
                        ' Bytes 4 and 5 give the segment length big-endian, and byte 6 gives the
                        ' refresh mode.
                        RefreshMode = Convert.ToByte(PufferString(6))
                        ' The maximum is recalculated for the new mode and colours before the
                        ' segment length is set. Otherwise a value above the old maximum would be
                        ' rejected by the NumericUpDown.
                        UpdateMaxVPixel()
                        SegmentLength.Value = deviceValue


                        UpdateMaxLedAnzeige()

                        ' weitere Daten einsetzen
                        Select Case RefreshMode


                            Case 0
                                ' Checking the radio button runs Refresh_CheckedChanged, which
                                ' takes the mode again from the button's Tag.
                                Refresh_DMX.Checked = True

                            Case 1
                                Refresh_40Hz.Checked = True

                            Case 2
                                Refresh_20Hz.Checked = True

                            Case 3
                                Refresh_10Hz.Checked = True

                            Case 4
                                Refresh_5Hz.Checked = True

                        End Select
                        MessageBox.Show("Daten geladen")
                End Select

            Else


                ' Avr-flash aktiv!


                For i As Integer = 1 To .BytesToRead
                    ' Flashing mode: each byte is unescaped, then fed into the packet state
                    ' machine. PufferString collects the raw bytes.
                    b = CByte(.ReadByte())
                    PufferString = PufferString & Chr(b)

                    ' 0x66 ('f') is the escape byte. It is dropped, and the next byte is
                    ' translated instead.
                    If b = Asc("f") Then
                        escapeNext = True
                    Else
                        ' escaped records whether this byte came from an escape pair, so an
                        ' escaped 0x98 is kept as data in RCV_DATA.
                        Dim escaped As Boolean = escapeNext
                        If escapeNext Then
                            ' 0x66 0x01 stands for 0x98 and 0x66 0x02 for 0x66. Any other byte
                            ' after 0x66 passes through as it is.
                            If b = 1 Then b = &H98
                            If b = 2 Then b = Asc("f")
                            escapeNext = False
                        End If

                        ' Each byte moves the packet state machine by one step.
                        Select Case AVRFlashPacketState

                            Case eAVRFlashPacketState.IDLE
                                ' Startbyte "Servo special Frame" (Wink4way)
                                If b = &H98 Then
                                    ' The start byte resets the packet, its counter and its
                                    ' checksum before the header bytes arrive.
                                    AVRFlashPacket.Buff = Nothing
                                    AVRFlashPacketCnt = 0
                                    AVRFlashPacketCksum = 0
                                    AVRFlashPacketState = eAVRFlashPacketState.RCV_DATA
                                End If

                            Case eAVRFlashPacketState.RCV_DATA


                                ' Erneutes Startbyte 0x98: Paket verwerfen
                                If b = &H98 And Not escaped Then
                                    ' A second, unescaped start byte inside the data throws away
                                    ' the packet being collected. The state machine then waits for
                                    ' a fresh start byte. An escaped 0x98 (0x66 0x01) is data.
                                    AVRFlashPacketState = eAVRFlashPacketState.IDLE
                                    Exit Select
                                End If

                                If AVRFlashPacketCnt = 0 Then
                                    ' The header bytes are stored by their position after the
                                    ' start byte.
                                    AVRFlashPacket.direction = b
                                ElseIf AVRFlashPacketCnt = 1 Then
                                    AVRFlashPacket.command = b
                                ElseIf AVRFlashPacketCnt = 2 Then
                                    ' The low length byte is assigned first and the high byte is
                                    ' added next. Bytes 0x10 0x00 give 16, and 0x00 0x01 give 256.
                                    AVRFlashPacket.datalen = b
                                ElseIf AVRFlashPacketCnt = 3 Then
                                    AVRFlashPacket.datalen += CType(b, UShort) << 8
                                    ' With datalen 0 the buffer is empty and the next branch is
                                    ' never reached.
                                    Array.Resize(AVRFlashPacket.Buff, AVRFlashPacket.datalen)
                                ElseIf AVRFlashPacketCnt = 4 Then
                                    AVRFlashPacket.chksum = b
                                Else
                                    ' Payload bytes go in order into Buff and into the running
                                    ' sum.
                                    AVRFlashPacket.Buff(AVRFlashPacketCnt - 5) = b
                                    AVRFlashPacketCksum = (AVRFlashPacketCksum + b) Mod 256
                                End If

                                If AVRFlashPacketCnt >= 4 Then
                                    ' The last payload byte has count datalen + 4. With datalen 2,
                                    ' the data comes at counts 5 and 6, and count 6 switches to
                                    ' the footer. With datalen 0, the checksum byte at count 4
                                    ' does.
                                    If AVRFlashPacketCnt = (AVRFlashPacket.datalen + 4) Then
                                        AVRFlashPacketState = eAVRFlashPacketState.RCV_FOOTER
                                    End If
                                End If

                                ' The counter also advances on the byte that switches to
                                ' RCV_FOOTER, but it is not read again until the next start byte.
                                AVRFlashPacketCnt += 1


                            Case eAVRFlashPacketState.RCV_FOOTER
                                ' Only an 0x98 here completes the packet. Any other byte falls
                                ' through to the reset at the end of the case.
                                If b = &H98 Then
                                    ' The packet is valid when chksum plus the payload sum is 0
                                    ' modulo 256. For example, payload 0x01 0x02 needs chksum
                                    ' 0xFD. A mismatch stops the upload.
                                    If ((AVRFlashPacket.chksum + AVRFlashPacketCksum) Mod 256) <> 0 Then
                                        AVRFlashPacketState = eAVRFlashPacketState.IDLE
                                        ' Me.Invoke runs StopAVRFlash and the log write on the UI
                                        ' thread and waits for them to finish.
                                        Me.Invoke(DoStopAVRFlash)
                                        Me.Invoke(DelAVRFlashTextOut, "Checksumme falsch")
                                    Else
                                        ' Only direction 1 is handled. Packets with any other
                                        ' direction pass the checksum and are then ignored.
                                        If AVRFlashPacket.direction = &H1 Then
                                            Select Case AVRFlashPacket.command
                                                Case &HA0
                                                    ' The product ID is built little-endian from two
                                                    ' bytes and looked up by its four-digit hex text;
                                                    ' bytes 0x34 0x12 give key "1234".
                                                    ProductID = AVRFlashPacket.Buff(0) + (CType(AVRFlashPacket.Buff(1), UInt16) << 8)
                                                    logText = ProductID.ToString("X4")
                                                    If Products.ProductIDs.ContainsKey(logText) Then
                                                        logText = Products.ProductIDs(logText).ProductName & " (ID: 0x" & logText & ")"
                                                    Else
                                                        logText = "unknown (ID: 0x" & logText & ")"
                                                    End If
                                                    Me.Invoke(DelAVRFlashTextOut, "Product: " & logText)
                                                    Me.Invoke(DelAVRFlashTextOut, "Bootloader bereit, Produkt: " & logText)


                                                Case &HA1
                                                    Me.Invoke(DelAVRFlashTextOut, "Bootloader beendet")
                                                    ' Stopping here re-enables the upload controls and
                                                    ' halts TimerAVRFlash.
                                                    Me.Invoke(DoStopAVRFlash)

                                                Case &HA2
                                                    Me.Invoke(DelAVRFlashTextOut, "Bootloader bereit für neue Daten")
                                                    ' This state is the only thing that lets
                                                    ' TimerAVRFlash_Tick send the next page.
                                                    AVRFlashState = eAVRFlashState.SEND_NEXT_DATA

                                                Case &HA3
                                                    ' The page size is built little-endian from four
                                                    ' bytes. Bytes 0x80 0x00 0x00 0x00 give 128.
                                                    PageSize = (AVRFlashPacket.Buff(0) + (CType(AVRFlashPacket.Buff(1), UInteger) << 8) + (CType(AVRFlashPacket.Buff(2), UInteger) << 16) + (CType(AVRFlashPacket.Buff(3), UInteger) << 24))
                                                    Me.Invoke(DelAVRFlashTextOut, "AVR Pagesize: " & PageSize.ToString() & " Bytes")

                                                Case &HA9
                                                    ' The first payload byte is logged as the error
                                                    ' code, and the upload stops.
                                                    Me.Invoke(DelAVRFlashTextOut, "Fehler aufgetreten: " & AVRFlashPacket.Buff(0).ToString())
                                                    Me.Invoke(DoStopAVRFlash)

                                                Case &HAA
                                                    Me.Invoke(DelAVRFlashTextOut, "Gerät bereit.")

                                                Case &HAB
                                                    Me.Invoke(DelAVRFlashTextOut, "Gerät wartet auf Daten...")

                                                Case &HDB
                                                    ' Each byte is logged in hex followed by a space.
                                                    ' logText still holds "" here because it was cleared
                                                    ' at the start of the event.
                                                    For j As Integer = 0 To (AVRFlashPacket.datalen - 1)
                                                        logText = logText & Hex(AVRFlashPacket.Buff(j)) & " "
                                                    Next
                                                    Me.Invoke(DelAVRFlashTextOut, "Debug: " & logText)

                                                Case &HF4
                                                    logText = ""
                                                    ' The first payload byte selects a label, and the
                                                    ' remaining bytes are appended in hex.
                                                    Select Case AVRFlashPacket.Buff(0)

                                                        Case 2
                                                            logText = "Device Mode: "
                                                        Case 4
                                                            logText = "DMX Rate: "
                                                        Case 6
                                                            logText = "Terminator: "
                                                        Case 8
                                                            logText = "DMX Loss: "

                                                        Case Else
                                                            logText = "[unknown]: "
                                                    End Select
                                                    ' Hex without padding and without separators. Bytes
                                                    ' 0x01 0x0A give "1A".
                                                    For j As Integer = 1 To (AVRFlashPacket.datalen - 1)
                                                        logText = logText & Hex(AVRFlashPacket.Buff(j))
                                                    Next
                                                    Me.Invoke(DelAVRFlashTextOut, "Setup: " & logText)


                                                Case &HFD
                                                    logText = ""
                                                    ' Here the key is formed from unpadded hex digits,
                                                    ' so bytes 0x12 0x05 give "125", unlike the fixed
                                                    ' four-digit key of the 0xA0 case.
                                                    For j As Integer = 0 To (AVRFlashPacket.datalen - 1)
                                                        logText = logText & Hex(AVRFlashPacket.Buff(j))
                                                    Next
                                                    If Products.ProductIDs.ContainsKey(logText) Then
                                                        logText = Products.ProductIDs(logText).ProductName & " (ID: 0x" & logText & ")"
                                                    Else
                                                        logText = "unknown (ID: 0x" & logText & ")"
                                                    End If
                                                    Me.Invoke(DelAVRFlashTextOut, "Product: " & logText)

                                                Case &HFE
                                                    CurrentAVRVer = ""

                                                    ' Each payload byte becomes one character of the
                                                    ' version text.
                                                    For j As Integer = 0 To (AVRFlashPacket.datalen - 1)
                                                        CurrentAVRVer = CurrentAVRVer & Chr(AVRFlashPacket.Buff(j))
                                                    Next
                                                    Me.Invoke(DelAVRFlashTextOut, "AVR Version: " & CurrentAVRVer)

                                            End Select
                                        End If
                                    End If
                                End If
                                ' Every footer byte, valid or not, returns the machine to IDLE to
                                ' wait for the next start byte.
                                AVRFlashPacketState = eAVRFlashPacketState.IDLE


                        End Select
                    End If
                Next
            End If

        End With

    End Sub

    ''' <summary>
    ''' Called directly or through DelAVRFlashTextOut, and appends one line to the flash log.
    ''' </summary>
    Private Sub AVRFlashTextOut(ByVal S As String)
        AVRFlash.AppendText(S & vbNewLine)

    End Sub

    ''' <summary>
    ''' Clears the flash log.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        AVRFlash.Text = ""

    End Sub

    Private Sub TimerAVRFlash_Tick(sender As Object, e As EventArgs) Handles TimerAVRFlash.Tick

        ' The frame has PageSize + 9 bytes. It holds the start byte, direction 0, command 0xB3,
        ' length, checksum, a two-byte address, PageSize data bytes and a closing 0x98, before
        ' escaping grows it.
        Dim Buff() As Byte = New Byte((PageSize + 8)) {}
        Dim cnt As UInteger = 0
        Dim i As UInteger = 0
        Dim s As UShort = 0
        Dim LastFrame As Boolean = False

        ' Sende Block
        If AVRFlashState = eAVRFlashState.SEND_NEXT_DATA Then

            ' The timer stays off while the page is built and sent. It is turned back on only if
            ' more data remains.
            TimerAVRFlash.Enabled = False

            Buff(0) = &H98          ' Start-Byte (Servo spezial Frame)
            Buff(1) = &H0            ' Upload-Controller
            Buff(2) = &HB3           ' Programmierbefehl
            ' The length counts the 2 address bytes plus the page and is stored low byte first. A
            ' page of 128 gives 130 = 0x82 0x00.
            Buff(3) = ((PageSize + 2) Mod 256)       ' Länge (Low-Byte)
            Buff(4) = CByte((PageSize + 2) >> 8)       ' Länge (High-Byte)
            ' The address is stored low byte first. Address 0x0100 gives 0x00 0x01.
            Buff(6) = CByte((AVRFlashStartAddress Mod 256))           ' Startadresse (Low-Byte)
            Buff(7) = CByte((AVRFlashStartAddress >> 8))           ' Startadresse (High-Byte)

            ' The next page starts one page further on, while the address bytes of this frame keep
            ' the old value.
            AVRFlashStartAddress += PageSize       ' Startadresse nach oben korrigieren

            ' Ab Buff(8) beginnen erstmal die Daten
            cnt = 8
            s = 0
            ' Buff(6) und Buff(7) aufaddieren (2 Bytes) das sind die geschriebenen Daten
            s = (s + Buff(6)) Mod 256
            s = (s + Buff(7)) Mod 256


            ' The file data is copied in order. Once it runs out, the rest of the page is filled
            ' with 0xFF, which also adds 255 to the sum and marks the last frame.
            For i = 1 To PageSize
                ' Wenn weniger Bytes als PageSize abgerufen werden sollen,
                ' dann die letzten Bytes einfach auffüllen und Checksumme korrigieren
                If AVRFlashBufferCnt < AVRFlashBuffer.Length Then
                    Buff(cnt) = AVRFlashBuffer(AVRFlashBufferCnt)
                    s = (s + Buff(cnt)) Mod 256
                    AVRFlashBufferCnt += 1
                Else
                    s = (s + 255) Mod 256
                    Buff(cnt) = 255
                    LastFrame = True
                End If
                ' Ziehle ist ab Buff(8) PageSize-Bytes zu übertragen
                cnt += 1
            Next

            ' A file that ends exactly at a page boundary also ends the upload with this page.
            If AVRFlashBufferCnt = AVRFlashBuffer.Length Then LastFrame = True


            ' In Buff(5) kommt die Summe vom Controlbyte bis gesendeten Datenbytes, obere Byte immer 0
            s = ((s Xor 255) + 1) Mod 256
            ' The sum is negated modulo 256, so sum plus checksum is 0. Address 0x0100 and data 1,
            ' 2, 3, 4 sum to 11, giving 245 (0xF5).
            Buff(5) = CByte(s)
            ' cnt now points just past the last data byte, where the closing marker goes.
            Buff(cnt) = &H98

            ' Danach ersetzen der Spezial-Bytes 
            '   0x98 -> 0x66 0x01
            '   0x66 -> 0x66 0x02
            cnt = 1
            ' The bound is fixed at the original length minus 2, so the loop covers every byte
            ' between the two markers exactly once. cnt moves ahead by one more for each inserted
            ' byte.
            For i = 1 To (Buff.Length - 2)
                If Buff(cnt) = &H98 Then
                    Buff(cnt) = &H66
                    cnt += 1
                    Array.Resize(Buff, Buff.Length + 1)
                    ' BlockCopy shifts the tail, including the closing marker, one place to the
                    ' right. The freed slot then takes the escape code.
                    Buffer.BlockCopy(Buff, cnt, Buff, cnt + 1, Buff.Length - cnt - 1)
                    Buff(cnt) = &H1
                ElseIf Buff(cnt) = &H66 Then
                    ' An 0x66 byte stays as it is and gets 0x02 after it, so the receiver can tell
                    ' it from an escaped 0x98.
                    Buff(cnt) = &H66
                    cnt += 1
                    Array.Resize(Buff, Buff.Length + 1)
                    Buffer.BlockCopy(Buff, cnt, Buff, cnt + 1, Buff.Length - cnt - 1)
                    Buff(cnt) = &H2
                End If
                cnt += 1
            Next

            ' The address logged is the one this frame carries, since AVRFlashStartAddress was
            ' already advanced.
            AVRFlash.AppendText("Schreibe Flash... Adresse " & (AVRFlashStartAddress - PageSize).ToString() & vbNewLine)

            Serial.Write(Buff, 0, Buff.Length)

            If LastFrame Then
                AVRFlash.AppendText("Upload beendet!" & vbNewLine)
                ' The pause comes before the closing command frame.
                Threading.Thread.Sleep(100)

                ' 0xB2 frame with direction 0, zero length and checksum 0, since there are no
                ' bytes to sum. It contains no 0x98 or 0x66 between the markers, so it needs no
                ' escaping.
                Array.Resize(Buff, 7)
                Buff(0) = &H98          ' Start-Byte (Wink4Way spezial Frame)
                Buff(1) = &H0
                Buff(2) = &HB2
                Buff(3) = &H0
                Buff(4) = &H0
                Buff(5) = &H0
                Buff(6) = &H98

                Serial.Write(Buff, 0, Buff.Length)
                ' This ends the upload. The timer stays off and the controls are enabled again.
                StopAVRFlash()

            Else
                ' The next page waits until another 0xA2 packet sets SEND_NEXT_DATA again.
                AVRFlashState = eAVRFlashState.IDLE
                TimerAVRFlash.Enabled = True
            End If
        End If

    End Sub

    Private Sub AVRFlashFileName_TextChanged(sender As Object, e As EventArgs) Handles AVRFlashFileName.TextChanged

        ' The flash button is enabled only while the text names an existing file. AVRFlashFile is
        ' cleared otherwise, so ReadFlashHEXFile always reads the last valid name.
        If File.Exists(AVRFlashFileName.Text) Then
            AVRFlashFileName.BackColor = Color.FromArgb(0, 200, 0)
            AVRFlashFile = AVRFlashFileName.Text
            btnFlashen.Enabled = True
        Else
            AVRFlashFileName.BackColor = Color.FromArgb(200, 0, 0)
            AVRFlashFile = ""
            btnFlashen.Enabled = False

        End If


    End Sub

    Private Sub ChangeAVRFlashFileName_Click(sender As Object, e As EventArgs) Handles ChangeAVRFlashFileName.Click

        Dim OFD As New OpenFileDialog

        With OFD
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = "hex"
            .Filter = "HEX-Dateien (*.hex)|*.hex"
            Try
                ' GetDirectoryName throws on text that is not a valid path. The dialog then opens
                ' in its default folder.
                .InitialDirectory = Path.GetDirectoryName(AVRFlashFileName.Text)
            Catch ex As Exception
                .InitialDirectory = ""
            End Try
            .Multiselect = False
            .RestoreDirectory = True
            .ShowReadOnly = False

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Setting the text runs AVRFlashFileName_TextChanged, which checks the file and
                ' enables the button.
                AVRFlashFileName.Text = OFD.FileName
            End If

        End With
        OFD.Dispose()
    End Sub

    Private Sub btnFlashen_Click(sender As Object, e As EventArgs) Handles btnFlashen.Click
        Dim frame(0 To 2) As Byte

        ' The open check comes first, so that the break and the writes below cannot fail on a
        ' closed port.
        If Not Serial.IsOpen Then
            MessageBox.Show("Kein Port geöffnet !")
            Exit Sub
        End If

        ' The file controls stay locked until StopAVRFlash runs. That happens even if reading the
        ' file fails.
        AVRFlashFileName.Enabled = False
        ChangeAVRFlashFileName.Enabled = False

        Serial.BreakState = True
        Threading.Thread.Sleep(1)
        Serial.BreakState = False

        ' A two-byte command, 0x99 0x01, sent after a break before the file is read. Packets from
        ' the device are parsed only while AvrFlasher is checked.
        frame(0) = &H99
        frame(1) = &H1
        Serial.Write(frame, 0, 2)

        StartAVRFlash()
    End Sub

    Private Sub StartAVRFlash()

        ' On failure ReadFlashHEXFile has already called StopAVRFlash and logged the reason.
        ' Nothing more is done here.
        If ReadFlashHEXFile() = False Then Exit Sub

        ' Uploadposition auf Null zurücksetzen
        AVRFlashBufferCnt = 0

        ' Uploadknopf ausblenden, Timer aktivieren und Textfeld leeren
        btnFlashen.Enabled = False
        ' The timer then ticks repeatedly but sends nothing until an 0xA2 packet arrives.
        TimerAVRFlash.Enabled = True
        AVRFlash.Text = ""

    End Sub

    Private Sub StopAVRFlash()

        ' Uploadknopf einblenden, Timer stoppen!
        btnFlashen.Enabled = True
        ' Stopping the timer and resetting the state means a late 0xA2 cannot start another page.
        TimerAVRFlash.Enabled = False
        AVRFlashState = eAVRFlashState.IDLE
        AVRFlashFileName.Enabled = True
        ChangeAVRFlashFileName.Enabled = True


    End Sub

    ''' <summary>
    ''' Reads the Intel HEX file into AVRFlashBuffer and takes the first record's address as
    ''' AVRFlashStartAddress. Returns False after logging the first malformed line, bad digit or
    ''' checksum error.
    ''' </summary>
    Private Function ReadFlashHEXFile() As Boolean
        Dim linebuf As String = ""
        Dim hexByte As String = ""
        Dim CurrentLineNumber As UInteger = 0
        Dim CurrentRecordLen As Byte = 0
        Dim CurrentRecordAddress As UShort = 0
        Dim CurrentRecordType As Byte = 0
        Dim CurrentRecordChecksumByte As Byte = 0
        Dim CurrentRecordCksum As UShort = 0
        Dim CurrentPositionInFrame As UInteger = 0
        Dim CurrentPositionInBuffer As UInteger = 0
        Dim Buff() As Byte = Nothing
        Dim num() As Byte = Nothing
        Dim ReturnValue As Boolean = True

        ' 0xFFFF marks that no address has been taken yet. The first record that passes the length
        ' check replaces it.
        AVRFlashStartAddress = &HFFFF

        ' AVR-Flashdatei öffnen
        AVRFlashFileID = FreeFile()

        ' Flashbuffer leeren
        Array.Resize(AVRFlashBuffer, 0)

        ' Zeiger Neu setzen
        CurrentPositionInBuffer = 0

        ' All exits below reach FileClose, either through Exit Do or through the ExitFunc label.
        FileOpen(AVRFlashFileID, AVRFlashFile, OpenMode.Input)

        ' Datei einlesen
        Do Until EOF(AVRFlashFileID)
            ' Checksumme zurücksetzen
            CurrentRecordCksum = 0

            ' The line is trimmed, so surrounding spaces do not count toward the length checks.
            linebuf = LineInput(AVRFlashFileID).Trim()
            ' The test below rejects a non-empty line shorter than 11 characters, or one not
            ' starting with ':'. Empty lines are skipped. 11 is ':' plus two digits each for
            ' length, type and checksum and four for the address.
            CurrentLineNumber += 1

            ' mindestens 11 Zeichen pro Zeile und muß ein ":" zu Beginn sein
            If linebuf.Length < 11 And linebuf.Length > 0 Or (linebuf.Length > 0 AndAlso linebuf.Substring(0, 1) <> ":") Then
                AVRFlash.AppendText("Fehlerhafte HEX-Datei!" & vbNewLine)
                StopAVRFlash()
                ReturnValue = False
                Exit Do
            End If

            ' Nur Zeilen mit mindestens 11 Zeichen auswerten
            If linebuf.Length >= 11 Then

                ' Die erste Stelle vom Array belegen wir mit der Länge
                CurrentRecordLen = Val("&H" & linebuf.Substring(1, 2))

                ' nochmals Kontrole bzgl. der Stringlänge
                If linebuf.Length = ((CurrentRecordLen * 2) + 11) Then

                    ' Array anlegen und Puffer löschen (Länge + 4 Bytes)
                    Array.Resize(Buff, CurrentRecordLen + 5)

                    ' Zeichen nach Hex umwandeln
                    For CurrentPositionInFrame = 1 To linebuf.Length - 1 Step 2
                        ' Pairs of hex digits from position 1 fill Buff. Byte 0 is the length, 1
                        ' and 2 are the address, 3 is the type, then the data, with the checksum
                        ' last.
                        hexByte = "&H" & linebuf.Substring(CurrentPositionInFrame, 2)
                        If Not IsNumeric(hexByte) Then
                            AVRFlash.AppendText("Zeile: " & CurrentLineNumber.ToString() & ", Position: " & CurrentPositionInFrame.ToString() & ": " & hexByte & " ist keine gültige Zahl!" & vbNewLine)
                            StopAVRFlash()
                            ReturnValue = False
                            GoTo ExitFunc
                        End If
                        ' Position 1 maps to Buff(0), 3 to Buff(1), and so on. The division is
                        ' exact because the positions are odd.
                        Buff((CurrentPositionInFrame - 1) / 2) = CByte(Val(hexByte))
                    Next

                    ' The address bytes are big-endian in the record. Reversing them on a
                    ' little-endian machine lets ToUInt16 read them correctly, so 0x01 0x00 gives
                    ' 256.
                    Array.Resize(num, 2)
                    Buffer.BlockCopy(Buff, 1, num, 0, 2)

                    If BitConverter.IsLittleEndian Then Array.Reverse(num)

                    CurrentRecordAddress = BitConverter.ToUInt16(num, 0)
                    ' The type is read but not used. The data bytes of every record, whatever its
                    ' type or address, are appended in file order.
                    CurrentRecordType = Buff(3)
                    CurrentRecordChecksumByte = Buff(CurrentRecordLen + 4)

                    ' Bei der ersten LineNumberTabelle waren keine Version und kein Produkt vorhanden.
                    ' Deshalb wird bei der ersten belegten LineNumberTabelle die erste Adresse als Startadresse gesetzt
                    If AVRFlashStartAddress = &HFFFF Then AVRFlashStartAddress = CurrentRecordAddress

                    ' The header bytes start the checksum. The data bytes are added in the copy
                    ' loop.
                    CurrentRecordCksum = (CurrentRecordCksum + Buff(0)) Mod 256
                    CurrentRecordCksum = (CurrentRecordCksum + Buff(1)) Mod 256
                    CurrentRecordCksum = (CurrentRecordCksum + Buff(2)) Mod 256
                    CurrentRecordCksum = (CurrentRecordCksum + Buff(3)) Mod 256

                    ' Flashbuff erweitern oder vergrößern
                    Array.Resize(AVRFlashBuffer, AVRFlashBuffer.Length + CurrentRecordLen)

                    ' Daten kopieren
                    For CurrentPositionInFrame = 4 To CurrentRecordLen + 3
                        ' AVRFlashBuffer grows by the record length, and CurrentPositionInBuffer
                        ' runs across all records, so the data is packed with no gaps.
                        AVRFlashBuffer(CurrentPositionInBuffer) = Buff(CurrentPositionInFrame)
                        CurrentRecordCksum = (CurrentRecordCksum + Buff(CurrentPositionInFrame)) Mod 256
                        CurrentPositionInBuffer += 1
                    Next

                    ' Wenn alle Checksummenelemente aufgesummiert wurden und das letzte Byte die Checksumme erreicht, 
                    ' dann sollte als Ergebnis 0 herauskommen nur dann wird kein Fehler gemeldet
                    If ((CurrentRecordChecksumByte + CurrentRecordCksum) Mod 256) <> 0 Then
                        ' Sum plus checksum must be 0 modulo 256. For ":0100000041BE", 1 + 0 + 0 +
                        ' 0 + 0x41 = 66, and 66 + 0xBE = 256.
                        AVRFlash.AppendText("Zeile: " & CurrentLineNumber.ToString() & ": Prüfsumme falsch!" & vbNewLine)
                        StopAVRFlash()
                        ReturnValue = False
                        GoTo ExitFunc
                    End If

                Else
                    ' The line length must equal 2 × length + 11. ":0100000041BE" has 13
                    ' characters for a length of 1.
                    AVRFlash.AppendText("Zeile: " & CurrentLineNumber.ToString() & ": Länge des Strings falsch!" & vbNewLine)
                    StopAVRFlash()
                    ReturnValue = False
                    Exit Do
                End If

            End If
        Loop

' Reached both by GoTo and by leaving the loop, so the file is always closed before returning.
ExitFunc:

        ' Datei schließen
        FileClose(AVRFlashFileID)

        ' Funktionsrückgabe
        Return ReturnValue

    End Function

    ' DMX DMXTimer
    Private Sub DMXTimer_Tick(sender As Object, e As EventArgs) Handles DMXTimer.Tick

        ' Nothing is sent while no fader has changed. The timer keeps running and checks again on
        ' the next tick.
        If DMXChanged Then

            ' Off during the send and on again afterwards.
            DMXTimer.Enabled = False

            DMXChanged = False

            ' With the port closed the change is dropped, because DMXChanged is already cleared.
            If Serial.IsOpen Then
                Serial.BreakState = True
                Threading.Thread.Sleep(1)
                Serial.BreakState = False
                ' Break, then the start code and 512 channels taken from the DMX array.
                Serial.Write(DMX, 0, 513)
            End If

            DMXTimer.Enabled = True
        End If

    End Sub

    Private Sub AboutButton_Click(sender As Object, e As EventArgs) Handles AboutButton.Click

        MessageBox.Show("Made by Ralsavia Showtechnic" & Chr(13) & Chr(10) & "DXT DMX Stripe Converter " & Chr(13) & Chr(10) & "Version 1.0   08/2019", "About")

    End Sub

    Private Sub AvrFlasher_CheckedChanged(sender As Object, e As EventArgs) Handles AvrFlasher.CheckedChanged

        ' The flasher group and the taller window appear together. The same check box also
        ' switches Serial_DataReceived to packet parsing.
        If AvrFlasher.Checked Then
            GroupBox2.Visible = True
            Me.Height = 550
        Else
            GroupBox2.Visible = False
            Me.Height = 300
        End If


    End Sub

    Private Sub DE_Button_Click(sender As Object, e As EventArgs) Handles DE_Button.Click
        ' Sets the German captions and tooltips. Messages from other handlers follow Language
        ' where they check it.
        Language = "deutsch"
        PortsRefresh.Text = "verfügbare Ports"
        ToolTip1.SetToolTip(PortsRefresh, "Zeige alle verfügbaren Ports an !")

        ConnectButton.Text = "Verbinde Port"
        ToolTip1.SetToolTip(ConnectButton, "Verbinde den ausgewählten Port")

        DisconnectButton.Text = "Trenne Port"
        ToolTip1.SetToolTip(DisconnectButton, "Trenne den ausgewählten Port")

        AboutButton.Text = "About"

        Label3.Text = "Startadresse"
        ToolTip1.SetToolTip(StartAdresse, "Die DMX-512 Startadresse des Pixel Stripe Converters")

        Label2.Text = "Farben"
        ToolTip1.SetToolTip(Farben, "Anzahl der Farben pro Pixel")


        Label1.Text = "Segmentlänge"
        ToolTip1.SetToolTip(SegmentLength, "Anzahl der Pixel, welche zu einem virtuellen Pixel zusammengefasst werden")

        grpRefresh.Text = "Wiederholrate"
        ToolTip1.SetToolTip(grpRefresh, "Die Wiederholrate der LEDs")

        Kanalfader.Text = "DMX Kanäle"

        TestButton.Text = "Test !"
        Config_button.Text = "konfiguriere Gerät"

        ToolTip1.SetToolTip(Config_button, "konfiguriere das angeschlossene Gerät")



        LoadFromDeviceBtn.Text = "Von Gerät Laden"
        ToolTip1.SetToolTip(LoadFromDeviceBtn, "Lade die bisherige konfigarion vom Gerät herunter")

        FileSafeBtn.Text = "Datei Speichern"
        ToolTip1.SetToolTip(FileSafeBtn, "Abspeichern der aktuell eingestellten Konfigurationsdatei")

        FileLoadBtn.Text = "Datei Öffnen"
        ToolTip1.SetToolTip(FileLoadBtn, "Öffnen einer bereits bestehenden Konfigurationsdatei")

        ToolTip1.SetToolTip(Refresh_DMX, "Die LEDs werden angesteuert, sobald ein DMX Break erkannt wurde. (geringste Latenz)")

        ToolTip1.SetToolTip(Refresh_5Hz, "Die LEDs werden mit einer konstanten Wiederholrate von 5 Hz angesteuert")

        ToolTip1.SetToolTip(Refresh_10Hz, "Die LEDs werden mit einer konstanten Wiederholrate von 10 Hz angesteuert")

        ToolTip1.SetToolTip(Refresh_20Hz, "Die LEDs werden mit einer konstanten Wiederholrate von 20 Hz angesteuert")

        ToolTip1.SetToolTip(Refresh_40Hz, "Die LEDs werden mit einer konstanten Wiederholrate von 40 Hz angesteuert")

    End Sub

    Private Sub EN_Button_Click(sender As Object, e As EventArgs) Handles EN_Button.Click
        ' The English counterpart of DE_Button_Click, setting the same controls.
        Language = "english"

        PortsRefresh.Text = "Available ports"
        ToolTip1.SetToolTip(PortsRefresh, "show all available ports !")

        ConnectButton.Text = "Connect"
        ToolTip1.SetToolTip(ConnectButton, "connect the selected port")

        DisconnectButton.Text = "Disconnect"
        ToolTip1.SetToolTip(DisconnectButton, "disconnect the selected port")

        AboutButton.Text = "About"

        Label3.Text = "Startaddress"
        ToolTip1.SetToolTip(StartAdresse, "the DMX-512 startaddress of the Pixel Stripe Converter")

        Label2.Text = "Colors"
        ToolTip1.SetToolTip(Farben, "number of  colours per pixel")

        Label1.Text = "Segment length"
        ToolTip1.SetToolTip(SegmentLength, "number of pixel, which are grouped to form an virtuel pixel")

        grpRefresh.Text = "Refreshrate"
        ToolTip1.SetToolTip(grpRefresh, "the refreshrate of the LEDs")

        Kanalfader.Text = "DMX Channel"

        TestButton.Text = "Test !"
        Config_button.Text = "Configure device"
        ToolTip1.SetToolTip(Config_button, "configure the connected device")

        LoadFromDeviceBtn.Text = "Load from device"
        ToolTip1.SetToolTip(LoadFromDeviceBtn, "Download the current configuration from the device")

        FileSafeBtn.Text = "Save"
        ToolTip1.SetToolTip(FileSafeBtn, "Safe the current settings to a configuration file")

        FileLoadBtn.Text = "Open"
        ToolTip1.SetToolTip(FileLoadBtn, "open an exsisting configuration file")


        ToolTip1.SetToolTip(Refresh_DMX, "the LEDs are driven, as soon as a DMX break is detected (lowest latency)")

        ToolTip1.SetToolTip(Refresh_5Hz, "The LEDs are driven with a constant refrehrate of 5 Hz.")

        ToolTip1.SetToolTip(Refresh_10Hz, "The LEDs are driven with a constant refrehrate of 10 Hz.")

        ToolTip1.SetToolTip(Refresh_20Hz, "The LEDs are driven with a constant refrehrate of 20 Hz.")

        ToolTip1.SetToolTip(Refresh_40Hz, "The LEDs are driven with a constant refrehrate of 40 Hz.")

    End Sub

    Private Sub LoadFromDeviceBtn_Click(sender As Object, e As EventArgs) Handles LoadFromDeviceBtn.Click

        Dim frame() As Byte = New Byte() {}
        Array.Resize(frame, 513)
        For b = 0 To 512
            frame(b) = 0
        Next
        ' A two-byte request, 0xC3 0x00, sent after a break. A 7-byte reply starting with 'L' is
        ' applied to the controls by Serial_DataReceived.
        frame(0) = &HC3
        Try

            Serial.BreakState = True
            Threading.Thread.Sleep(1)
            Serial.BreakState = False
            ' Only 2 of the 513 zeroed bytes are sent.
            Serial.Write(frame, 0, 2)
        Catch ex As Exception
            MessageBox.Show("Kein Port geöffnet !")
        End Try
    End Sub

    Private Sub FileSafeBtn_Click(sender As Object, e As EventArgs) Handles FileSafeBtn.Click

        SaveFileDialog1 = (New SaveFileDialog)
        SaveFileDialog1.Filter = "ini File|*.ini"
        SaveFileDialog1.Title = "Save the Pixel Converter Config File"
        SaveFileDialog1.OverwritePrompt = True
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The file is emptied first because the writer below is opened in append mode.
            File.WriteAllText(SaveFileDialog1.FileName, "")
            Dim objWriter As StreamWriter
            objWriter = My.Computer.FileSystem.OpenTextFileWriter(SaveFileDialog1.FileName, True)

            ' The header line is what FileLoadBtn_Click checks. The four values follow in a fixed
            ' order as "name = value".
            objWriter.WriteLine("DXT DMX PRO Pixel Converter")
            objWriter.WriteLine("Startadresse = " & StartAdresse.Value.ToString)
            objWriter.WriteLine("Farben = " & Farben.Value.ToString)
            objWriter.WriteLine("Segmentlänge = " & SegmentLength.Value.ToString)
            objWriter.WriteLine("Refrehmode = " & RefreshMode.ToString)

            objWriter.Close()
        End If
    End Sub


    Private Sub FileLoadBtn_Click(sender As Object, e As EventArgs) Handles FileLoadBtn.Click

        OpenFileDialog1 = (New OpenFileDialog)
        OpenFileDialog1.Filter = "ini File|*.ini"
        OpenFileDialog1.Title = "Open a Pixel Converter Config File"
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then


            Dim objReader As StreamReader = Nothing
            Dim linebuf As String
            Dim ADr, Col, Len, [Mod] As Int32


            Try

                objReader = My.Computer.FileSystem.OpenTextFileReader(OpenFileDialog1.FileName)

                linebuf = objReader.ReadLine
                ' The header must match exactly. The four following lines are then read by
                ' position, not by name.
                If linebuf = "DXT DMX PRO Pixel Converter" Then
                    linebuf = objReader.ReadLine
                    ' The text after the first '=' is converted. Convert.ToInt32 accepts the
                    ' surrounding spaces, while a missing line or non-numeric text throws into the
                    ' Catch.
                    ADr = Convert.ToInt32(linebuf.Substring(linebuf.IndexOf("=") + 1))

                    linebuf = objReader.ReadLine
                    Col = Convert.ToInt32(linebuf.Substring(linebuf.IndexOf("=") + 1))

                    linebuf = objReader.ReadLine
                    Len = Convert.ToInt32(linebuf.Substring(linebuf.IndexOf("=") + 1))

                    linebuf = objReader.ReadLine
                    [Mod] = Convert.ToInt32(linebuf.Substring(linebuf.IndexOf("=") + 1))

                    ' Die gespeicherten Daten könnten Out of Bounds liegen
                    StartAdresse.Value = checkBounds(ADr, Convert.ToInt32(StartAdresse.Minimum), Convert.ToInt32(StartAdresse.Maximum))
                    ' Farben is set before the maximum is recalculated, because that maximum
                    ' depends on the colour count.
                    Farben.Value = checkBounds(Col, Convert.ToInt32(Farben.Minimum), Convert.ToInt32(Farben.Maximum))
                    ' The mode is clamped to 0 to 4, the range of the radio buttons matched below.
                    RefreshMode = CType(checkBounds([Mod], 0, 4), Byte)
                    ' The maximum is recalculated before the segment length is clamped against it
                    ' and assigned.
                    UpdateMaxVPixel()
                    SegmentLength.Value = checkBounds(Len, Convert.ToInt32(SegmentLength.Minimum), Convert.ToInt32(SegmentLength.Maximum))


                    UpdateMaxLedAnzeige()

                    ' weitere Daten einsetzen
                    Select Case RefreshMode


                        Case 0 ' 375 leds
                            ' Checking the button also updates RefreshMode from its Tag through
                            ' Refresh_CheckedChanged.
                            Refresh_DMX.Checked = True
                        Case 1
                            Refresh_40Hz.Checked = True
                        Case 2
                            Refresh_20Hz.Checked = True
                        Case 3
                            Refresh_10Hz.Checked = True
                        Case 4
                            Refresh_5Hz.Checked = True

                    End Select
                Else
                    Select Case Language
                        Case "deutsch"
                            MessageBox.Show("Falsche Konfigurationsdatei")
                        Case "english"
                            MessageBox.Show("Wrong configuration file")
                    End Select
                End If
                ' Closed here on success. The Catch closes it if a read or conversion failed.
                objReader.Close()


            Catch ex As Exception
                If objReader IsNot Nothing Then objReader.Close()
                Select Case Language
                    Case "deutsch"
                        MessageBox.Show(ex.Message, "Fehlerhafte Konfigurationsdatei !")

                    Case "english"
                        MessageBox.Show(ex.Message, "Faulty configuration file !")
                End Select

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns val limited to min..max and shows a message whenever it had to change the value.
    ''' (600, 1, 512) returns 512.
    ''' </summary>
    Private Function checkBounds(ByVal val As Integer, ByVal min As Integer, ByVal max As Integer) As Integer

        checkBounds = val
        ' The checks against min and max are independent. For min ≤ max, at most one of them
        ' applies.
        If val < min Then
            checkBounds = min
            Select Case Language
                Case "deutsch"
                    MessageBox.Show("Die Konfigurationsdatei enthielt zu kleine Werte! Sie wurden auf das erlaubte Minimum geändert")

                Case "english"
                    MessageBox.Show("Some Values were to small. The have been changed to their allowed minimum")
            End Select
        End If
        If val > max Then
            checkBounds = max
            Select Case Language
                Case "deutsch"
                    MessageBox.Show("Die Konfigurationsdatei enthielt zu große Werte! Sie wurden auf das erlaubte Maximum geändert")

                Case "english"
                    MessageBox.Show("Some Values were to big. The have been changed to their allowed maximum")
            End Select
        End If

    End Function

End Class
