Imports System.Drawing
Imports System.IO
Imports PixelConverterConfig_Tool
Imports PixelConverterDevice
Imports Xunit

' The AVR flasher, against the bootloader side of the device stand-in.
Public Class FlasherTests

    ' An Intel HEX file with 16 data bytes a record from address 0, then the end record.
    Private Shared Function HexFile(ByVal data() As Byte) As String
        ' Each line is ':' followed by the count, address high and low, type 0 and the data in
        ' hex, then a checksum that makes the record's byte sum 0 mod 256; HexFile({1}) gives
        ' ':0100000001FE', since 1 + 1 = 2 and 256 - 2 = 0xFE.
        Dim name As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".hex")
        Dim lines As New List(Of String)
        For address As Integer = 0 To data.Length - 1 Step 16
            ' The last record takes what is left: 300 bytes give 18 records of 16 and one of 12.
            Dim record() As Byte = New Byte() {CByte(Math.Min(16, data.Length - address)), CByte(address >> 8), CByte(address And 255), 0}.Concat(data.Skip(address).Take(16)).ToArray()
            lines.Add(":" & BitConverter.ToString(record).Replace("-", "") & ((256 - record.Sum(Function(b) CInt(b)) Mod 256) Mod 256).ToString("X2"))
        Next
        ' ':00000001FF' is the end-of-file record.
        File.WriteAllLines(name, lines.Concat({":00000001FF"}))
        Return name
    End Function

    <Fact>
    Public Sub FileNameBoxShowsWhetherTheFileExists()
        Dim hex As String = HexFile(New Byte() {1})
        Using w As New Window()
            w.Form.AvrFlasher.Checked = True
            ' A name that does not exist must turn the box red and disable flashing.
            w.Form.AVRFlashFileName.Text = hex & ".missing"
            Assert.Equal(Color.FromArgb(200, 0, 0), w.Form.AVRFlashFileName.BackColor)
            Assert.False(w.Form.btnFlashen.Enabled)
            ' The Window timer types this name into the file dialog that the button opens.
            w.FileName = hex
            w.Form.ChangeAVRFlashFileName.PerformClick()
            Assert.Equal(hex, w.Form.AVRFlashFileName.Text)
            Assert.Equal(Color.FromArgb(0, 200, 0), w.Form.AVRFlashFileName.BackColor)
            Assert.True(w.Form.btnFlashen.Enabled)
            w.Form.btnFlashen.PerformClick()
            ' With no port open, flashing stops at once and leaves the file fields enabled.
            Assert.Equal({"Kein Port geöffnet !"}, w.Messages)
            Assert.True(w.Form.AVRFlashFileName.Enabled AndAlso w.Form.ChangeAVRFlashFileName.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FlashingUploadsTheFilePageByPage()
        ' i * 7 + 0x98 gives 0x98 at i = 0 and 0x66 at i = 66, so the page data holds both bytes
        ' that the packet format escapes.
        Dim data() As Byte = Enumerable.Range(0, 300).Select(Function(i) CByte((i * 7 + &H98) Mod 256)).ToArray()
        Using d As New Device(), w As New Window()
            w.Form.AvrFlasher.Checked = True
            w.Form.AVRFlashFileName.Text = HexFile(data)
            w.Connect(Device.Port)
            w.Form.btnFlashen.PerformClick()
            Assert.True(w.WaitFor(Function() w.Form.AVRFlash.Lines.Contains("Bootloader beendet")))
            Dim log() As String = w.Form.AVRFlash.Lines
            Assert.Contains("Product: " & Products.ProductIDs("0013").ProductName & " (ID: 0x0013)", log)
            Assert.Contains("AVR Pagesize: 128 Bytes", log)
            ' 300 bytes need three 128-byte pages, at 0, 128 and 256.
            Assert.Equal({"Schreibe Flash... Adresse 0", "Schreibe Flash... Adresse 128", "Schreibe Flash... Adresse 256"}, log.Where(Function(l) l.StartsWith("Schreibe")))
            Assert.Contains("Upload beendet!", log)
            Assert.Equal(data.Concat(Enumerable.Repeat(CByte(255), 84)), File.ReadAllBytes(d.MemoryFile))
            Assert.True(w.Form.AVRFlashFileName.Enabled AndAlso w.Form.ChangeAVRFlashFileName.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FaultyHexFileStopsBeforeAnyPage()
        ' One record of 16 zero bytes at address 0, whose right checksum is 256 - 16 = 0xF0. The
        ' first file ends in 00 instead; the second has the right checksum but starts with ';'
        ' instead of ':'.
        Dim record As String = "10000000" & New String("0"c, 32)
        Using d As New Device(), w As New Window()
            w.Form.AvrFlasher.Checked = True
            w.Connect(Device.Port)
            For Each faulty In {(":" & record & "00", "Zeile: 1: Prüfsumme falsch!"), (";" & record & "F0", "Fehlerhafte HEX-Datei!")}
                Dim name As String = Path.GetTempFileName()
                File.WriteAllText(name, faulty.Item1)
                w.Form.AVRFlashFileName.Text = name
                w.Form.btnFlashen.PerformClick()
                Assert.Contains(faulty.Item2, w.Form.AVRFlash.Lines)
                ' After either fault, the button and the name box must be enabled again.
                Assert.True(w.Form.btnFlashen.Enabled AndAlso w.Form.AVRFlashFileName.Enabled)
            Next
            Assert.False(w.WaitFor(Function() d.Lines.Any(Function(l) l.StartsWith("page")), 1))
        End Using
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheLog()
        Using w As New Window()
            w.Form.AvrFlasher.Checked = True
            w.Form.AVRFlash.AppendText("Bootloader beendet" & vbNewLine)
            w.Form.Button15.PerformClick()
            Assert.Equal("", w.Form.AVRFlash.Text)
        End Using
    End Sub

    ' The test plays the bootloader itself, writing its packets to a pseudo-terminal.
    <Fact>
    Public Sub BootloaderAnswersShowInTheLog()
        Const port As String = "/dev/ttyUSB8"
        OpenPseudoTerminal(port)
        ' Packet(&HAA, {1}) is 98 01 AA 01 00 FF 01 98, with the checksum 0xFF at index 5 since
        ' 0xFF + 1 = 256. Setting it to 0 leaves a sum of 1, so the form must report a wrong
        ' checksum.
        Dim badChecksum() As Byte = Packet(&HAA, New Byte() {1})
        badChecksum(5) = 0
        Try
            Using w As New Window()
                w.Form.AvrFlasher.Checked = True
                w.Connect(port)
                ' Each answer is sent on its own and its log line awaited. 0x98 in the debug data
                ' goes out as 66 01 and must show as 98, 0x68 shows in decimal as 104, and a setup
                ' or product ID the form does not know shows as unknown.
                For Each answer In {(Packet(&HA9, New Byte() {5}), "Fehler aufgetreten: 5"),
                                    (Packet(&HAA, New Byte() {}), "Gerät bereit."),
                                    (Packet(&HAB, New Byte() {}), "Gerät wartet auf Daten..."),
                                    (Packet(&HDB, New Byte() {&H12, &HAB}), "Debug: 12 AB "),
                                    (Packet(&HDB, New Byte() {&H12, &H98}), "Debug: 12 98 "),
                                    (Packet(&HA9, New Byte() {&H68}), "Fehler aufgetreten: 104"),
                                    (Packet(&HF4, New Byte() {4, 1, &H2C}), "Setup: DMX Rate: 12C"),
                                    (Packet(&HF4, New Byte() {9, 7}), "Setup: [unknown]: 7"),
                                    (Packet(&HFD, New Byte() {&H12, 5}), "Product: unknown (ID: 0x125)"),
                                    (badChecksum, "Checksumme falsch")}
                    Send(answer.Item1)
                    ' The second argument puts the awaited line into the failure message.
                    Assert.True(w.WaitFor(Function() w.Form.AVRFlash.Lines.Contains(answer.Item2)), answer.Item2)
                Next
            End Using
        Finally
            File.Delete(port)
        End Try
    End Sub
End Class
