Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports PixelConverterConfig_Tool
Imports PixelConverterDevice
Imports Xunit

' The jobs that talk to the device, against the stand-in of stubs/Device.
Public Class DeviceTests

    ''' <summary>
    ''' Waits for the message box the form shows on connecting, then clears Messages so later
    ''' asserts see only what follows.
    ''' </summary>
    Private Shared Sub Connect(ByVal w As Window)
        w.Connect(Device.Port)
        Assert.True(w.WaitFor(Function() w.Messages.Count > 0))
        w.Messages.Clear()
    End Sub

    ' Sets the values in the window and sends them with 'konfiguriere Gerät'.
    Private Shared Sub Configure(ByVal w As Window, ByVal start As Integer, ByVal colours As Integer, ByVal rate As String, ByVal segment As Integer)
        w.Form.StartAdresse.Value = start
        w.Form.Farben.Value = colours
        ' Controls.Find with True also searches child controls; Single fails unless exactly one
        ' control has that name.
        w.Form.Controls.Find(rate, True).Cast(Of RadioButton)().Single().PerformClick()
        w.Form.SegmentLength.Value = segment
        w.Form.Config_button.PerformClick()
        Assert.True(w.WaitFor(Function() w.Messages.Count > 0))
    End Sub

    <Fact>
    Public Sub PortListShowsTheDevice()
        Using d As New Device(), w As New Window()
            ' The Device is created first, so its link already exists when the port list is
            ' refreshed.
            w.Form.PortsRefresh.PerformClick()
            Assert.Contains(Device.Port, w.Form.ComPorts.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub ConnectOpensThePortAndTheDeviceAnswers()
        Using d As New Device(), w As New Window()
            w.Connect(Device.Port)
            Assert.Equal(Color.FromArgb(0, 255, 0), w.Form.ComPorts.BackColor)
            Assert.True(w.WaitFor(Function() w.Messages.Count > 0))
            Assert.True(w.WaitFor(Function() d.Lines.Contains("identify")))
            Assert.EndsWith("' verbunden", w.Messages.Single())
        End Using
        Using w As New Window()
            ' With no Device and the list emptied, no port is selected, which gives the selection
            ' message instead of a connection.
            w.Form.ComPorts.Items.Clear()
            w.Form.ConnectButton.PerformClick()
            Assert.Equal({"Bitte einen Port Auswählen !"}, w.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ConfigureSendsTheSettingsToTheDevice()
        Using d As New Device(), w As New Window()
            Connect(w)
            Configure(w, 300, 4, "Refresh_10Hz", 2000)
            Assert.True(w.WaitFor(Function() d.Lines.Contains("config: start 300, colours 4, segment length 2000, mode 3, kept")))
            Assert.Equal({"Konfiguration erfolgreich !"}, w.Messages)
        End Using
        Using w As New Window()
            ' A fresh window has opened no port, so configuring only shows the message.
            w.Form.Config_button.PerformClick()
            Assert.Equal({"Kein Port geöffnet !"}, w.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' Both rows stay within the form's segment maximum for three colours: 1500 at 20 Hz and 375 at
    ''' the DMX rate.
    ''' </summary>
    <Theory>
    <InlineData(130, 3, "Refresh_20Hz", 1000)>
    <InlineData(1, 3, "Refresh_DMX", 150)>
    Public Sub LoadFromDeviceSetsTheWindow(ByVal start As Integer, ByVal colours As Integer, ByVal rate As String, ByVal segment As Integer)
        Using d As New Device()
            Using w As New Window()
                Connect(w)
                Configure(w, start, colours, rate, segment)
            End Using
            Using w As New Window()
                Connect(w)
                w.Form.LoadFromDeviceBtn.PerformClick()
                Assert.True(w.WaitFor(Function() w.Messages.Count > 0))
                Assert.Equal({"Daten geladen"}, w.Messages)
                Assert.Equal(CDec(start), w.Form.StartAdresse.Value)
                Assert.Equal(CDec(colours), w.Form.Farben.Value)
                Assert.Equal(CDec(segment), w.Form.SegmentLength.Value)
                Assert.True(w.Form.Controls.Find(rate, True).Cast(Of RadioButton)().Single().Checked)
            End Using
        End Using
    End Sub

    ' The test plays the device itself and sends the 'L' reply in two pieces.
    <Fact>
    Public Sub LoadFromDeviceWaitsForTheWholeReply()
        Const port As String = "/dev/ttyUSB7"
        OpenPseudoTerminal(port)
        Try
            Using w As New Window()
                w.Connect(port)
                ' Only 'L' and the start high byte go first; the rest is start low 47, colours 3,
                ' segment 0 and 150, and mode 0. The form must wait for all seven bytes, and the
                ' zero-based 47 shows as 48.
                Send(New Byte() {Asc("L"), 0})
                ' A condition that never holds just pumps events for half a second, so the form
                ' sees the first piece on its own.
                w.WaitFor(Function() False, 0.5)
                Send(New Byte() {47, 3, 0, 150, 0})
                Assert.True(w.WaitFor(Function() w.Messages.Count > 0))
                Assert.Equal({"Daten geladen"}, w.Messages)
                Assert.Equal(48D, w.Form.StartAdresse.Value)
                Assert.Equal(150D, w.Form.SegmentLength.Value)
            End Using
        Finally
            File.Delete(port)
        End Try
    End Sub

    ' The test button is hidden; the test shows it.
    <Fact>
    Public Sub TestButtonLightsEveryFourthChannel()
        Using d As New Device(), w As New Window()
            w.Form.AvrFlasher.Checked = True
            w.Form.TestButton.Visible = True
            w.Form.TestButton.PerformClick()
            ' Before connecting, the button only reports that no port is open.
            Assert.Equal({"Kein Port geöffnet !"}, w.Messages)
            Connect(w)
            w.Form.TestButton.PerformClick()
            Assert.True(w.WaitFor(Function() d.Lines.Contains("dmx: 1=255 5=255 9=255")))
            w.Form.StartAdresse.Value = 510
            w.Form.TestButton.PerformClick()
            ' From 510 the next fourth channels, 514 and 518, lie past 512, so only 510 lights and
            ' the three earlier channels fall back to 0.
            Assert.True(w.WaitFor(Function() d.Lines.Contains("dmx: 1=0 5=0 9=0 510=255")))
        End Using
    End Sub

    <Fact>
    Public Sub FaderSendsItsChannel()
        Using d As New Device(), w As New Window()
            Connect(w)
            w.Form.StartAdresse.Value = 100
            w.Form.Kanal3.Value = 55
            ' Kanal3 is the third fader, so at start 100 it drives channel 102; setting its value
            ' alone sends a DMX frame, with no button pressed.
            Assert.True(w.WaitFor(Function() d.Lines.Contains("dmx: 102=200")))
            Assert.Equal("Kanal 102: 200", w.Form.ToolTip1.GetToolTip(w.Form.Kanal3))
        End Using
    End Sub

    <Fact>
    Public Sub DisconnectAndClosingCloseThePort()
        Using d As New Device(), w As New Window()
            Connect(w)
            w.Form.DisconnectButton.PerformClick()
            Assert.Equal(Color.FromArgb(255, 0, 0), w.Form.ComPorts.BackColor)
            w.Form.Config_button.PerformClick()
            Assert.Equal({"Kein Port geöffnet !"}, w.Messages)
            w.Form.ConnectButton.PerformClick()
            w.Form.Close()
            ' VB keeps the WithEvents field Serial in the private field _Serial; it must be
            ' Nothing after Close, even though ConnectButton was clicked again just before.
            Assert.Null(GetType(Form1).GetField("_Serial", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(w.Form))
        End Using
    End Sub
End Class
