Imports NAudio.Wave
Imports Ton2Oscillator11000

''' <summary>Start, keying, tone monitor, recording and playback through FormMain and the sound stand-in.</summary>
Public Class SoundTests

  <Fact>
  Public Sub StartListsTheDevicesAndSelectsNoSavedDeviceThatIsGone()
    ' Gone Device is not among the listed outputs, so the output list stays unselected; the input
    ' and monitor output are matched by name, and SND_MONITOR_ON=1 ticks the cross-device box.
    Dim form = OpenMainForm({"SND_OUTPUT=Gone Device", "SND_INPUT=Stand-in Input 1", "SND_MONITOR_ON=1", "SND_OUTPUT_MONITOR=Stand-in Output 2"})
    ' Joins the display text of every item with commas, so a whole list is compared in one assert.
    Dim names = Function(list As ComboBox) String.Join(",", list.Items.Cast(Of Object).Select(Function(item) list.GetItemText(item)))
    Assert.Equal("Stand-in Output 1,Stand-in Output 2", names(form.ComboBoxOutputDevice))
    Assert.Equal("Stand-in Input 1", names(form.ComboBoxInputDevice))
    Assert.Equal("Stand-in Output 1,Stand-in Output 2", names(form.ComboBoxOutputDeviceJumper))
    Assert.Equal(-1, form.ComboBoxOutputDevice.SelectedIndex)
    Assert.Equal(0, form.ComboBoxInputDevice.SelectedIndex)
    Assert.True(form.CheckBoxCrossSoundDevice.Checked)
    Assert.Equal(1, form.ComboBoxOutputDeviceJumper.SelectedIndex)
    form.Dispose()
  End Sub

  <Fact>
  Public Sub KeyingPlaysTheToneWhileTheKeyIsDownAndTakesFrequencyAndGainChangesLive()
    Dim form = OpenMainForm()
    form.ComboBoxOutputDevice.SelectedIndex = 0
    form.ComboBoxKeyToneType.SelectedIndex = 0
    form.NumericUpDownKeyFrequency.Value = 700
    form.RadioButtonKeyOn.Checked = True
    PressKey(form)
    ' One second at 700 Hz, then frequency and gain change while the key stays down.
    Pump(1000)
    form.NumericUpDownKeyFrequency.Value = 1000
    form.TrackBarToneGain.Value = 8
    ' Setting Value from code does not raise Scroll, so OnScroll is invoked as a user's drag
    ' would.
    Raise(form.TrackBarToneGain, "OnScroll", EventArgs.Empty)
    Pump(1000)
    ReleaseKey(form)
    Pump(500)
    form.RadioButtonKeyOff.Checked = True
    Assert.Null(PrivateField(form, "waveOutTone").GetValue(form))
    Assert.False(form.ButtonKey.Enabled)
    form.Dispose()

    ' The first window falls before the change made after one second of keying, the second after
    ' it.
    Dim before = Measure(AudioFile("waveout1.wav"), 0.1, 0.6)
    Dim after = Measure(AudioFile("waveout1.wav"), 1.4, 1.9)
    Assert.InRange(before.Seconds, 1.8, 2.3)
    Assert.InRange(before.Frequency, 680, 720)
    ' The peaks fit one tenth of the gain: gain 5 gives 0.5, gain 8 gives 0.8.
    Assert.InRange(before.Peak, 0.49F, 0.51F)
    Assert.InRange(after.Frequency, 980, 1020)
    Assert.InRange(after.Peak, 0.79F, 0.81F)
  End Sub

  <Fact>
  Public Sub ToneMonitorPlaysTheToneOnBothDevices()
    Dim form = OpenMainForm()
    form.ComboBoxOutputDevice.SelectedIndex = 0
    form.CheckBoxCrossSoundDevice.Checked = True
    form.ComboBoxOutputDeviceJumper.SelectedIndex = 1
    form.ComboBoxKeyToneType.SelectedIndex = 1
    form.RadioButtonKeyOn.Checked = True
    PressKey(form)
    Pump(1000)
    ReleaseKey(form)
    Pump(300)
    form.RadioButtonKeyOff.Checked = True
    form.Dispose()

    ' With the cross-device box ticked, the same 490 to 510 Hz tone is expected on both output
    ' devices.
    For Each device In {"waveout1.wav", "waveout2.wav"}
      Dim tone = Measure(AudioFile(device), 0.1, 0.8)
      Assert.InRange(tone.Seconds, 0.8, 1.3)
      Assert.InRange(tone.Frequency, 490, 510)
    Next
  End Sub

  ''' <summary>Writes the stand-in input's source: 8000 Hz, 16-bit, one channel, a rising ramp.</summary>
  Private Function WriteInput(seconds As Integer) As Short()
    Dim samples(8000 * seconds - 1) As Short
    For i = 0 To samples.Length - 1
      ' Mod 20000 keeps the ramp inside Short range, so each recorded sample can be checked
      ' against its index.
      samples(i) = CShort(i Mod 20000)
    Next
    Using writer As New WaveFileWriter(AudioFile("wavein1.wav"), New WaveFormat(8000, 16, 1))
      writer.WriteSamples(samples, 0, samples.Length)
    End Using
    Return samples
  End Function

  Private Function Record(form As FormMain, milliseconds As Integer) As String
    form.ComboBoxInputDevice.SelectedIndex = 0
    form.ButtonSoundRecord.PerformClick()
    Pump(milliseconds)
    form.ButtonSoundStop.PerformClick()
    ' The path of the new recording is kept in a private field of the form, read by reflection.
    Return CStr(PrivateField(form, "StrRecordedDateTimeFileNamePath").GetValue(form))
  End Function

  <Fact>
  Public Sub RecordingSavesTheInputAs8000Hz16BitWavInRecData()
    Dim form = OpenMainForm()
    Dim input = WriteInput(3)
    Dim path = Record(form, 1500)
    Assert.Equal(IO.Path.GetFullPath(RecDataFolder), IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)))
    Assert.Matches("^recorded\d{14}\.wav$", IO.Path.GetFileName(path))
    Assert.True(form.ButtonSoundPlay.Enabled)
    form.Dispose()

    Using reader As New WaveFileReader(path)
      Assert.Equal(8000, reader.WaveFormat.SampleRate)
      Assert.Equal(16, reader.WaveFormat.BitsPerSample)
      Assert.Equal(1, reader.WaveFormat.Channels)
      ' 1500 ms of recording is accepted as 1.3 to 1.8 s of audio.
      Assert.InRange(reader.TotalTime.TotalSeconds, 1.3, 1.8)
      Dim bytes(CInt(reader.Length) - 1) As Byte
      reader.Read(bytes, 0, bytes.Length)
      ' Each 16-bit sample must equal the ramp at the same index, so the recording starts at the
      ' first input sample with nothing lost or scaled.
      For i = 0 To bytes.Length \ 2 - 1
        Assert.Equal(input(i), BitConverter.ToInt16(bytes, i * 2))
      Next
    End Using
  End Sub

  <Fact>
  Public Sub PlayPlaysTheLastRecordingOrTheFilePickedOnTheOutputOrMonitorAndStopEndsItEarly()
    Dim form = OpenMainForm()
    WriteInput(3)
    Dim recorded = Measure(Record(form, 1000))
    form.ButtonSoundPlay.PerformClick()
    ' Blue text marks Play while a file plays; Record stays disabled until the text returns to
    ' ControlText.
    Assert.Equal(Color.Blue, form.ButtonSoundPlay.ForeColor)
    Assert.False(form.ButtonSoundRecord.Enabled)
    Assert.True(PumpUntil(Function() form.ButtonSoundPlay.ForeColor = SystemColors.ControlText))
    Assert.True(form.ButtonSoundRecord.Enabled)
    Dim played = Measure(AudioFile("waveout1.wav"))
    ' The last buffer is played whole, with silence after the end of the file.
    Assert.InRange(played.Seconds, recorded.Seconds, recorded.Seconds + 0.16)
    ' An equal peak shows the recording is played back with no change of level.
    Assert.Equal(recorded.Peak, played.Peak)

    ' Play is stopped after 300 ms, so the output file holds only part of the one-second
    ' recording.
    form.ButtonSoundPlay.PerformClick()
    Pump(300)
    form.ButtonSoundStop.PerformClick()
    Assert.Equal(SystemColors.ControlText, form.ButtonSoundPlay.ForeColor)
    Assert.False(form.ButtonSoundStop.Enabled)
    Pump(200)
    Assert.InRange(Measure(AudioFile("waveout1.wav")).Seconds, 0.1, 0.5)

    Dim picked = IO.Path.Combine(AudioFolder, "picked.wav")
    Using writer As New WaveFileWriter(picked, New WaveFormat(8000, 16, 1))
      ' 4000 samples at 8000 Hz are half a second of an 800 Hz sine, so the frequency check tells
      ' the picked file from the recording.
      writer.WriteSamples(Enumerable.Range(0, 4000).Select(Function(i) CShort(10000 * Math.Sin(2 * Math.PI * 800 * i / 8000))).ToArray(), 0, 4000)
    End Using
    ' The open-file dialog is modal; PickFile fills its name box and clicks Open from CloseModal's
    ' timer.
    CloseModal(Sub() form.ButtonOpenRecordedList.PerformClick(), Sub(dialog) PickFile(dialog, picked))
    form.ButtonSoundPlay.PerformClick()
    Assert.True(PumpUntil(Function() form.ButtonSoundPlay.ForeColor = SystemColors.ControlText))
    Assert.InRange(Measure(AudioFile("waveout1.wav"), 0, 0.5).Frequency, 790, 810)

    ' With the cross-device box ticked and the second device chosen, playback is measured in
    ' waveout2.wav.
    form.CheckBoxCrossSoundDevice.Checked = True
    form.ComboBoxOutputDeviceJumper.SelectedIndex = 1
    form.ButtonSoundPlay.PerformClick()
    Assert.True(PumpUntil(Function() form.ButtonSoundPlay.ForeColor = SystemColors.ControlText))
    Assert.InRange(Measure(AudioFile("waveout2.wav"), 0, 0.5).Frequency, 790, 810)
    form.Dispose()
  End Sub

  ''' <summary>Types a file name into Mono's open-file dialog and opens it.</summary>
  Private Sub PickFile(dialog As Control, path As String)
    For Each child As Control In dialog.Controls
      ' The editable combo box is the file name field; a DropDownList combo cannot take typed
      ' text.
      If TypeOf child Is ComboBox AndAlso DirectCast(child, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then child.Text = path
    Next
    For Each child As Control In dialog.Controls
      ' Ampersands are removed because they only mark the access key in a button's text.
      If TypeOf child Is Button AndAlso child.Text.Replace("&", "") = "Open" Then DirectCast(child, Button).PerformClick()
    Next
  End Sub

  <Fact>
  Public Sub RecordAndPlayRefuseWhatTheyCannotDo()
    Dim form = OpenMainForm()
    ' Without an input device chosen, Record does not start: its text stays ControlText and Stop
    ' stays disabled.
    form.ButtonSoundRecord.PerformClick()
    Assert.Equal(SystemColors.ControlText, form.ButtonSoundRecord.ForeColor)
    Assert.False(form.ButtonSoundStop.Enabled)

    ' The path is pointed at a file that does not exist and Play enabled by hand, so Play must
    ' show a message and restore the buttons.
    PrivateField(form, "StrRecordedDateTimeFileNamePath").SetValue(form, IO.Path.Combine(AudioFolder, "missing.wav"))
    form.ButtonSoundPlay.Enabled = True
    Dim message = CloseModal(Sub() form.ButtonSoundPlay.PerformClick())
    Assert.NotNull(message)
    Assert.Equal(SystemColors.ControlText, form.ButtonSoundPlay.ForeColor)
    Assert.True(form.ButtonSoundRecord.Enabled)

    ' A recording that cannot be saved, before anything has played, fails with the save's own error.
    WriteInput(1)
    IO.Directory.Delete(RecDataFolder, True)
    ' The next OpenMainForm creates RecData again, so deleting it here affects only this form.
    Assert.Throws(Of IO.DirectoryNotFoundException)(Sub() Record(form, 300))
    form.Dispose()
  End Sub

  <Fact>
  Public Sub ChangingToneTypeOrDeviceWhileKeyedForcesKeyOff()
    Dim form = OpenMainForm()
    form.ComboBoxOutputDevice.SelectedIndex = 0
    form.ComboBoxKeyToneType.SelectedIndex = 0
    For Each change As Action In {Sub() form.ComboBoxKeyToneType.SelectedIndex = 2, Sub() form.ComboBoxOutputDevice.SelectedIndex = 1}
      form.RadioButtonKeyOn.Checked = True
      Assert.True(form.ButtonKey.Enabled)
      change()
      Assert.True(form.RadioButtonKeyOff.Checked)
      Assert.False(form.ButtonKey.Enabled)
      Assert.Null(PrivateField(form, "waveOutTone").GetValue(form))
    Next
    form.Dispose()
  End Sub

End Class
