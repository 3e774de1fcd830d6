Imports System.IO
Imports Xunit

' The jobs that need no device.
Public Class WindowTests

    <Fact>
    Public Sub OpensWithItsDefaults()
        Using w As New Window()
            ' 375 LEDs is 1125 / 3 for three colours at the DMX rate, and the faders span channels
            ' 1 to 10.
            Assert.Equal(1D, w.Form.StartAdresse.Value)
            Assert.Equal(3D, w.Form.Farben.Value)
            Assert.Equal(1D, w.Form.SegmentLength.Value)
            Assert.True(w.Form.Refresh_DMX.Checked)
            Assert.Equal("max. 375 LEDs", w.Form.LabelDmx.Text)
            Assert.Equal("1", w.Form.FaderAdressMin.Text)
            Assert.Equal("10", w.Form.FaderAdressMax.Text)
            ' 300 is the height with the flasher hidden.
            Assert.Equal(300, w.Form.Height)
        End Using
    End Sub

    <Fact>
    Public Sub RateAndColoursSetTheLedLabelsAndTheSegmentMaximum()
        Using w As New Window()
            ' The maxima fit Floor(1125 * factor / colours), with factor 1 for DMX, 4 for 20 Hz
            ' and 16 for 5 Hz. Three colours at 20 Hz give 1500; four colours give 281, 1125 and
            ' 4500.
            w.Form.Refresh_20Hz.PerformClick()
            Assert.Equal(1500D, w.Form.SegmentLength.Maximum)
            w.Form.Farben.Value = 4
            Assert.Equal("max. 281 LEDs", w.Form.LabelDmx.Text)
            Assert.Equal("max. 1125 LEDs", w.Form.Label20Hz.Text)
            Assert.Equal("max. 4500 LEDs", w.Form.Label5Hz.Text)
            Assert.Equal(1125D, w.Form.SegmentLength.Maximum)
            w.Form.Refresh_5Hz.PerformClick()
            Assert.Equal(4500D, w.Form.SegmentLength.Maximum)
        End Using
    End Sub

    <Fact>
    Public Sub StartAddressLabelsTheFadersAndHidesThosePast512()
        Using w As New Window()
            ' Ten faders from 505 would reach 514, but 513 and 514 do not exist, so the label
            ' stops at 512 and the ninth and tenth faders are hidden.
            w.Form.StartAdresse.Value = 505
            Assert.Equal("505", w.Form.FaderAdressMin.Text)
            Assert.Equal("512", w.Form.FaderAdressMax.Text)
            Assert.True(w.Form.Kanal8.Visible)
            Assert.False(w.Form.Kanal9.Visible)
            Assert.False(w.Form.Kanal10.Visible)
            ' From 100 the ten faders cover 100 to 109, all within 512, so every fader shows
            ' again.
            w.Form.StartAdresse.Value = 100
            Assert.Equal("109", w.Form.FaderAdressMax.Text)
            Assert.True(w.Form.Kanal10.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' With no lines no file is written, so the name stays free for a save dialog; with lines, they
    ''' form the file to open.
    ''' </summary>
    Private Shared Function NewIni(ParamArray lines() As String) As String
        Dim name As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini")
        If lines.Length > 0 Then File.WriteAllLines(name, lines)
        Return name
    End Function

    Private Shared Sub Open(ByVal w As Window, ByVal file As String)
        ' The name is set before the click so that the Window timer can type it into the dialog
        ' the click opens.
        w.FileName = file
        w.Form.FileLoadBtn.PerformClick()
    End Sub

    <Fact>
    Public Sub SavedSettingsComeBackWhenOpened()
        Dim file As String = NewIni()
        Using w As New Window()
            w.Form.StartAdresse.Value = 300
            w.Form.Refresh_20Hz.PerformClick()
            w.Form.SegmentLength.Value = 1000
            ' The save dialog gets this name from the Window timer.
            w.FileName = file
            w.Form.FileSafeBtn.PerformClick()
        End Using
        ' The file is read after the window is closed; 20 Hz is saved as 'Refrehmode = 2', spelled
        ' as the form writes it.
        Assert.Equal({"DXT DMX PRO Pixel Converter", "Startadresse = 300", "Farben = 3", "Segmentlänge = 1000", "Refrehmode = 2"}, IO.File.ReadAllLines(file))
        Using w As New Window()
            Open(w, file)
            Assert.Equal(300D, w.Form.StartAdresse.Value)
            Assert.Equal(3D, w.Form.Farben.Value)
            Assert.Equal(1000D, w.Form.SegmentLength.Value)
            Assert.True(w.Form.Refresh_20Hz.Checked)
            Assert.Empty(w.Messages)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub OpeningABadFileSaysWhatIsWrong()
        Using w As New Window()
            ' 600 is above 512 and 0 colours is below 1, so both are clamped and both messages
            ' appear, too-large first.
            Open(w, NewIni("DXT DMX PRO Pixel Converter", "Startadresse = 600", "Farben = 0", "Segmentlänge = 1", "Refrehmode = 0"))
            Assert.Equal(512D, w.Form.StartAdresse.Value)
            Assert.Equal(1D, w.Form.Farben.Value)
            Assert.Equal({"Die Konfigurationsdatei enthielt zu große Werte! Sie wurden auf das erlaubte Maximum geändert",
                          "Die Konfigurationsdatei enthielt zu kleine Werte! Sie wurden auf das erlaubte Minimum geändert"}, w.Messages)
            w.Messages.Clear()
            ' A first line other than the expected header is refused, and the start address stays
            ' at 512.
            Open(w, NewIni("Pixel Converter", "Startadresse = 2"))
            Assert.Equal({"Falsche Konfigurationsdatei"}, w.Messages)
            Assert.Equal(512D, w.Form.StartAdresse.Value)
            ' A value that is not a number shows a box with this caption.
            Open(w, NewIni("DXT DMX PRO Pixel Converter", "Startadresse = zwei"))
            Assert.Equal("Fehlerhafte Konfigurationsdatei !", w.Captions.Last())
        End Using
    End Sub

    <Fact>
    Public Sub LanguageButtonsSwitchTextsTooltipsAndMessages()
        Using w As New Window()
            w.Form.EN_Button.PerformClick()
            Assert.Equal("Available ports", w.Form.PortsRefresh.Text)
            Assert.Equal("Configure device", w.Form.Config_button.Text)
            Assert.Equal("connect the selected port", w.Form.ToolTip1.GetToolTip(w.Form.ConnectButton))
            ' In English the wrong-file message comes in English; after switching back it comes in
            ' German, and Messages keeps both in order.
            Open(w, NewIni("Pixel Converter"))
            w.Form.DE_Button.PerformClick()
            Assert.Equal("verfügbare Ports", w.Form.PortsRefresh.Text)
            Assert.Equal("Verbinde den ausgewählten Port", w.Form.ToolTip1.GetToolTip(w.Form.ConnectButton))
            Open(w, NewIni("Pixel Converter"))
            Assert.Equal({"Wrong configuration file", "Falsche Konfigurationsdatei"}, w.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsItsBox()
        Using w As New Window()
            w.Form.AboutButton.PerformClick()
            Assert.Equal("About", w.Captions.Single())
            ' Only the end of the About text is checked.
            Assert.EndsWith("Version 1.0   08/2019", w.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub AvrFlasherCheckBoxShowsAndHidesTheFlasher()
        Using w As New Window()
            w.Form.AvrFlasher.Checked = True
            Assert.True(w.Form.GroupBox2.Visible)
            ' 550 high, or more where the auto-sized form needs more room for the flasher.
            Assert.Equal(Math.Max(550, w.Form.PreferredSize.Height), w.Form.Height)
            w.Form.AvrFlasher.Checked = False
            Assert.False(w.Form.GroupBox2.Visible)
            ' Unchecking the box returns the form to the 300 height.
            Assert.Equal(300, w.Form.Height)
        End Using
    End Sub
End Class
