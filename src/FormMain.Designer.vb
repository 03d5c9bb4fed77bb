<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
  Inherits System.Windows.Forms.Form

  'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

  'Windows フォーム デザイナーで必要です。
  Private components As System.ComponentModel.IContainer

  'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
  'Windows フォーム デザイナーを使用して変更できます。  
  'コード エディターを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.ComboBoxOutputDeviceJumper = New System.Windows.Forms.ComboBox()
    Me.CheckBoxCrossSoundDevice = New System.Windows.Forms.CheckBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.ComboBoxInputDevice = New System.Windows.Forms.ComboBox()
    Me.ComboBoxOutputDevice = New System.Windows.Forms.ComboBox()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.GroupBox6 = New System.Windows.Forms.GroupBox()
    Me.TextBoxToneSet5 = New System.Windows.Forms.TextBox()
    Me.TextBoxToneSet4 = New System.Windows.Forms.TextBox()
    Me.RadioButtonToneSet5 = New System.Windows.Forms.RadioButton()
    Me.RadioButtonToneSet4 = New System.Windows.Forms.RadioButton()
    Me.RadioButtonToneSetMain = New System.Windows.Forms.RadioButton()
    Me.TextBoxToneSet3 = New System.Windows.Forms.TextBox()
    Me.TextBoxToneSet2 = New System.Windows.Forms.TextBox()
    Me.TextBoxToneSet1 = New System.Windows.Forms.TextBox()
    Me.RadioButtonToneSet3 = New System.Windows.Forms.RadioButton()
    Me.RadioButtonToneSet2 = New System.Windows.Forms.RadioButton()
    Me.RadioButtonToneSet1 = New System.Windows.Forms.RadioButton()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.TrackBarToneGain = New System.Windows.Forms.TrackBar()
    Me.GroupBox4 = New System.Windows.Forms.GroupBox()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.RadioButtonKeyingSerial = New System.Windows.Forms.RadioButton()
    Me.RadioButtonKeyingButton = New System.Windows.Forms.RadioButton()
    Me.ButtonKey = New System.Windows.Forms.Button()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.NumericUpDownKeyFrequency = New System.Windows.Forms.NumericUpDown()
    Me.ComboBoxKeyToneType = New System.Windows.Forms.ComboBox()
    Me.RadioButtonKeyOff = New System.Windows.Forms.RadioButton()
    Me.RadioButtonKeyOn = New System.Windows.Forms.RadioButton()
    Me.SerialPortKey = New System.IO.Ports.SerialPort(Me.components)
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.CheckBoxKeyComPort2 = New System.Windows.Forms.CheckBox()
    Me.ComboBoxKeyComPort2 = New System.Windows.Forms.ComboBox()
    Me.RadioButtonComDsr = New System.Windows.Forms.RadioButton()
    Me.RadioButtonComCts = New System.Windows.Forms.RadioButton()
    Me.ComboBoxKeyComPort = New System.Windows.Forms.ComboBox()
    Me.TimerKeyingComPort = New System.Windows.Forms.Timer(Me.components)
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
    Me.EndXToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.OnlineManualMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Ton2OscillatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.TimerFileSaved = New System.Windows.Forms.Timer(Me.components)
    Me.GroupBox5 = New System.Windows.Forms.GroupBox()
    Me.ButtonOpenRecordedList = New System.Windows.Forms.Button()
    Me.GroupBox7 = New System.Windows.Forms.GroupBox()
    Me.RadioButtonSoundLoopbackMono = New System.Windows.Forms.RadioButton()
    Me.RadioButtonSoundLoopbackStereo = New System.Windows.Forms.RadioButton()
    Me.CheckBoxSoundLoopback = New System.Windows.Forms.CheckBox()
    Me.ButtonSoundStop = New System.Windows.Forms.Button()
    Me.ButtonSoundPlay = New System.Windows.Forms.Button()
    Me.ButtonSoundRecord = New System.Windows.Forms.Button()
    Me.TimerSoundPlayBack = New System.Windows.Forms.Timer(Me.components)
    Me.SerialPortKey2 = New System.IO.Ports.SerialPort(Me.components)
    Me.ButtonGoDitDahChat = New System.Windows.Forms.Button()
    Me.GroupBox1.SuspendLayout
    Me.GroupBox2.SuspendLayout
    Me.GroupBox6.SuspendLayout
    CType(Me.TrackBarToneGain,System.ComponentModel.ISupportInitialize).BeginInit
    Me.GroupBox4.SuspendLayout
    CType(Me.NumericUpDownKeyFrequency,System.ComponentModel.ISupportInitialize).BeginInit
    Me.GroupBox3.SuspendLayout
    Me.MenuStrip1.SuspendLayout
    Me.GroupBox5.SuspendLayout
    Me.GroupBox7.SuspendLayout
    Me.SuspendLayout
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.Label5)
    Me.GroupBox1.Controls.Add(Me.ComboBoxOutputDeviceJumper)
    Me.GroupBox1.Controls.Add(Me.CheckBoxCrossSoundDevice)
    Me.GroupBox1.Controls.Add(Me.Label2)
    Me.GroupBox1.Controls.Add(Me.Label1)
    Me.GroupBox1.Controls.Add(Me.ComboBoxInputDevice)
    Me.GroupBox1.Controls.Add(Me.ComboBoxOutputDevice)
    Me.GroupBox1.Location = New System.Drawing.Point(13, 37)
    Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.GroupBox1.Size = New System.Drawing.Size(343, 182)
    Me.GroupBox1.TabIndex = 0
    Me.GroupBox1.TabStop = false
    Me.GroupBox1.Text = "Sound Device"
    '
    'Label5
    '
    Me.Label5.AutoSize = true
    Me.Label5.Location = New System.Drawing.Point(8, 121)
    Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(108, 13)
    Me.Label5.TabIndex = 6
    Me.Label5.Text = "Monitor Output"
    '
    'ComboBoxOutputDeviceJumper
    '
    Me.ComboBoxOutputDeviceJumper.Enabled = false
    Me.ComboBoxOutputDeviceJumper.FormattingEnabled = true
    Me.ComboBoxOutputDeviceJumper.Location = New System.Drawing.Point(24, 140)
    Me.ComboBoxOutputDeviceJumper.Name = "ComboBoxOutputDeviceJumper"
    Me.ComboBoxOutputDeviceJumper.Size = New System.Drawing.Size(297, 21)
    Me.ComboBoxOutputDeviceJumper.TabIndex = 5
    '
    'CheckBoxCrossSoundDevice
    '
    Me.CheckBoxCrossSoundDevice.AutoSize = true
    Me.CheckBoxCrossSoundDevice.Location = New System.Drawing.Point(101, 0)
    Me.CheckBoxCrossSoundDevice.Name = "CheckBoxCrossSoundDevice"
    Me.CheckBoxCrossSoundDevice.Size = New System.Drawing.Size(244, 17)
    Me.CheckBoxCrossSoundDevice.TabIndex = 4
    Me.CheckBoxCrossSoundDevice.Text = "Tone Monitor(Input => M.Output)"
    Me.CheckBoxCrossSoundDevice.UseVisualStyleBackColor = true
    '
    'Label2
    '
    Me.Label2.AutoSize = true
    Me.Label2.Location = New System.Drawing.Point(8, 73)
    Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(126, 13)
    Me.Label2.TabIndex = 3
    Me.Label2.Text = "Input(Microphone)"
    '
    'Label1
    '
    Me.Label1.AutoSize = true
    Me.Label1.Location = New System.Drawing.Point(8, 25)
    Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(114, 13)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "Output(Speaker)"
    '
    'ComboBoxInputDevice
    '
    Me.ComboBoxInputDevice.FormattingEnabled = true
    Me.ComboBoxInputDevice.Location = New System.Drawing.Point(24, 90)
    Me.ComboBoxInputDevice.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.ComboBoxInputDevice.Name = "ComboBoxInputDevice"
    Me.ComboBoxInputDevice.Size = New System.Drawing.Size(297, 21)
    Me.ComboBoxInputDevice.TabIndex = 1
    '
    'ComboBoxOutputDevice
    '
    Me.ComboBoxOutputDevice.FormattingEnabled = true
    Me.ComboBoxOutputDevice.Location = New System.Drawing.Point(24, 41)
    Me.ComboBoxOutputDevice.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.ComboBoxOutputDevice.Name = "ComboBoxOutputDevice"
    Me.ComboBoxOutputDevice.Size = New System.Drawing.Size(297, 21)
    Me.ComboBoxOutputDevice.TabIndex = 0
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.GroupBox6)
    Me.GroupBox2.Controls.Add(Me.Label7)
    Me.GroupBox2.Controls.Add(Me.Label6)
    Me.GroupBox2.Controls.Add(Me.TrackBarToneGain)
    Me.GroupBox2.Controls.Add(Me.GroupBox4)
    Me.GroupBox2.Controls.Add(Me.ButtonKey)
    Me.GroupBox2.Controls.Add(Me.Label4)
    Me.GroupBox2.Controls.Add(Me.Label3)
    Me.GroupBox2.Controls.Add(Me.NumericUpDownKeyFrequency)
    Me.GroupBox2.Controls.Add(Me.ComboBoxKeyToneType)
    Me.GroupBox2.Controls.Add(Me.RadioButtonKeyOff)
    Me.GroupBox2.Controls.Add(Me.RadioButtonKeyOn)
    Me.GroupBox2.Location = New System.Drawing.Point(22, 220)
    Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.GroupBox2.Size = New System.Drawing.Size(715, 214)
    Me.GroupBox2.TabIndex = 1
    Me.GroupBox2.TabStop = false
    Me.GroupBox2.Text = "Keying"
    '
    'GroupBox6
    '
    Me.GroupBox6.Controls.Add(Me.TextBoxToneSet5)
    Me.GroupBox6.Controls.Add(Me.TextBoxToneSet4)
    Me.GroupBox6.Controls.Add(Me.RadioButtonToneSet5)
    Me.GroupBox6.Controls.Add(Me.RadioButtonToneSet4)
    Me.GroupBox6.Controls.Add(Me.RadioButtonToneSetMain)
    Me.GroupBox6.Controls.Add(Me.TextBoxToneSet3)
    Me.GroupBox6.Controls.Add(Me.TextBoxToneSet2)
    Me.GroupBox6.Controls.Add(Me.TextBoxToneSet1)
    Me.GroupBox6.Controls.Add(Me.RadioButtonToneSet3)
    Me.GroupBox6.Controls.Add(Me.RadioButtonToneSet2)
    Me.GroupBox6.Controls.Add(Me.RadioButtonToneSet1)
    Me.GroupBox6.Location = New System.Drawing.Point(204, 18)
    Me.GroupBox6.Name = "GroupBox6"
    Me.GroupBox6.Size = New System.Drawing.Size(149, 190)
    Me.GroupBox6.TabIndex = 11
    Me.GroupBox6.TabStop = false
    Me.GroupBox6.Text = "Tone Set Memory"
    '
    'TextBoxToneSet5
    '
    Me.TextBoxToneSet5.Location = New System.Drawing.Point(43, 161)
    Me.TextBoxToneSet5.Name = "TextBoxToneSet5"
    Me.TextBoxToneSet5.Size = New System.Drawing.Size(100, 20)
    Me.TextBoxToneSet5.TabIndex = 10
    '
    'TextBoxToneSet4
    '
    Me.TextBoxToneSet4.Location = New System.Drawing.Point(43, 133)
    Me.TextBoxToneSet4.Name = "TextBoxToneSet4"
    Me.TextBoxToneSet4.Size = New System.Drawing.Size(100, 20)
    Me.TextBoxToneSet4.TabIndex = 9
    '
    'RadioButtonToneSet5
    '
    Me.RadioButtonToneSet5.AutoSize = true
    Me.RadioButtonToneSet5.Location = New System.Drawing.Point(4, 162)
    Me.RadioButtonToneSet5.Name = "RadioButtonToneSet5"
    Me.RadioButtonToneSet5.Size = New System.Drawing.Size(43, 17)
    Me.RadioButtonToneSet5.TabIndex = 8
    Me.RadioButtonToneSet5.Text = "[5]"
    Me.RadioButtonToneSet5.UseVisualStyleBackColor = true
    '
    'RadioButtonToneSet4
    '
    Me.RadioButtonToneSet4.AutoSize = true
    Me.RadioButtonToneSet4.Location = New System.Drawing.Point(4, 133)
    Me.RadioButtonToneSet4.Name = "RadioButtonToneSet4"
    Me.RadioButtonToneSet4.Size = New System.Drawing.Size(43, 17)
    Me.RadioButtonToneSet4.TabIndex = 7
    Me.RadioButtonToneSet4.Text = "[4]"
    Me.RadioButtonToneSet4.UseVisualStyleBackColor = true
    '
    'RadioButtonToneSetMain
    '
    Me.RadioButtonToneSetMain.AutoSize = true
    Me.RadioButtonToneSetMain.Checked = true
    Me.RadioButtonToneSetMain.Location = New System.Drawing.Point(4, 25)
    Me.RadioButtonToneSetMain.Name = "RadioButtonToneSetMain"
    Me.RadioButtonToneSetMain.Size = New System.Drawing.Size(55, 17)
    Me.RadioButtonToneSetMain.TabIndex = 6
    Me.RadioButtonToneSetMain.TabStop = true
    Me.RadioButtonToneSetMain.Text = "Main"
    Me.RadioButtonToneSetMain.UseVisualStyleBackColor = true
    '
    'TextBoxToneSet3
    '
    Me.TextBoxToneSet3.Location = New System.Drawing.Point(43, 105)
    Me.TextBoxToneSet3.Name = "TextBoxToneSet3"
    Me.TextBoxToneSet3.Size = New System.Drawing.Size(100, 20)
    Me.TextBoxToneSet3.TabIndex = 5
    '
    'TextBoxToneSet2
    '
    Me.TextBoxToneSet2.Location = New System.Drawing.Point(43, 77)
    Me.TextBoxToneSet2.Name = "TextBoxToneSet2"
    Me.TextBoxToneSet2.Size = New System.Drawing.Size(99, 20)
    Me.TextBoxToneSet2.TabIndex = 4
    '
    'TextBoxToneSet1
    '
    Me.TextBoxToneSet1.Location = New System.Drawing.Point(43, 49)
    Me.TextBoxToneSet1.Name = "TextBoxToneSet1"
    Me.TextBoxToneSet1.Size = New System.Drawing.Size(100, 20)
    Me.TextBoxToneSet1.TabIndex = 3
    '
    'RadioButtonToneSet3
    '
    Me.RadioButtonToneSet3.AutoSize = true
    Me.RadioButtonToneSet3.Location = New System.Drawing.Point(4, 106)
    Me.RadioButtonToneSet3.Name = "RadioButtonToneSet3"
    Me.RadioButtonToneSet3.Size = New System.Drawing.Size(43, 17)
    Me.RadioButtonToneSet3.TabIndex = 2
    Me.RadioButtonToneSet3.Text = "[3]"
    Me.RadioButtonToneSet3.UseVisualStyleBackColor = true
    '
    'RadioButtonToneSet2
    '
    Me.RadioButtonToneSet2.AutoSize = true
    Me.RadioButtonToneSet2.Location = New System.Drawing.Point(4, 77)
    Me.RadioButtonToneSet2.Name = "RadioButtonToneSet2"
    Me.RadioButtonToneSet2.Size = New System.Drawing.Size(43, 17)
    Me.RadioButtonToneSet2.TabIndex = 1
    Me.RadioButtonToneSet2.Text = "[2]"
    Me.RadioButtonToneSet2.UseVisualStyleBackColor = true
    '
    'RadioButtonToneSet1
    '
    Me.RadioButtonToneSet1.AutoSize = true
    Me.RadioButtonToneSet1.Location = New System.Drawing.Point(4, 50)
    Me.RadioButtonToneSet1.Name = "RadioButtonToneSet1"
    Me.RadioButtonToneSet1.Size = New System.Drawing.Size(43, 17)
    Me.RadioButtonToneSet1.TabIndex = 0
    Me.RadioButtonToneSet1.Text = "[1]"
    Me.RadioButtonToneSet1.UseVisualStyleBackColor = true
    '
    'Label7
    '
    Me.Label7.AutoSize = true
    Me.Label7.Location = New System.Drawing.Point(104, 121)
    Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(23, 13)
    Me.Label7.TabIndex = 10
    Me.Label7.Text = "Hz"
    '
    'Label6
    '
    Me.Label6.AutoSize = true
    Me.Label6.Location = New System.Drawing.Point(27, 145)
    Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(74, 13)
    Me.Label6.TabIndex = 9
    Me.Label6.Text = "Tone Gain"
    '
    'TrackBarToneGain
    '
    Me.TrackBarToneGain.BackColor = System.Drawing.SystemColors.WindowFrame
    Me.TrackBarToneGain.LargeChange = 1
    Me.TrackBarToneGain.Location = New System.Drawing.Point(27, 164)
    Me.TrackBarToneGain.Name = "TrackBarToneGain"
    Me.TrackBarToneGain.Size = New System.Drawing.Size(121, 45)
    Me.TrackBarToneGain.TabIndex = 8
    Me.TrackBarToneGain.Value = 5
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.Button1)
    Me.GroupBox4.Controls.Add(Me.RadioButtonKeyingSerial)
    Me.GroupBox4.Controls.Add(Me.RadioButtonKeyingButton)
    Me.GroupBox4.Location = New System.Drawing.Point(374, 19)
    Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.GroupBox4.Size = New System.Drawing.Size(321, 54)
    Me.GroupBox4.TabIndex = 7
    Me.GroupBox4.TabStop = false
    Me.GroupBox4.Text = "Keying Control"
    '
    'Button1
    '
    Me.Button1.Location = New System.Drawing.Point(189, -6)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(75, 23)
    Me.Button1.TabIndex = 2
    Me.Button1.Text = "Button1"
    Me.Button1.UseVisualStyleBackColor = true
    Me.Button1.Visible = false
    '
    'RadioButtonKeyingSerial
    '
    Me.RadioButtonKeyingSerial.AutoSize = true
    Me.RadioButtonKeyingSerial.Location = New System.Drawing.Point(189, 23)
    Me.RadioButtonKeyingSerial.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.RadioButtonKeyingSerial.Name = "RadioButtonKeyingSerial"
    Me.RadioButtonKeyingSerial.Size = New System.Drawing.Size(63, 17)
    Me.RadioButtonKeyingSerial.TabIndex = 1
    Me.RadioButtonKeyingSerial.Text = "Serial"
    Me.RadioButtonKeyingSerial.UseVisualStyleBackColor = true
    '
    'RadioButtonKeyingButton
    '
    Me.RadioButtonKeyingButton.AutoSize = true
    Me.RadioButtonKeyingButton.Checked = true
    Me.RadioButtonKeyingButton.Location = New System.Drawing.Point(67, 24)
    Me.RadioButtonKeyingButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.RadioButtonKeyingButton.Name = "RadioButtonKeyingButton"
    Me.RadioButtonKeyingButton.Size = New System.Drawing.Size(70, 17)
    Me.RadioButtonKeyingButton.TabIndex = 0
    Me.RadioButtonKeyingButton.TabStop = true
    Me.RadioButtonKeyingButton.Text = "Button"
    Me.RadioButtonKeyingButton.UseVisualStyleBackColor = true
    '
    'ButtonKey
    '
    Me.ButtonKey.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonKey.Enabled = false
    Me.ButtonKey.Font = New System.Drawing.Font("MS UI Gothic", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.ButtonKey.Location = New System.Drawing.Point(374, 86)
    Me.ButtonKey.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.ButtonKey.Name = "ButtonKey"
    Me.ButtonKey.Size = New System.Drawing.Size(321, 113)
    Me.ButtonKey.TabIndex = 6
    Me.ButtonKey.Text = "Key"
    Me.ButtonKey.UseVisualStyleBackColor = false
    '
    'Label4
    '
    Me.Label4.AutoSize = true
    Me.Label4.Location = New System.Drawing.Point(27, 95)
    Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(113, 13)
    Me.Label4.TabIndex = 5
    Me.Label4.Text = "Tone Frequency"
    '
    'Label3
    '
    Me.Label3.AutoSize = true
    Me.Label3.Location = New System.Drawing.Point(27, 48)
    Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(76, 13)
    Me.Label3.TabIndex = 4
    Me.Label3.Text = "Tone Type"
    '
    'NumericUpDownKeyFrequency
    '
    Me.NumericUpDownKeyFrequency.Increment = New Decimal(New Integer() {10, 0, 0, 0})
    Me.NumericUpDownKeyFrequency.Location = New System.Drawing.Point(28, 116)
    Me.NumericUpDownKeyFrequency.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.NumericUpDownKeyFrequency.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
    Me.NumericUpDownKeyFrequency.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
    Me.NumericUpDownKeyFrequency.Name = "NumericUpDownKeyFrequency"
    Me.NumericUpDownKeyFrequency.Size = New System.Drawing.Size(75, 20)
    Me.NumericUpDownKeyFrequency.TabIndex = 3
    Me.NumericUpDownKeyFrequency.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.NumericUpDownKeyFrequency.Value = New Decimal(New Integer() {500, 0, 0, 0})
    '
    'ComboBoxKeyToneType
    '
    Me.ComboBoxKeyToneType.FormattingEnabled = true
    Me.ComboBoxKeyToneType.Items.AddRange(New Object() {"Sin（正弦波）", "Square（矩形波）", "Triangle（三角波）", "SawTooth（鋸波）", "White（ホワイトノイズ）", "Pink（ピンクノイズ）", "Sweep（スウィープ正弦波）"})
    Me.ComboBoxKeyToneType.Location = New System.Drawing.Point(27, 64)
    Me.ComboBoxKeyToneType.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.ComboBoxKeyToneType.Name = "ComboBoxKeyToneType"
    Me.ComboBoxKeyToneType.Size = New System.Drawing.Size(170, 21)
    Me.ComboBoxKeyToneType.TabIndex = 2
    '
    'RadioButtonKeyOff
    '
    Me.RadioButtonKeyOff.AutoSize = true
    Me.RadioButtonKeyOff.Location = New System.Drawing.Point(92, 24)
    Me.RadioButtonKeyOff.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.RadioButtonKeyOff.Name = "RadioButtonKeyOff"
    Me.RadioButtonKeyOff.Size = New System.Drawing.Size(45, 17)
    Me.RadioButtonKeyOff.TabIndex = 1
    Me.RadioButtonKeyOff.TabStop = true
    Me.RadioButtonKeyOff.Text = "Off"
    Me.RadioButtonKeyOff.UseVisualStyleBackColor = true
    '
    'RadioButtonKeyOn
    '
    Me.RadioButtonKeyOn.AutoSize = true
    Me.RadioButtonKeyOn.Location = New System.Drawing.Point(27, 25)
    Me.RadioButtonKeyOn.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.RadioButtonKeyOn.Name = "RadioButtonKeyOn"
    Me.RadioButtonKeyOn.Size = New System.Drawing.Size(43, 17)
    Me.RadioButtonKeyOn.TabIndex = 0
    Me.RadioButtonKeyOn.TabStop = true
    Me.RadioButtonKeyOn.Text = "On"
    Me.RadioButtonKeyOn.UseVisualStyleBackColor = true
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.ButtonGoDitDahChat)
    Me.GroupBox3.Controls.Add(Me.CheckBoxKeyComPort2)
    Me.GroupBox3.Controls.Add(Me.ComboBoxKeyComPort2)
    Me.GroupBox3.Controls.Add(Me.RadioButtonComDsr)
    Me.GroupBox3.Controls.Add(Me.RadioButtonComCts)
    Me.GroupBox3.Controls.Add(Me.ComboBoxKeyComPort)
    Me.GroupBox3.Location = New System.Drawing.Point(364, 37)
    Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.GroupBox3.Size = New System.Drawing.Size(373, 87)
    Me.GroupBox3.TabIndex = 8
    Me.GroupBox3.TabStop = false
    Me.GroupBox3.Text = "Com Port"
    '
    'CheckBoxKeyComPort2
    '
    Me.CheckBoxKeyComPort2.AutoSize = true
    Me.CheckBoxKeyComPort2.Location = New System.Drawing.Point(128, 56)
    Me.CheckBoxKeyComPort2.Name = "CheckBoxKeyComPort2"
    Me.CheckBoxKeyComPort2.Size = New System.Drawing.Size(176, 17)
    Me.CheckBoxKeyComPort2.TabIndex = 4
    Me.CheckBoxKeyComPort2.Text = "Enable DitDahChat Use"
    Me.CheckBoxKeyComPort2.UseVisualStyleBackColor = true
    '
    'ComboBoxKeyComPort2
    '
    Me.ComboBoxKeyComPort2.Enabled = false
    Me.ComboBoxKeyComPort2.FormattingEnabled = true
    Me.ComboBoxKeyComPort2.Location = New System.Drawing.Point(8, 53)
    Me.ComboBoxKeyComPort2.Name = "ComboBoxKeyComPort2"
    Me.ComboBoxKeyComPort2.Size = New System.Drawing.Size(116, 21)
    Me.ComboBoxKeyComPort2.TabIndex = 3
    '
    'RadioButtonComDsr
    '
    Me.RadioButtonComDsr.AutoSize = true
    Me.RadioButtonComDsr.Location = New System.Drawing.Point(254, 20)
    Me.RadioButtonComDsr.Name = "RadioButtonComDsr"
    Me.RadioButtonComDsr.Size = New System.Drawing.Size(52, 17)
    Me.RadioButtonComDsr.TabIndex = 2
    Me.RadioButtonComDsr.TabStop = true
    Me.RadioButtonComDsr.Text = "DSR"
    Me.RadioButtonComDsr.UseVisualStyleBackColor = true
    '
    'RadioButtonComCts
    '
    Me.RadioButtonComCts.AutoSize = true
    Me.RadioButtonComCts.Checked = true
    Me.RadioButtonComCts.Location = New System.Drawing.Point(167, 21)
    Me.RadioButtonComCts.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.RadioButtonComCts.Name = "RadioButtonComCts"
    Me.RadioButtonComCts.Size = New System.Drawing.Size(53, 17)
    Me.RadioButtonComCts.TabIndex = 1
    Me.RadioButtonComCts.TabStop = true
    Me.RadioButtonComCts.Text = "CTS"
    Me.RadioButtonComCts.UseVisualStyleBackColor = true
    '
    'ComboBoxKeyComPort
    '
    Me.ComboBoxKeyComPort.FormattingEnabled = true
    Me.ComboBoxKeyComPort.Location = New System.Drawing.Point(9, 20)
    Me.ComboBoxKeyComPort.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.ComboBoxKeyComPort.Name = "ComboBoxKeyComPort"
    Me.ComboBoxKeyComPort.Size = New System.Drawing.Size(116, 21)
    Me.ComboBoxKeyComPort.TabIndex = 0
    '
    'TimerKeyingComPort
    '
    Me.TimerKeyingComPort.Interval = 3
    '
    'MenuStrip1
    '
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EndXToolStripMenuItem, Me.HelpHToolStripMenuItem})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Size = New System.Drawing.Size(747, 24)
    Me.MenuStrip1.TabIndex = 9
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'EndXToolStripMenuItem
    '
    Me.EndXToolStripMenuItem.Name = "EndXToolStripMenuItem"
    Me.EndXToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
    Me.EndXToolStripMenuItem.Text = "End(&X)"
    '
    'HelpHToolStripMenuItem
    '
    Me.HelpHToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OnlineManualMToolStripMenuItem, Me.Ton2OscillatorToolStripMenuItem})
    Me.HelpHToolStripMenuItem.Name = "HelpHToolStripMenuItem"
    Me.HelpHToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
    Me.HelpHToolStripMenuItem.Text = "Help(&H)"
    '
    'OnlineManualMToolStripMenuItem
    '
    Me.OnlineManualMToolStripMenuItem.Name = "OnlineManualMToolStripMenuItem"
    Me.OnlineManualMToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
    Me.OnlineManualMToolStripMenuItem.Text = "Online Manual(&M)"
    '
    'Ton2OscillatorToolStripMenuItem
    '
    Me.Ton2OscillatorToolStripMenuItem.Name = "Ton2OscillatorToolStripMenuItem"
    Me.Ton2OscillatorToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
    Me.Ton2OscillatorToolStripMenuItem.Text = "About Ton2 Oscillator(&A)"
    '
    'TimerFileSaved
    '
    Me.TimerFileSaved.Interval = 200
    '
    'GroupBox5
    '
    Me.GroupBox5.Controls.Add(Me.ButtonOpenRecordedList)
    Me.GroupBox5.Controls.Add(Me.GroupBox7)
    Me.GroupBox5.Controls.Add(Me.ButtonSoundStop)
    Me.GroupBox5.Controls.Add(Me.ButtonSoundPlay)
    Me.GroupBox5.Controls.Add(Me.ButtonSoundRecord)
    Me.GroupBox5.Location = New System.Drawing.Point(365, 130)
    Me.GroupBox5.Name = "GroupBox5"
    Me.GroupBox5.Size = New System.Drawing.Size(372, 89)
    Me.GroupBox5.TabIndex = 13
    Me.GroupBox5.TabStop = false
    Me.GroupBox5.Text = "Sound Recording"
    '
    'ButtonOpenRecordedList
    '
    Me.ButtonOpenRecordedList.Location = New System.Drawing.Point(122, -1)
    Me.ButtonOpenRecordedList.Name = "ButtonOpenRecordedList"
    Me.ButtonOpenRecordedList.Size = New System.Drawing.Size(82, 23)
    Me.ButtonOpenRecordedList.TabIndex = 20
    Me.ButtonOpenRecordedList.Text = "List"
    Me.ButtonOpenRecordedList.UseVisualStyleBackColor = true
    '
    'GroupBox7
    '
    Me.GroupBox7.Controls.Add(Me.RadioButtonSoundLoopbackMono)
    Me.GroupBox7.Controls.Add(Me.RadioButtonSoundLoopbackStereo)
    Me.GroupBox7.Controls.Add(Me.CheckBoxSoundLoopback)
    Me.GroupBox7.Location = New System.Drawing.Point(237, 13)
    Me.GroupBox7.Name = "GroupBox7"
    Me.GroupBox7.Size = New System.Drawing.Size(113, 66)
    Me.GroupBox7.TabIndex = 19
    Me.GroupBox7.TabStop = false
    '
    'RadioButtonSoundLoopbackMono
    '
    Me.RadioButtonSoundLoopbackMono.AutoSize = true
    Me.RadioButtonSoundLoopbackMono.Checked = true
    Me.RadioButtonSoundLoopbackMono.Location = New System.Drawing.Point(23, 38)
    Me.RadioButtonSoundLoopbackMono.Name = "RadioButtonSoundLoopbackMono"
    Me.RadioButtonSoundLoopbackMono.Size = New System.Drawing.Size(60, 17)
    Me.RadioButtonSoundLoopbackMono.TabIndex = 19
    Me.RadioButtonSoundLoopbackMono.TabStop = true
    Me.RadioButtonSoundLoopbackMono.Text = "Mono"
    Me.RadioButtonSoundLoopbackMono.UseVisualStyleBackColor = true
    '
    'RadioButtonSoundLoopbackStereo
    '
    Me.RadioButtonSoundLoopbackStereo.AutoSize = true
    Me.RadioButtonSoundLoopbackStereo.Location = New System.Drawing.Point(23, 19)
    Me.RadioButtonSoundLoopbackStereo.Name = "RadioButtonSoundLoopbackStereo"
    Me.RadioButtonSoundLoopbackStereo.Size = New System.Drawing.Size(70, 17)
    Me.RadioButtonSoundLoopbackStereo.TabIndex = 18
    Me.RadioButtonSoundLoopbackStereo.Text = "Stereo"
    Me.RadioButtonSoundLoopbackStereo.UseVisualStyleBackColor = true
    '
    'CheckBoxSoundLoopback
    '
    Me.CheckBoxSoundLoopback.AutoSize = true
    Me.CheckBoxSoundLoopback.Location = New System.Drawing.Point(6, 1)
    Me.CheckBoxSoundLoopback.Name = "CheckBoxSoundLoopback"
    Me.CheckBoxSoundLoopback.Size = New System.Drawing.Size(86, 17)
    Me.CheckBoxSoundLoopback.TabIndex = 17
    Me.CheckBoxSoundLoopback.Text = "Loopback"
    Me.CheckBoxSoundLoopback.UseVisualStyleBackColor = true
    '
    'ButtonSoundStop
    '
    Me.ButtonSoundStop.Enabled = false
    Me.ButtonSoundStop.Location = New System.Drawing.Point(21, 56)
    Me.ButtonSoundStop.Name = "ButtonSoundStop"
    Me.ButtonSoundStop.Size = New System.Drawing.Size(183, 25)
    Me.ButtonSoundStop.TabIndex = 15
    Me.ButtonSoundStop.Text = "Stop"
    Me.ButtonSoundStop.UseVisualStyleBackColor = true
    '
    'ButtonSoundPlay
    '
    Me.ButtonSoundPlay.Enabled = false
    Me.ButtonSoundPlay.Location = New System.Drawing.Point(122, 26)
    Me.ButtonSoundPlay.Name = "ButtonSoundPlay"
    Me.ButtonSoundPlay.Size = New System.Drawing.Size(82, 26)
    Me.ButtonSoundPlay.TabIndex = 14
    Me.ButtonSoundPlay.Text = "Play"
    Me.ButtonSoundPlay.UseVisualStyleBackColor = true
    '
    'ButtonSoundRecord
    '
    Me.ButtonSoundRecord.Location = New System.Drawing.Point(21, 26)
    Me.ButtonSoundRecord.Name = "ButtonSoundRecord"
    Me.ButtonSoundRecord.Size = New System.Drawing.Size(77, 26)
    Me.ButtonSoundRecord.TabIndex = 13
    Me.ButtonSoundRecord.Text = "Rec"
    Me.ButtonSoundRecord.UseVisualStyleBackColor = true
    '
    'TimerSoundPlayBack
    '
    '
    'ButtonGoDitDahChat
    '
    Me.ButtonGoDitDahChat.Location = New System.Drawing.Point(299, 52)
    Me.ButtonGoDitDahChat.Name = "ButtonGoDitDahChat"
    Me.ButtonGoDitDahChat.Size = New System.Drawing.Size(66, 23)
    Me.ButtonGoDitDahChat.TabIndex = 5
    Me.ButtonGoDitDahChat.Text = "Go Site"
    Me.ButtonGoDitDahChat.UseVisualStyleBackColor = true
    '
    'FormMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(747, 442)
    Me.Controls.Add(Me.GroupBox5)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.MenuStrip1)
    Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
    Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
    Me.MainMenuStrip = Me.MenuStrip1
    Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.MaximizeBox = false
    Me.Name = "FormMain"
    Me.Text = "Ton2 Oscillator"
    Me.GroupBox1.ResumeLayout(false)
    Me.GroupBox1.PerformLayout
    Me.GroupBox2.ResumeLayout(false)
    Me.GroupBox2.PerformLayout
    Me.GroupBox6.ResumeLayout(false)
    Me.GroupBox6.PerformLayout
    CType(Me.TrackBarToneGain,System.ComponentModel.ISupportInitialize).EndInit
    Me.GroupBox4.ResumeLayout(false)
    Me.GroupBox4.PerformLayout
    CType(Me.NumericUpDownKeyFrequency,System.ComponentModel.ISupportInitialize).EndInit
    Me.GroupBox3.ResumeLayout(false)
    Me.GroupBox3.PerformLayout
    Me.MenuStrip1.ResumeLayout(false)
    Me.MenuStrip1.PerformLayout
    Me.GroupBox5.ResumeLayout(false)
    Me.GroupBox7.ResumeLayout(false)
    Me.GroupBox7.PerformLayout
    Me.ResumeLayout(false)
    Me.PerformLayout

End Sub

  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents ComboBoxInputDevice As System.Windows.Forms.ComboBox
  Friend WithEvents ComboBoxOutputDevice As System.Windows.Forms.ComboBox
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents ButtonKey As System.Windows.Forms.Button
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents NumericUpDownKeyFrequency As System.Windows.Forms.NumericUpDown
  Friend WithEvents ComboBoxKeyToneType As System.Windows.Forms.ComboBox
  Friend WithEvents RadioButtonKeyOff As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButtonKeyOn As System.Windows.Forms.RadioButton
  Friend WithEvents SerialPortKey As System.IO.Ports.SerialPort
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents ComboBoxKeyComPort As System.Windows.Forms.ComboBox
  Friend WithEvents RadioButtonComCts As System.Windows.Forms.RadioButton
  Friend WithEvents TimerKeyingComPort As System.Windows.Forms.Timer
  Friend WithEvents CheckBoxCrossSoundDevice As System.Windows.Forms.CheckBox
  Friend WithEvents ComboBoxOutputDeviceJumper As System.Windows.Forms.ComboBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents TrackBarToneGain As System.Windows.Forms.TrackBar
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents RadioButtonComDsr As System.Windows.Forms.RadioButton
  Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
  Friend WithEvents RadioButtonKeyingSerial As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButtonKeyingButton As System.Windows.Forms.RadioButton
  Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
  Friend WithEvents EndXToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents HelpHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents OnlineManualMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents Ton2OscillatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TimerFileSaved As System.Windows.Forms.Timer
  Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
  Friend WithEvents ButtonSoundRecord As System.Windows.Forms.Button
  Friend WithEvents ButtonSoundPlay As System.Windows.Forms.Button
  Friend WithEvents ButtonSoundStop As System.Windows.Forms.Button
  Friend WithEvents TimerSoundPlayBack As System.Windows.Forms.Timer
  Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
  Friend WithEvents TextBoxToneSet3 As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxToneSet2 As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxToneSet1 As System.Windows.Forms.TextBox
  Friend WithEvents RadioButtonToneSet3 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButtonToneSet2 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButtonToneSet1 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButtonToneSetMain As System.Windows.Forms.RadioButton
  Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
  Friend WithEvents RadioButtonSoundLoopbackMono As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButtonSoundLoopbackStereo As System.Windows.Forms.RadioButton
  Friend WithEvents CheckBoxSoundLoopback As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBoxKeyComPort2 As System.Windows.Forms.CheckBox
  Friend WithEvents ComboBoxKeyComPort2 As System.Windows.Forms.ComboBox
  Friend WithEvents SerialPortKey2 As System.IO.Ports.SerialPort
  Friend WithEvents ButtonOpenRecordedList As System.Windows.Forms.Button
  Friend WithEvents TextBoxToneSet5 As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxToneSet4 As System.Windows.Forms.TextBox
  Friend WithEvents RadioButtonToneSet5 As System.Windows.Forms.RadioButton
  Friend WithEvents RadioButtonToneSet4 As System.Windows.Forms.RadioButton
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents ButtonGoDitDahChat As System.Windows.Forms.Button
End Class
