Imports System.Reflection
Imports NAudio.Wave

''' <summary>
''' Drives FormMain the way a user does, on the test thread's own message loop, with the sound
''' stand-in writing into a fresh folder for each form.
''' </summary>
Public Module TestSupport

  ' Application.StartupPath is the test host's folder here, so settings.ini and RecData live there.
  Public ReadOnly SettingsFile As String = Application.StartupPath & "/settings.ini"
  Public ReadOnly RecDataFolder As String = Application.StartupPath & "/RecData"
  Public AudioFolder As String

  ''' <summary>
  ''' Opens the main form as the program does, with the given settings.ini lines or with none.
  ''' </summary>
  Public Function OpenMainForm(Optional settings As String() = Nothing) As Ton2Oscillator11000.FormMain
    AudioFolder = IO.Path.Combine(IO.Path.GetTempPath(), "ton2-" & Guid.NewGuid().ToString("N"))
    IO.Directory.CreateDirectory(AudioFolder)
    Environment.SetEnvironmentVariable("TON2_AUDIO_DIR", AudioFolder)
    IO.Directory.CreateDirectory(RecDataFolder)
    IO.File.Delete(SettingsFile)
    If settings IsNot Nothing Then IO.File.WriteAllLines(SettingsFile, settings)
    Dim form As New Ton2Oscillator11000.FormMain
    form.Show()
    Pump(100)
    Return form
  End Function

  Public Sub Pump(milliseconds As Integer)
    PumpUntil(Function() False, milliseconds)
  End Sub

  Public Function PumpUntil(condition As Func(Of Boolean), Optional milliseconds As Integer = 5000) As Boolean
    Dim watch = Stopwatch.StartNew()
    Do
      Application.DoEvents()
      If condition() Then Return True
      Threading.Thread.Sleep(5)
    Loop While watch.ElapsedMilliseconds < milliseconds
    Return False
  End Function

  ''' <summary>Raises a control's event through its protected On... method, as a user's input does.</summary>
  Public Sub Raise(control As Control, method As String, args As EventArgs)
    control.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {args})
  End Sub

  ''' <summary>Presses the Key button with the mouse, or with the space bar while it has the focus.</summary>
  Public Sub PressKey(form As Ton2Oscillator11000.FormMain, Optional keyboard As Boolean = False)
    If keyboard Then
      Raise(form.ButtonKey, "OnKeyDown", New KeyEventArgs(Keys.Space))
    Else
      Raise(form.ButtonKey, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
    End If
  End Sub

  Public Sub ReleaseKey(form As Ton2Oscillator11000.FormMain, Optional keyboard As Boolean = False)
    If keyboard Then
      Raise(form.ButtonKey, "OnKeyUp", New KeyEventArgs(Keys.Space))
    Else
      Raise(form.ButtonKey, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
    End If
  End Sub

  Public Function PrivateField(form As Ton2Oscillator11000.FormMain, name As String) As FieldInfo
    Return GetType(Ton2Oscillator11000.FormMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
  End Function

  ''' <summary>
  ''' Runs an action that shows a modal dialog, and closes the dialog after a moment; returns the
  ''' dialog as it was while open, or Nothing when none opened.
  ''' </summary>
  Public Function CloseModal(action As Action, Optional close As Action(Of Form) = Nothing) As Form
    Dim shown As Form = Nothing
    Dim count = Application.OpenForms.Count
    Dim timer As New Timer With {.Interval = 300}
    AddHandler timer.Tick,
      Sub()
        timer.Stop()
        If Application.OpenForms.Count > count Then
          shown = Application.OpenForms(Application.OpenForms.Count - 1)
          If close Is Nothing Then shown.Close() Else close(shown)
        End If
      End Sub
    timer.Start()
    action()
    timer.Dispose()
    Return shown
  End Function

  Public Function AudioFile(name As String) As String
    Return IO.Path.Combine(AudioFolder, name)
  End Function

  ''' <summary>
  ''' Length in seconds, peak and frequency (rising zero crossings of the first channel) of a WAV
  ''' file, or of the part of it from one second to another.
  ''' </summary>
  Public Function Measure(path As String, Optional fromSecond As Double = 0, Optional toSecond As Double = 1000) As (Seconds As Double, Peak As Single, Frequency As Double)
    Using reader As New AudioFileReader(path)
      Dim format = reader.WaveFormat
      Dim samples(CInt(reader.Length / 4) - 1) As Single
      Dim count = reader.Read(samples, 0, samples.Length)
      Dim first = CInt(fromSecond * format.SampleRate) * format.Channels
      Dim last = Math.Min(count, CInt(toSecond * format.SampleRate) * format.Channels)
      Dim peak As Single = 0
      Dim crossings = 0
      For i = first To last - 1 Step format.Channels
        peak = Math.Max(peak, Math.Abs(samples(i)))
        If i >= format.Channels AndAlso samples(i - format.Channels) < 0 AndAlso samples(i) >= 0 Then crossings += 1
      Next
      Dim seconds = (last - first) / format.Channels / format.SampleRate
      Return (count / format.Channels / format.SampleRate, peak, If(seconds > 0, crossings / seconds, 0))
    End Using
  End Function

End Module
