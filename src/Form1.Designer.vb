<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Config_button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TestButton = New System.Windows.Forms.Button()
        Me.Refresh_DMX = New System.Windows.Forms.RadioButton()
        Me.grpRefresh = New System.Windows.Forms.GroupBox()
        Me.LabelDmx = New System.Windows.Forms.Label()
        Me.Label5Hz = New System.Windows.Forms.Label()
        Me.Label10Hz = New System.Windows.Forms.Label()
        Me.Label20Hz = New System.Windows.Forms.Label()
        Me.Label40Hz = New System.Windows.Forms.Label()
        Me.Refresh_5Hz = New System.Windows.Forms.RadioButton()
        Me.Refresh_40Hz = New System.Windows.Forms.RadioButton()
        Me.Refresh_20Hz = New System.Windows.Forms.RadioButton()
        Me.Refresh_10Hz = New System.Windows.Forms.RadioButton()
        Me.ComPorts = New System.Windows.Forms.ComboBox()
        Me.PortsRefresh = New System.Windows.Forms.Button()
        Me.ConnectButton = New System.Windows.Forms.Button()
        Me.DisconnectButton = New System.Windows.Forms.Button()
        Me.StartAdresse = New System.Windows.Forms.NumericUpDown()
        Me.Farben = New System.Windows.Forms.NumericUpDown()
        Me.SegmentLength = New System.Windows.Forms.NumericUpDown()
        Me.Kanal1 = New System.Windows.Forms.VScrollBar()
        Me.Kanalfader = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FaderAdressMax = New System.Windows.Forms.Label()
        Me.FaderAdressMin = New System.Windows.Forms.Label()
        Me.Kanal10 = New System.Windows.Forms.VScrollBar()
        Me.Kanal9 = New System.Windows.Forms.VScrollBar()
        Me.Kanal8 = New System.Windows.Forms.VScrollBar()
        Me.Kanal7 = New System.Windows.Forms.VScrollBar()
        Me.Kanal6 = New System.Windows.Forms.VScrollBar()
        Me.Kanal5 = New System.Windows.Forms.VScrollBar()
        Me.Kanal4 = New System.Windows.Forms.VScrollBar()
        Me.Kanal3 = New System.Windows.Forms.VScrollBar()
        Me.Kanal2 = New System.Windows.Forms.VScrollBar()
        Me.AVRFlashFileName = New System.Windows.Forms.TextBox()
        Me.ChangeAVRFlashFileName = New System.Windows.Forms.Button()
        Me.btnFlashen = New System.Windows.Forms.Button()
        Me.AVRFlash = New System.Windows.Forms.TextBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.TimerAVRFlash = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DMXTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.AboutButton = New System.Windows.Forms.Button()
        Me.AvrFlasher = New System.Windows.Forms.CheckBox()
        Me.DE_Button = New System.Windows.Forms.Button()
        Me.EN_Button = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LoadFromDeviceBtn = New System.Windows.Forms.Button()
        Me.FileSafeBtn = New System.Windows.Forms.Button()
        Me.FileLoadBtn = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.grpRefresh.SuspendLayout()
        CType(Me.StartAdresse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Farben, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SegmentLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Kanalfader.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Config_button
        '
        Me.Config_button.Location = New System.Drawing.Point(239, 207)
        Me.Config_button.Name = "Config_button"
        Me.Config_button.Size = New System.Drawing.Size(107, 31)
        Me.Config_button.TabIndex = 0
        Me.Config_button.Text = "konfiguriere Gerät"
        Me.ToolTip1.SetToolTip(Me.Config_button, "konfiguriere das angeschlossene Gerät")
        Me.Config_button.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 115)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Segmentlänge"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 89)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Farben"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Startadresse"
        '
        'TestButton
        '
        Me.TestButton.Location = New System.Drawing.Point(498, 185)
        Me.TestButton.Name = "TestButton"
        Me.TestButton.Size = New System.Drawing.Size(48, 33)
        Me.TestButton.TabIndex = 7
        Me.TestButton.Text = "Test !"
        Me.TestButton.UseVisualStyleBackColor = True
        Me.TestButton.Visible = False
        '
        'Refresh_DMX
        '
        Me.Refresh_DMX.AutoSize = True
        Me.Refresh_DMX.Checked = True
        Me.Refresh_DMX.Location = New System.Drawing.Point(6, 19)
        Me.Refresh_DMX.Name = "Refresh_DMX"
        Me.Refresh_DMX.Size = New System.Drawing.Size(49, 17)
        Me.Refresh_DMX.TabIndex = 9
        Me.Refresh_DMX.TabStop = True
        Me.Refresh_DMX.Tag = "0"
        Me.Refresh_DMX.Text = "DMX"
        Me.ToolTip1.SetToolTip(Me.Refresh_DMX, "Die LEDs werden angesteuert, sobald ein DMX Break erkannt wurde. (geringste Laten" & _
        "z)")
        Me.Refresh_DMX.UseVisualStyleBackColor = True
        '
        'grpRefresh
        '
        Me.grpRefresh.Controls.Add(Me.LabelDmx)
        Me.grpRefresh.Controls.Add(Me.Label5Hz)
        Me.grpRefresh.Controls.Add(Me.Label10Hz)
        Me.grpRefresh.Controls.Add(Me.Label20Hz)
        Me.grpRefresh.Controls.Add(Me.Label40Hz)
        Me.grpRefresh.Controls.Add(Me.Refresh_5Hz)
        Me.grpRefresh.Controls.Add(Me.Refresh_40Hz)
        Me.grpRefresh.Controls.Add(Me.Refresh_20Hz)
        Me.grpRefresh.Controls.Add(Me.Refresh_10Hz)
        Me.grpRefresh.Controls.Add(Me.Refresh_DMX)
        Me.grpRefresh.Location = New System.Drawing.Point(202, 52)
        Me.grpRefresh.Name = "grpRefresh"
        Me.grpRefresh.Size = New System.Drawing.Size(160, 142)
        Me.grpRefresh.TabIndex = 10
        Me.grpRefresh.TabStop = False
        Me.grpRefresh.Text = "Wiederholrate"
        Me.ToolTip1.SetToolTip(Me.grpRefresh, "Die Wiederholrate der LEDs")
        '
        'LabelDmx
        '
        Me.LabelDmx.AutoSize = True
        Me.LabelDmx.Location = New System.Drawing.Point(65, 21)
        Me.LabelDmx.Name = "LabelDmx"
        Me.LabelDmx.Size = New System.Drawing.Size(79, 13)
        Me.LabelDmx.TabIndex = 23
        Me.LabelDmx.Text = "max. 375 LEDs"
        '
        'Label5Hz
        '
        Me.Label5Hz.AutoSize = True
        Me.Label5Hz.Location = New System.Drawing.Point(65, 113)
        Me.Label5Hz.Name = "Label5Hz"
        Me.Label5Hz.Size = New System.Drawing.Size(85, 13)
        Me.Label5Hz.TabIndex = 22
        Me.Label5Hz.Text = "max. 6000 LEDs"
        '
        'Label10Hz
        '
        Me.Label10Hz.AutoSize = True
        Me.Label10Hz.Location = New System.Drawing.Point(65, 90)
        Me.Label10Hz.Name = "Label10Hz"
        Me.Label10Hz.Size = New System.Drawing.Size(85, 13)
        Me.Label10Hz.TabIndex = 21
        Me.Label10Hz.Text = "max. 3000 LEDs"
        '
        'Label20Hz
        '
        Me.Label20Hz.AutoSize = True
        Me.Label20Hz.Location = New System.Drawing.Point(65, 67)
        Me.Label20Hz.Name = "Label20Hz"
        Me.Label20Hz.Size = New System.Drawing.Size(85, 13)
        Me.Label20Hz.TabIndex = 20
        Me.Label20Hz.Text = "max. 1500 LEDs"
        '
        'Label40Hz
        '
        Me.Label40Hz.AutoSize = True
        Me.Label40Hz.Location = New System.Drawing.Point(65, 44)
        Me.Label40Hz.Name = "Label40Hz"
        Me.Label40Hz.Size = New System.Drawing.Size(79, 13)
        Me.Label40Hz.TabIndex = 19
        Me.Label40Hz.Text = "max. 750 LEDs"
        '
        'Refresh_5Hz
        '
        Me.Refresh_5Hz.AutoSize = True
        Me.Refresh_5Hz.Location = New System.Drawing.Point(6, 111)
        Me.Refresh_5Hz.Name = "Refresh_5Hz"
        Me.Refresh_5Hz.Size = New System.Drawing.Size(47, 17)
        Me.Refresh_5Hz.TabIndex = 13
        Me.Refresh_5Hz.TabStop = True
        Me.Refresh_5Hz.Tag = "4"
        Me.Refresh_5Hz.Text = "5 Hz"
        Me.ToolTip1.SetToolTip(Me.Refresh_5Hz, "Die LEDs werden mit einer konstanten Wiederholrate von 5 Hz angesteuert")
        Me.Refresh_5Hz.UseVisualStyleBackColor = True
        '
        'Refresh_40Hz
        '
        Me.Refresh_40Hz.AutoSize = True
        Me.Refresh_40Hz.Location = New System.Drawing.Point(6, 42)
        Me.Refresh_40Hz.Name = "Refresh_40Hz"
        Me.Refresh_40Hz.Size = New System.Drawing.Size(53, 17)
        Me.Refresh_40Hz.TabIndex = 12
        Me.Refresh_40Hz.TabStop = True
        Me.Refresh_40Hz.Tag = "1"
        Me.Refresh_40Hz.Text = "40 Hz"
        Me.ToolTip1.SetToolTip(Me.Refresh_40Hz, "Die LEDs werden mit einer konstanten Wiederholrate von 40 Hz angesteuert")
        Me.Refresh_40Hz.UseVisualStyleBackColor = True
        '
        'Refresh_20Hz
        '
        Me.Refresh_20Hz.AutoSize = True
        Me.Refresh_20Hz.Location = New System.Drawing.Point(6, 65)
        Me.Refresh_20Hz.Name = "Refresh_20Hz"
        Me.Refresh_20Hz.Size = New System.Drawing.Size(53, 17)
        Me.Refresh_20Hz.TabIndex = 11
        Me.Refresh_20Hz.TabStop = True
        Me.Refresh_20Hz.Tag = "2"
        Me.Refresh_20Hz.Text = "20 Hz"
        Me.ToolTip1.SetToolTip(Me.Refresh_20Hz, "Die LEDs werden mit einer konstanten Wiederholrate von 20 Hz angesteuert")
        Me.Refresh_20Hz.UseVisualStyleBackColor = True
        '
        'Refresh_10Hz
        '
        Me.Refresh_10Hz.AutoSize = True
        Me.Refresh_10Hz.Location = New System.Drawing.Point(6, 88)
        Me.Refresh_10Hz.Name = "Refresh_10Hz"
        Me.Refresh_10Hz.Size = New System.Drawing.Size(53, 17)
        Me.Refresh_10Hz.TabIndex = 10
        Me.Refresh_10Hz.TabStop = True
        Me.Refresh_10Hz.Tag = "3"
        Me.Refresh_10Hz.Text = "10 Hz"
        Me.ToolTip1.SetToolTip(Me.Refresh_10Hz, "Die LEDs werden mit einer konstanten Wiederholrate von 10 Hz angesteuert")
        Me.Refresh_10Hz.UseVisualStyleBackColor = True
        '
        'ComPorts
        '
        Me.ComPorts.FormattingEnabled = True
        Me.ComPorts.Location = New System.Drawing.Point(143, 12)
        Me.ComPorts.Name = "ComPorts"
        Me.ComPorts.Size = New System.Drawing.Size(121, 21)
        Me.ComPorts.TabIndex = 12
        '
        'PortsRefresh
        '
        Me.PortsRefresh.Location = New System.Drawing.Point(31, 10)
        Me.PortsRefresh.Name = "PortsRefresh"
        Me.PortsRefresh.Size = New System.Drawing.Size(99, 23)
        Me.PortsRefresh.TabIndex = 13
        Me.PortsRefresh.Text = "verfügbare Ports"
        Me.ToolTip1.SetToolTip(Me.PortsRefresh, "Zeige alle verfügbaren Ports an !")
        Me.PortsRefresh.UseVisualStyleBackColor = True
        '
        'ConnectButton
        '
        Me.ConnectButton.Location = New System.Drawing.Point(270, 12)
        Me.ConnectButton.Name = "ConnectButton"
        Me.ConnectButton.Size = New System.Drawing.Size(84, 23)
        Me.ConnectButton.TabIndex = 14
        Me.ConnectButton.Text = "Verbinde Port"
        Me.ToolTip1.SetToolTip(Me.ConnectButton, "Verbinde den ausgewählten Port" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.ConnectButton.UseVisualStyleBackColor = True
        '
        'DisconnectButton
        '
        Me.DisconnectButton.Location = New System.Drawing.Point(360, 12)
        Me.DisconnectButton.Name = "DisconnectButton"
        Me.DisconnectButton.Size = New System.Drawing.Size(75, 23)
        Me.DisconnectButton.TabIndex = 15
        Me.DisconnectButton.Text = "Trenne Port"
        Me.ToolTip1.SetToolTip(Me.DisconnectButton, "Trenne den ausgewählten Port")
        Me.DisconnectButton.UseVisualStyleBackColor = True
        '
        'StartAdresse
        '
        Me.StartAdresse.Location = New System.Drawing.Point(121, 61)
        Me.StartAdresse.Name = "StartAdresse"
        Me.StartAdresse.Size = New System.Drawing.Size(54, 20)
        Me.StartAdresse.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.StartAdresse, "Die DMX-512 Startadresse des Pixel Stripe Converters")
        '
        'Farben
        '
        Me.Farben.Location = New System.Drawing.Point(121, 87)
        Me.Farben.Name = "Farben"
        Me.Farben.Size = New System.Drawing.Size(54, 20)
        Me.Farben.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.Farben, "Anzahl der Fareben pro Pixel")
        '
        'SegmentLength
        '
        Me.SegmentLength.Location = New System.Drawing.Point(121, 113)
        Me.SegmentLength.Name = "SegmentLength"
        Me.SegmentLength.Size = New System.Drawing.Size(54, 20)
        Me.SegmentLength.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.SegmentLength, "Anzahl der Pixel, welche zu einem virtuellen Pixel zusammengefasst werden")
        '
        'Kanal1
        '
        Me.Kanal1.Location = New System.Drawing.Point(3, 19)
        Me.Kanal1.Maximum = 264
        Me.Kanal1.Name = "Kanal1"
        Me.Kanal1.Size = New System.Drawing.Size(19, 151)
        Me.Kanal1.TabIndex = 19
        Me.Kanal1.Tag = "1"
        Me.Kanal1.Value = 255
        '
        'Kanalfader
        '
        Me.Kanalfader.Controls.Add(Me.Label5)
        Me.Kanalfader.Controls.Add(Me.FaderAdressMax)
        Me.Kanalfader.Controls.Add(Me.FaderAdressMin)
        Me.Kanalfader.Controls.Add(Me.Kanal10)
        Me.Kanalfader.Controls.Add(Me.Kanal9)
        Me.Kanalfader.Controls.Add(Me.Kanal8)
        Me.Kanalfader.Controls.Add(Me.Kanal7)
        Me.Kanalfader.Controls.Add(Me.Kanal6)
        Me.Kanalfader.Controls.Add(Me.Kanal5)
        Me.Kanalfader.Controls.Add(Me.Kanal4)
        Me.Kanalfader.Controls.Add(Me.Kanal3)
        Me.Kanalfader.Controls.Add(Me.Kanal2)
        Me.Kanalfader.Controls.Add(Me.Kanal1)
        Me.Kanalfader.Location = New System.Drawing.Point(368, 52)
        Me.Kanalfader.Name = "Kanalfader"
        Me.Kanalfader.Size = New System.Drawing.Size(199, 186)
        Me.Kanalfader.TabIndex = 20
        Me.Kanalfader.TabStop = False
        Me.Kanalfader.Text = "DMX Kanäle"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 170)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(139, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = " .     .     .     .     .     .     .     ."
        '
        'FaderAdressMax
        '
        Me.FaderAdressMax.AutoSize = True
        Me.FaderAdressMax.Location = New System.Drawing.Point(171, 170)
        Me.FaderAdressMax.Name = "FaderAdressMax"
        Me.FaderAdressMax.Size = New System.Drawing.Size(19, 13)
        Me.FaderAdressMax.TabIndex = 30
        Me.FaderAdressMax.Text = "10"
        '
        'FaderAdressMin
        '
        Me.FaderAdressMin.AutoSize = True
        Me.FaderAdressMin.Location = New System.Drawing.Point(6, 170)
        Me.FaderAdressMin.Name = "FaderAdressMin"
        Me.FaderAdressMin.Size = New System.Drawing.Size(13, 13)
        Me.FaderAdressMin.TabIndex = 29
        Me.FaderAdressMin.Text = "1"
        '
        'Kanal10
        '
        Me.Kanal10.Location = New System.Drawing.Point(174, 19)
        Me.Kanal10.Maximum = 264
        Me.Kanal10.Name = "Kanal10"
        Me.Kanal10.Size = New System.Drawing.Size(19, 151)
        Me.Kanal10.TabIndex = 28
        Me.Kanal10.Tag = "10"
        Me.Kanal10.Value = 255
        '
        'Kanal9
        '
        Me.Kanal9.Location = New System.Drawing.Point(155, 19)
        Me.Kanal9.Maximum = 264
        Me.Kanal9.Name = "Kanal9"
        Me.Kanal9.Size = New System.Drawing.Size(19, 151)
        Me.Kanal9.TabIndex = 27
        Me.Kanal9.Tag = "9"
        Me.Kanal9.Value = 255
        '
        'Kanal8
        '
        Me.Kanal8.Location = New System.Drawing.Point(136, 19)
        Me.Kanal8.Maximum = 264
        Me.Kanal8.Name = "Kanal8"
        Me.Kanal8.Size = New System.Drawing.Size(19, 151)
        Me.Kanal8.TabIndex = 26
        Me.Kanal8.Tag = "8"
        Me.Kanal8.Value = 255
        '
        'Kanal7
        '
        Me.Kanal7.Location = New System.Drawing.Point(117, 19)
        Me.Kanal7.Maximum = 264
        Me.Kanal7.Name = "Kanal7"
        Me.Kanal7.Size = New System.Drawing.Size(19, 151)
        Me.Kanal7.TabIndex = 25
        Me.Kanal7.Tag = "7"
        Me.Kanal7.Value = 255
        '
        'Kanal6
        '
        Me.Kanal6.Location = New System.Drawing.Point(98, 19)
        Me.Kanal6.Maximum = 264
        Me.Kanal6.Name = "Kanal6"
        Me.Kanal6.Size = New System.Drawing.Size(19, 151)
        Me.Kanal6.TabIndex = 24
        Me.Kanal6.Tag = "6"
        Me.Kanal6.Value = 255
        '
        'Kanal5
        '
        Me.Kanal5.Location = New System.Drawing.Point(79, 19)
        Me.Kanal5.Maximum = 264
        Me.Kanal5.Name = "Kanal5"
        Me.Kanal5.Size = New System.Drawing.Size(19, 151)
        Me.Kanal5.TabIndex = 23
        Me.Kanal5.Tag = "5"
        Me.Kanal5.Value = 255
        '
        'Kanal4
        '
        Me.Kanal4.Location = New System.Drawing.Point(60, 19)
        Me.Kanal4.Maximum = 264
        Me.Kanal4.Name = "Kanal4"
        Me.Kanal4.Size = New System.Drawing.Size(19, 151)
        Me.Kanal4.TabIndex = 22
        Me.Kanal4.Tag = "4"
        Me.Kanal4.Value = 255
        '
        'Kanal3
        '
        Me.Kanal3.Location = New System.Drawing.Point(41, 19)
        Me.Kanal3.Maximum = 264
        Me.Kanal3.Name = "Kanal3"
        Me.Kanal3.Size = New System.Drawing.Size(19, 151)
        Me.Kanal3.TabIndex = 21
        Me.Kanal3.Tag = "3"
        Me.Kanal3.Value = 255
        '
        'Kanal2
        '
        Me.Kanal2.Location = New System.Drawing.Point(22, 19)
        Me.Kanal2.Maximum = 264
        Me.Kanal2.Name = "Kanal2"
        Me.Kanal2.Size = New System.Drawing.Size(19, 151)
        Me.Kanal2.TabIndex = 20
        Me.Kanal2.Tag = "2"
        Me.Kanal2.Value = 255
        '
        'AVRFlashFileName
        '
        Me.AVRFlashFileName.Location = New System.Drawing.Point(6, 19)
        Me.AVRFlashFileName.Name = "AVRFlashFileName"
        Me.AVRFlashFileName.Size = New System.Drawing.Size(448, 20)
        Me.AVRFlashFileName.TabIndex = 56
        Me.AVRFlashFileName.Text = "N:\000 Ralsavia Entwicklung\AVR Studio\DMX Pixel Stripe Controller\Pixel Converter " & _
    "Pro V1\Test V1.0\Debug\DMX_Pixel_Stripe_converter_Pro_v1.hex"
        '
        'ChangeAVRFlashFileName
        '
        Me.ChangeAVRFlashFileName.Location = New System.Drawing.Point(459, 19)
        Me.ChangeAVRFlashFileName.Name = "ChangeAVRFlashFileName"
        Me.ChangeAVRFlashFileName.Size = New System.Drawing.Size(33, 23)
        Me.ChangeAVRFlashFileName.TabIndex = 58
        Me.ChangeAVRFlashFileName.Text = "..."
        Me.ChangeAVRFlashFileName.UseVisualStyleBackColor = True
        '
        'btnFlashen
        '
        Me.btnFlashen.Location = New System.Drawing.Point(498, 19)
        Me.btnFlashen.Name = "btnFlashen"
        Me.btnFlashen.Size = New System.Drawing.Size(52, 24)
        Me.btnFlashen.TabIndex = 59
        Me.btnFlashen.Text = "Flashen"
        Me.btnFlashen.UseVisualStyleBackColor = True
        '
        'AVRFlash
        '
        Me.AVRFlash.Location = New System.Drawing.Point(6, 48)
        Me.AVRFlash.Multiline = True
        Me.AVRFlash.Name = "AVRFlash"
        Me.AVRFlash.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.AVRFlash.Size = New System.Drawing.Size(486, 173)
        Me.AVRFlash.TabIndex = 60
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(498, 49)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(52, 24)
        Me.Button15.TabIndex = 61
        Me.Button15.Text = "Leeren"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'TimerAVRFlash
        '
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.AVRFlashFileName)
        Me.GroupBox2.Controls.Add(Me.btnFlashen)
        Me.GroupBox2.Controls.Add(Me.Button15)
        Me.GroupBox2.Controls.Add(Me.AVRFlash)
        Me.GroupBox2.Controls.Add(Me.ChangeAVRFlashFileName)
        Me.GroupBox2.Controls.Add(Me.TestButton)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 276)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(555, 224)
        Me.GroupBox2.TabIndex = 62
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "AVR Flasher"
        Me.GroupBox2.Visible = False
        '
        'DMXTimer
        '
        Me.DMXTimer.Enabled = True
        Me.DMXTimer.Interval = 10
        '
        'AboutButton
        '
        Me.AboutButton.Location = New System.Drawing.Point(441, 12)
        Me.AboutButton.Name = "AboutButton"
        Me.AboutButton.Size = New System.Drawing.Size(44, 23)
        Me.AboutButton.TabIndex = 64
        Me.AboutButton.Text = "About"
        Me.AboutButton.UseVisualStyleBackColor = True
        '
        'AvrFlasher
        '
        Me.AvrFlasher.AutoSize = True
        Me.AvrFlasher.Location = New System.Drawing.Point(482, 244)
        Me.AvrFlasher.Name = "AvrFlasher"
        Me.AvrFlasher.Size = New System.Drawing.Size(85, 17)
        Me.AvrFlasher.TabIndex = 66
        Me.AvrFlasher.Text = "AVR Flasher"
        Me.AvrFlasher.UseVisualStyleBackColor = True
        '
        'DE_Button
        '
        Me.DE_Button.Image = CType(resources.GetObject("DE_Button.Image"), System.Drawing.Image)
        Me.DE_Button.Location = New System.Drawing.Point(491, 25)
        Me.DE_Button.Name = "DE_Button"
        Me.DE_Button.Size = New System.Drawing.Size(36, 23)
        Me.DE_Button.TabIndex = 67
        Me.DE_Button.UseVisualStyleBackColor = True
        '
        'EN_Button
        '
        Me.EN_Button.Image = CType(resources.GetObject("EN_Button.Image"), System.Drawing.Image)
        Me.EN_Button.Location = New System.Drawing.Point(531, 25)
        Me.EN_Button.Name = "EN_Button"
        Me.EN_Button.Size = New System.Drawing.Size(34, 23)
        Me.EN_Button.TabIndex = 68
        Me.EN_Button.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(491, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(22, 13)
        Me.Label4.TabIndex = 69
        Me.Label4.Text = "DE"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(536, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(22, 13)
        Me.Label6.TabIndex = 70
        Me.Label6.Text = "EN"
        '
        'LoadFromDeviceBtn
        '
        Me.LoadFromDeviceBtn.Location = New System.Drawing.Point(128, 207)
        Me.LoadFromDeviceBtn.Name = "LoadFromDeviceBtn"
        Me.LoadFromDeviceBtn.Size = New System.Drawing.Size(107, 31)
        Me.LoadFromDeviceBtn.TabIndex = 71
        Me.LoadFromDeviceBtn.Text = "Von Gerät Laden"
        Me.ToolTip1.SetToolTip(Me.LoadFromDeviceBtn, "Lade die bisherige konfigarion vom Gerät herunter")
        Me.LoadFromDeviceBtn.UseVisualStyleBackColor = True
        '
        'FileSafeBtn
        '
        Me.FileSafeBtn.Location = New System.Drawing.Point(31, 207)
        Me.FileSafeBtn.Name = "FileSafeBtn"
        Me.FileSafeBtn.Size = New System.Drawing.Size(91, 31)
        Me.FileSafeBtn.TabIndex = 72
        Me.FileSafeBtn.Text = "Datei Speichern"
        Me.ToolTip1.SetToolTip(Me.FileSafeBtn, "Abspeichern der aktuell eingestellten Konfigurationsdatei")
        Me.FileSafeBtn.UseVisualStyleBackColor = True
        '
        'FileLoadBtn
        '
        Me.FileLoadBtn.Location = New System.Drawing.Point(31, 170)
        Me.FileLoadBtn.Name = "FileLoadBtn"
        Me.FileLoadBtn.Size = New System.Drawing.Size(91, 31)
        Me.FileLoadBtn.TabIndex = 73
        Me.FileLoadBtn.Text = "Datei Öffnen"
        Me.ToolTip1.SetToolTip(Me.FileLoadBtn, "Öffnen einer bereits bestehenden Konfigurationsdatei")
        Me.FileLoadBtn.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(577, 509)
        Me.Controls.Add(Me.FileLoadBtn)
        Me.Controls.Add(Me.FileSafeBtn)
        Me.Controls.Add(Me.LoadFromDeviceBtn)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.EN_Button)
        Me.Controls.Add(Me.DE_Button)
        Me.Controls.Add(Me.AvrFlasher)
        Me.Controls.Add(Me.AboutButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Kanalfader)
        Me.Controls.Add(Me.SegmentLength)
        Me.Controls.Add(Me.Farben)
        Me.Controls.Add(Me.StartAdresse)
        Me.Controls.Add(Me.DisconnectButton)
        Me.Controls.Add(Me.ConnectButton)
        Me.Controls.Add(Me.PortsRefresh)
        Me.Controls.Add(Me.ComPorts)
        Me.Controls.Add(Me.grpRefresh)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Config_button)
        Me.Name = "Form1"
        Me.Text = "Pixel Converter Config Tool V1.0"
        Me.grpRefresh.ResumeLayout(False)
        Me.grpRefresh.PerformLayout()
        CType(Me.StartAdresse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Farben, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SegmentLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Kanalfader.ResumeLayout(False)
        Me.Kanalfader.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Config_button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TestButton As System.Windows.Forms.Button
    Friend WithEvents Refresh_DMX As System.Windows.Forms.RadioButton
    Friend WithEvents grpRefresh As System.Windows.Forms.GroupBox
    Friend WithEvents Refresh_40Hz As System.Windows.Forms.RadioButton
    Friend WithEvents Refresh_20Hz As System.Windows.Forms.RadioButton
    Friend WithEvents Refresh_10Hz As System.Windows.Forms.RadioButton
    Friend WithEvents ComPorts As System.Windows.Forms.ComboBox
    Friend WithEvents PortsRefresh As System.Windows.Forms.Button
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Friend WithEvents DisconnectButton As System.Windows.Forms.Button
    Friend WithEvents StartAdresse As System.Windows.Forms.NumericUpDown
    Friend WithEvents Farben As System.Windows.Forms.NumericUpDown
    Friend WithEvents SegmentLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents Refresh_5Hz As System.Windows.Forms.RadioButton
    Friend WithEvents Label40Hz As System.Windows.Forms.Label
    Friend WithEvents Label5Hz As System.Windows.Forms.Label
    Friend WithEvents Label10Hz As System.Windows.Forms.Label
    Friend WithEvents Label20Hz As System.Windows.Forms.Label
    Friend WithEvents LabelDmx As System.Windows.Forms.Label
    Friend WithEvents Kanal1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanalfader As System.Windows.Forms.GroupBox
    Friend WithEvents Kanal10 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanal9 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanal8 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanal7 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanal6 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanal5 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanal4 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanal3 As System.Windows.Forms.VScrollBar
    Friend WithEvents Kanal2 As System.Windows.Forms.VScrollBar
    Friend WithEvents AVRFlashFileName As System.Windows.Forms.TextBox
    Friend WithEvents ChangeAVRFlashFileName As System.Windows.Forms.Button
    Friend WithEvents btnFlashen As System.Windows.Forms.Button
    Friend WithEvents AVRFlash As System.Windows.Forms.TextBox
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents TimerAVRFlash As System.Windows.Forms.Timer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DMXTimer As System.Windows.Forms.Timer
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FaderAdressMax As System.Windows.Forms.Label
    Friend WithEvents FaderAdressMin As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents AboutButton As Button
    Friend WithEvents AvrFlasher As CheckBox
    Friend WithEvents DE_Button As Button
    Friend WithEvents EN_Button As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents LoadFromDeviceBtn As Button
    Friend WithEvents FileSafeBtn As Button
    Friend WithEvents FileLoadBtn As Button
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
End Class
