Imports Ton2Oscillator11000

''' <summary>Settings, tone set memory and Help, through FormMain.</summary>
Public Class SettingsTests

  <Fact>
  Public Sub EndSavesTheSettingsShowsTheSavedDialogAndTheNextStartRestoresThem()
    Dim form = OpenMainForm()
    ' These tone values are entered in the main set, before set 2 is chosen; the last lines of
    ' this test read them back.
    form.ComboBoxOutputDevice.SelectedIndex = 1
    form.ComboBoxInputDevice.SelectedIndex = 0
    form.RadioButtonKeyingSerial.Checked = True
    form.RadioButtonComDsr.Checked = True
    form.RadioButtonSoundLoopbackStereo.Checked = True
    form.ComboBoxKeyToneType.SelectedIndex = 2
    form.NumericUpDownKeyFrequency.Value = 700
    form.TrackBarToneGain.Value = 3
    form.RadioButtonToneSet2.Checked = True
    form.TextBoxToneSet2.Text = "Contest"
    form.ComboBoxKeyToneType.SelectedIndex = 1
    form.NumericUpDownKeyFrequency.Value = 800
    form.TrackBarToneGain.Value = 7

    ' Ending through the menu shows DialogFileSaved and then disposes the form; both are waited
    ' for on the message loop.
    form.EndXToolStripMenuItem.PerformClick()
    Dim dialog = Global.Ton2Oscillator11000.My.MyProject.Forms.DialogFileSaved
    Assert.True(PumpUntil(Function() dialog.Visible))
    ' The dialog is centred on the form: with Left 100, Width 600 and a dialog Width 200, its Left
    ' is 100 + 200 = 300.
    Assert.Equal(CInt(form.Left + (form.Width - dialog.Width) / 2), dialog.Left)
    Assert.Equal(CInt(form.Top + (form.Height - dialog.Height) / 2), dialog.Top)
    Assert.True(PumpUntil(Function() form.IsDisposed))
    dialog.Dispose()

    Dim lines = IO.File.ReadAllLines(SettingsFile)
    ' Thirty-five lines are written, with the output device first, set 2's name at index 16 and
    ' the chosen set at index 32.
    Assert.Equal(35, lines.Length)
    Assert.Equal("SND_OUTPUT=Stand-in Output 2", lines(0))
    Assert.Equal("TONE_SET2_NAME=Contest", lines(16))
    Assert.Equal("TONE_SET_MEMORY=SET2", lines(32))

    ' OpenMainForm deletes settings.ini before writing the given lines, so the saved lines are
    ' read first and passed back.
    Dim again = OpenMainForm(lines)
    Assert.Equal("Stand-in Output 2", again.ComboBoxOutputDevice.Text)
    Assert.Equal("Stand-in Input 1", again.ComboBoxInputDevice.Text)
    Assert.True(again.RadioButtonKeyingSerial.Checked)
    Assert.True(again.RadioButtonComDsr.Checked)
    Assert.True(again.RadioButtonSoundLoopbackStereo.Checked)
    Assert.True(again.RadioButtonToneSet2.Checked)
    Assert.Equal("Contest", again.TextBoxToneSet2.Text)
    Assert.Equal(1, again.ComboBoxKeyToneType.SelectedIndex)
    Assert.Equal(800D, again.NumericUpDownKeyFrequency.Value)
    Assert.Equal(7, again.TrackBarToneGain.Value)
    ' Switching to the main set loads the values entered before set 2 was chosen, so both sets
    ' survive the save and restart.
    again.RadioButtonToneSetMain.Checked = True
    Assert.Equal(2, again.ComboBoxKeyToneType.SelectedIndex)
    Assert.Equal(700D, again.NumericUpDownKeyFrequency.Value)
    Assert.Equal(3, again.TrackBarToneGain.Value)
    again.Dispose()
  End Sub

  <Fact>
  Public Sub ClosingTheWindowSavesTheSettingsAndEndsTheProgram()
    Dim form = OpenMainForm()
    form.Close()
    Assert.True(PumpUntil(Function() form.IsDisposed))
    ' Disposing the saved dialog's default instance keeps it out of Application.OpenForms, which
    ' CloseModal counts in later tests.
    Global.Ton2Oscillator11000.My.MyProject.Forms.DialogFileSaved.Dispose()
    Assert.Equal(35, IO.File.ReadAllLines(SettingsFile).Length)
  End Sub

  <Fact>
  Public Sub SwitchingSetsStoresTheSetLeftAndLoadsTheSetChosen()
    Dim form = OpenMainForm()
    ' ReadAllText would throw on a missing file, so this shows that opening the form leaves an
    ' existing but empty settings.ini.
    Assert.Equal("", IO.File.ReadAllText(SettingsFile))
    form.RadioButtonToneSet1.Checked = True
    Assert.Equal(600D, form.NumericUpDownKeyFrequency.Value)
    Assert.Equal(5, form.TrackBarToneGain.Value)
    form.TextBoxToneSet1.Text = "Low"
    form.ComboBoxKeyToneType.SelectedIndex = 3
    form.NumericUpDownKeyFrequency.Value = 450
    form.TrackBarToneGain.Value = 2

    ' Leaving set 1 stores its name and frequency into StrOptionToneSet1Name and
    ' StrOptionToneFreequencySet1; set 4, never stored, loads 600 Hz and gain 5.
    form.RadioButtonToneSet4.Checked = True
    Assert.Equal("Low", form.StrOptionToneSet1Name)
    Assert.Equal(450D, form.StrOptionToneFreequencySet1)
    Assert.Equal(600D, form.NumericUpDownKeyFrequency.Value)
    Assert.Equal(5, form.TrackBarToneGain.Value)
    form.NumericUpDownKeyFrequency.Value = 900

    ' Returning to set 1 reloads what it held and, in the same switch, stores 900 Hz for set 4.
    form.RadioButtonToneSet1.Checked = True
    Assert.Equal(3, form.ComboBoxKeyToneType.SelectedIndex)
    Assert.Equal(450D, form.NumericUpDownKeyFrequency.Value)
    Assert.Equal(2, form.TrackBarToneGain.Value)
    Assert.Equal(900D, form.StrOptionToneFreequencySet4)
    form.Dispose()
  End Sub

  <Fact>
  Public Sub AboutOpensWithNameAndVersionAndOkClosesIt()
    Dim form = OpenMainForm()
    Dim text As String = Nothing
    ' The close action reads the labels while the dialog is still open, then closes it with OK.
    Dim about = CloseModal(
      Sub() form.Ton2OscillatorToolStripMenuItem.PerformClick(),
      Sub(dialog)
        text = DirectCast(dialog, DialogAbout).LabelProductName.Text & " " & DirectCast(dialog, DialogAbout).LabelVersion.Text
        DirectCast(dialog, DialogAbout).OK_Button.PerformClick()
      End Sub)
    Assert.IsType(Of DialogAbout)(about)
    ' Product name and assembly version, joined with a space.
    Assert.Equal("Ton2 Oscillator Version 1.0.0.0", text)
    Assert.False(about.Visible)
    form.Dispose()
  End Sub

End Class
