Imports System.Reflection
Imports Ton2Oscillator11000

''' <summary>
''' Serial Key On and DitDahChat through FormMain, with the stand-in ports /dev/ttyUSB0 and
''' /dev/ttyUSB1 (stubs/serial-ports.sh) and the stand-in browser (stubs/chrome).
''' </summary>
Public Class SerialTests

  ''' <summary>The lines file of a stand-in port (stubs/serial.c).</summary>
  Private Function LinesFile(port As String) As String
    ' readlink -f follows the port's symbolic link to the terminal it points at, so the lines file
    ' is named after that terminal.
    Dim readlink = Process.Start(New ProcessStartInfo("readlink", "-f " & port) With {.RedirectStandardOutput = True, .UseShellExecute = False})
    Dim terminal = readlink.StandardOutput.ReadToEnd().Trim()
    readlink.WaitForExit()
    ' Drops the first five characters and turns slashes into dashes: a target of /dev/pts/3 gives
    ' pts-3 inside AudioFolder.
    Return IO.Path.Combine(AudioFolder, terminal.Substring(5).Replace("/", "-"))
  End Function

  ''' <summary>The raised lines of a stand-in port.</summary>
  Private Function Lines(port As String) As String
    Dim file = LinesFile(port)
    ' A port with no lines file yet has no raised lines, so it reads as the empty string the tests
    ' compare against.
    Return If(IO.File.Exists(file), IO.File.ReadAllText(file).Trim(), "")
  End Function

  Private Function OpenWithSerialLines() As FormMain
    Dim form = OpenMainForm()
    ' Must follow OpenMainForm, which assigns the fresh AudioFolder that LinesFile also combines
    ' with.
    Environment.SetEnvironmentVariable("TON2_SERIAL_DIR", AudioFolder)
    form.ComboBoxOutputDevice.SelectedIndex = 0
    form.ComboBoxKeyToneType.SelectedIndex = 0
    Return form
  End Function

  <Fact>
  Public Sub SerialKeyOnOpensThePortAndLocksItsListUntilKeyOff()
    Dim form = OpenWithSerialLines()
    form.RadioButtonKeyingSerial.Checked = True
    form.ComboBoxKeyComPort.SelectedItem = "/dev/ttyUSB0"
    form.RadioButtonKeyOn.Checked = True
    Assert.True(form.SerialPortKey.IsOpen)
    Assert.Equal("/dev/ttyUSB0", form.SerialPortKey.PortName)
    Assert.False(form.ComboBoxKeyComPort.Enabled)
    form.RadioButtonKeyOff.Checked = True
    Assert.False(form.SerialPortKey.IsOpen)
    Assert.True(form.ComboBoxKeyComPort.Enabled)
    form.Dispose()
  End Sub

  <Fact>
  Public Sub SerialKeyOnWithNoPortSaysSoAndOpensNothing()
    Dim form = OpenWithSerialLines()
    form.RadioButtonKeyingSerial.Checked = True
    ' No port is chosen, so Key On shows a message box; CloseModal closes it and hands it back for
    ' inspection.
    Dim message = CloseModal(Sub() form.RadioButtonKeyOn.Checked = True)
    ' The message form keeps its body text in the private msgbox_text field, read here by
    ' reflection.
    Dim text = message.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(message)
    Assert.Equal("シリアルポート名が空白です。", text)
    Assert.Equal("Error", message.Text)
    Assert.False(form.SerialPortKey.IsOpen)
    form.Dispose()
  End Sub

  <Fact>
  Public Sub KeyPortLineKeysTheToneAndTheSecondPortFollowsIt()
    Dim form = OpenWithSerialLines()
    form.NumericUpDownKeyFrequency.Value = 800
    form.RadioButtonKeyingSerial.Checked = True
    form.ComboBoxKeyComPort.SelectedItem = "/dev/ttyUSB0"
    form.CheckBoxKeyComPort2.Checked = True
    form.ComboBoxKeyComPort2.SelectedItem = "/dev/ttyUSB1"
    For Each mode In {form.RadioButtonComCts, form.RadioButtonComDsr}
      ' CTS mode is driven by the CTS input and mirrored on RTS of the second port; DSR mode pairs
      ' DSR with DTR.
      Dim dsr = mode Is form.RadioButtonComDsr
      mode.Checked = True
      form.RadioButtonKeyOn.Checked = True
      Pump(300)
      ' Writing a line name into the lines file raises that input on the first port; writing the
      ' empty string drops it again.
      IO.File.WriteAllText(LinesFile("/dev/ttyUSB0"), If(dsr, "DSR", "CTS"))
      ' PumpUntil runs the message loop until the second port shows the matching output line, or
      ' five seconds pass.
      Assert.True(PumpUntil(Function() Lines("/dev/ttyUSB1") = If(dsr, "DTR", "RTS")))
      Assert.Equal(Color.Blue, form.ButtonKey.BackColor)
      Pump(700)
      IO.File.WriteAllText(LinesFile("/dev/ttyUSB0"), "")
      Assert.True(PumpUntil(Function() Lines("/dev/ttyUSB1") = ""))
      Pump(300)
      form.RadioButtonKeyOff.Checked = True
      Pump(100)
      ' Seconds is the whole file's length, while the frequency comes only from 0.1 s to 0.6 s,
      ' inside the roughly 700 ms the line was held.
      Dim tone = Measure(AudioFile("waveout1.wav"), 0.1, 0.6)
      Assert.InRange(tone.Seconds, 0.6, 0.9)
      Assert.InRange(tone.Frequency, 790, 810)
    Next
    form.Dispose()
  End Sub

  <Fact>
  Public Sub DitDahChatOpensTheSiteOnceAndTheSecondPortFollowsTheKey()
    Dim browserLog = IO.Path.GetTempFileName()
    Environment.SetEnvironmentVariable("TON2_BROWSER_LOG", browserLog)
    ' Each browser visit adds one line to the log, so the line count is the number of visits.
    Dim visits = Function() IO.File.ReadAllLines(browserLog).Length
    Dim form = OpenWithSerialLines()
    form.CheckBoxKeyComPort2.Checked = True
    Assert.True(form.ComboBoxKeyComPort2.Enabled)
    form.CheckBoxKeyComPort2.Checked = False
    Assert.False(form.ComboBoxKeyComPort2.Enabled)
    form.CheckBoxKeyComPort2.Checked = True
    form.ButtonGoDitDahChat.PerformClick()
    Assert.True(PumpUntil(Function() visits() = 2))
    ' The pause lets any further visit reach the log before the check that it holds exactly two
    ' lines, both DITDAHCHAT_URL.
    Pump(300)
    Assert.Equal({FormMain.DITDAHCHAT_URL, FormMain.DITDAHCHAT_URL}, IO.File.ReadAllLines(browserLog))

    ' CTS mode is keyed with the mouse, DSR mode with the keyboard.
    form.ComboBoxKeyComPort2.SelectedItem = "/dev/ttyUSB1"
    For Each mode In {form.RadioButtonComCts, form.RadioButtonComDsr}
      Dim dsr = mode Is form.RadioButtonComDsr
      mode.Checked = True
      form.RadioButtonKeyOn.Checked = True
      Assert.True(form.SerialPortKey2.IsOpen)
      Assert.False(form.ComboBoxKeyComPort2.Enabled)
      PressKey(form, dsr)
      ' Read with no pumping in between, so the second port's line must change within the key
      ' event itself.
      Assert.Equal(If(dsr, "DTR", "RTS"), Lines("/dev/ttyUSB1"))
      Pump(500)
      ReleaseKey(form, dsr)
      Assert.Equal("", Lines("/dev/ttyUSB1"))
      Pump(300)
      form.RadioButtonKeyOff.Checked = True
      Assert.False(form.SerialPortKey2.IsOpen)
      Assert.True(form.ComboBoxKeyComPort2.Enabled)
    Next
    form.Dispose()

    ' No frequency is set in this test, so the 490 to 510 Hz range checks the tone frequency the
    ' form starts with.
    Dim tone = Measure(AudioFile("waveout1.wav"), 0.1, 0.4)
    Assert.InRange(tone.Seconds, 0.4, 0.7)
    Assert.InRange(tone.Frequency, 490, 510)
  End Sub

End Class
