' Runs a keyed tone oscillator with recording from one form. NAudio signal generators feed one or
' two output devices, and the tone plays while the on-screen key is held by mouse or keyboard, or
' while the CTS or DSR line of a serial port is active. Key On builds the players from the current
' controls, the key events only play and pause them, and Key Off stops serial keying and disposes
' them, so changing the tone type, a device or the keying mode forces Key Off first. A second
' serial port can follow the key on RTS or DTR, and microphone or output-loopback audio is
' captured into an in-memory WAV, written to the RecData folder on Stop and played back on demand.
' Options round-trip through a line-ordered settings file beside the executable; closing the form
' saves it, shows a saved dialog from a timer and only then disposes the form.
Imports System.Threading
Imports System.IO
Imports System.IO.Ports
Imports NAudio
Imports NAudio.Dsp
Imports NAudio.Wave
Imports NAudio.CoreAudioApi


'/////////////////////////////////////////
'// メインフォーム
'/////////////////////////////////////////
Public Class FormMain


  '//////////////////////////////////////
  '// 変数 一般
  '//////////////////////////////////////

  '======== レコーディング関連 ============
  Private recordingData As MemoryStream
  Private playingData As MemoryStream
  ''' <summary>
  ''' Receives the microphone recording as WAV bytes through flwriter; Stop copies its whole
  ''' contents to the file, so the full take stays in memory until then.
  ''' </summary>
  Private flrecordingData As MemoryStream
  Private flplayingData As MemoryStream
  Private lprecordingData As MemoryStream
  'Declare output stream
  Private writer As Stream
  'Declare input stream
  Private reader As Stream
  'Declare flac recording output stream
  Private flwriter As Stream
  'Declare flac lowpass output stream
  Private lpwriter As Stream
  'Declare flac lowpass reading stream
  Private flreader As AudioFileReader

  '========= トーン内蔵 =================
  'Internal tone
  Private waveOutTone As IWavePlayer
  'Internal tone monitor
  Private waveOutToneMonitor As IWavePlayer


  ''' <summary>
  ''' Generator for the main output device. It lives as long as the form while its players are
  ''' rebuilt at each Key On, so frequency and gain changes made through the controls reach a tone
  ''' that is already playing.
  ''' </summary>
  Private sg As New SampleProviders.SignalGenerator()
  ''' <summary>
  ''' Separate generator for the monitor device, configured only when the cross-device box is
  ''' checked, so each player reads its own generator instead of both pulling samples from one
  ''' source.
  ''' </summary>
  Private sgMonitor As New SampleProviders.SignalGenerator()

  '=======通信関連=========================
  Private WithEvents waveIn As WaveInEvent
  Private bw As BufferedWaveProvider

  'LowPassLPFのプロセッサー生成時変数
  Private flbw As BufferedWaveProvider
  Private lpwi As WaveInProvider
  'player of FL recording file playback
  Private flwaveOut As WaveOutEvent
  'flac record file mysoud player
  Private flwaveOutPlay As WaveOut
  'Waveファイル録音用の変数の準備
  Private WithEvents flwaveIn As WaveInEvent
  'Lowpassフィルター用録音デバイス変数の準備
  Private WithEvents lpwaveIn As WaveIn
  'Get Lowpass-Filtered AudioPlayer variables
  Private lpwaveOut As DirectSoundOut
  'File nema
  Private outputFilePath As String
  'Talk Througu時の周辺ノイズキャッチ用マイク
  Private WithEvents cpwaveIn As WasapiLoopbackCapture
  ''' <summary>
  ''' Loopback counterpart of flwriter and flrecordingData: the WAV writer and in-memory buffer
  ''' filled by cpwaveIn and copied to a file on Stop.
  ''' </summary>
  Private cpWriter As Stream
  Private cprecordingData As MemoryStream

  'Delaration watch handle variables
  Private WithEvents waveWatcher As FileSystemWatcher

  ''' <summary>
  ''' Path of the file the Play button opens. Stop sets it after each recording and the
  ''' recorded-list dialog sets it on OK; until one of those runs it is Nothing, and Play then only
  ''' reports the reader's exception.
  ''' </summary>
  Private StrRecordedDateTimeFileNamePath As String

  '////////////////////////////////////////
  '// コンスタントデータの初期定義
  '////////////////////////////////////////
  Public Const ONLINE_MANUAL_URL As String = "http://www.vendor-site.example/manual/ton2oscillator/1100/ton2oscillator.html"
  ''' <summary>
  ''' Opened in the browser by the port-2 checkbox once per run and by its own button on every
  ''' click.
  ''' </summary>
  Public Const DITDAHCHAT_URL As String = "https://ditdah.jp/ditdah-chat/"
  ''' <summary>
  ''' Appended directly to Application.StartupPath, so the settings file sits beside the executable;
  ''' the leading backslash supplies the separator.
  ''' </summary>
  Public Const StrSaveMainOptionsPath As String = "\settings.ini"

  '=========== オプションの定数定義 ================
  Public Const OPTIONS_MAX As Integer = 35

  ''' <summary>
  ''' Each OPTION_ value is both the 1-based line position in the settings file and the index into
  ''' the load and save arrays. The key text before "=" is written on save but ignored on load, so
  ''' PlLoadOptions and PlSaveOptions must keep the same order and OPTIONS_MAX must equal the last
  ''' index.
  ''' </summary>
  Public Const OPTION_SOUND_OUTPUT As Integer = 1
  Public Const OPTION_SOUND_INPUT As Integer = 2
  Public Const OPTION_SOUND_MONITOR_ON As Integer = 3
  Public Const OPTION_SOUND_OUTPUT_MONITOR As Integer = 4
  Public Const OPTION_COM_PORT As Integer = 5
  Public Const OPTION_CTS_OR_DSR As Integer = 6
  Public Const OPTION_KEYING_TYPE As Integer = 7
  Public Const OPTION_SOUND_LOOPBACK As Integer = 8
  Public Const OPTION_SOUND_LOOPBACK_ST_OR_MONO As Integer = 9
  Public Const OPTION_TONE_SETMAIN_TYPE As Integer = 10
  Public Const OPTION_TONE_SETMAIN_FREEQUENCY As Integer = 11
  Public Const OPTION_TONE_SETMAIN_GAIN As Integer = 12
  Public Const OPTION_TONE_SET1_NAME As Integer = 13
  Public Const OPTION_TONE_SET1_TYPE As Integer = 14
  Public Const OPTION_TONE_SET1_FREEQUENCY As Integer = 15
  Public Const OPTION_TONE_SET1_GAIN As Integer = 16
  Public Const OPTION_TONE_SET2_NAME As Integer = 17
  Public Const OPTION_TONE_SET2_TYPE As Integer = 18
  Public Const OPTION_TONE_SET2_FREEQUENCY As Integer = 19
  Public Const OPTION_TONE_SET2_GAIN As Integer = 20
  Public Const OPTION_TONE_SET3_NAME As Integer = 21
  Public Const OPTION_TONE_SET3_TYPE As Integer = 22
  Public Const OPTION_TONE_SET3_FREEQUENCY As Integer = 23
  Public Const OPTION_TONE_SET3_GAIN As Integer = 24
  Public Const OPTION_TONE_SET4_NAME As Integer = 25
  Public Const OPTION_TONE_SET4_TYPE As Integer = 26
  Public Const OPTION_TONE_SET4_FREEQUENCY As Integer = 27
  Public Const OPTION_TONE_SET4_GAIN As Integer = 28
  Public Const OPTION_TONE_SET5_NAME As Integer = 29
  Public Const OPTION_TONE_SET5_TYPE As Integer = 30
  Public Const OPTION_TONE_SET5_FREEQUENCY As Integer = 31
  Public Const OPTION_TONE_SET5_GAIN As Integer = 32
  Public Const OPTION_TONE_SET_MEMORY As Integer = 33
  Public Const OPTION_ENABLE_COM_PORT2 As Integer = 34
  Public Const OPTION_COM_PORT2 As Integer = 35

  '=========== オプション読み込み用変数定義 ============
  Public StrOptionSoundOutput As String
  ''' <summary>
  ''' Values as held in the settings file. Flags hold "0" or "1", choices hold fixed words such as
  ''' "CTS" or "MONO", and gains hold the track bar's integer as text, which converts back
  ''' implicitly when assigned to TrackBarToneGain.Value.
  ''' </summary>
  Public StrOptionSoundInput As String
  Public StrOptionSoundMonitorOn As String
  Public StrOptionSoundOutputMonitor As String
  Public StrOptionComPort As String
  Public StrOptionCtsOrDsr As String
  Public StrOptionKeyingType As String
  Public StrOptionSoundLoopback As String
  Public StrOptionSoundLoopbackStOrMono As String
  Public StrOptionToneTypeMain As String
  ''' <summary>
  ''' Frequencies are Decimal to match NumericUpDown.Value. A value of 0 means the set has never
  ''' been stored, and the tone-set radio handlers then seed 600 Hz and gain 5.
  ''' </summary>
  Public StrOptionToneFreequencyMain As Decimal
  Public StrOptionToneGainMain As String
  Public StrOptionToneSet1Name As String
  Public StrOptionToneTypeSet1 As String
  Public StrOptionToneFreequencySet1 As Decimal
  Public StrOptionToneGainSet1 As String
  Public StrOptionToneSet2Name As String
  Public StrOptionToneTypeSet2 As String
  Public StrOptionToneFreequencySet2 As Decimal
  Public StrOptionToneGainSet2 As String
  Public StrOptionToneSet3Name As String
  Public StrOptionToneTypeSet3 As String
  Public StrOptionToneFreequencySet3 As Decimal
  Public StrOptionToneGainSet3 As String
  Public StrOptionToneSet4Name As String
  Public StrOptionToneTypeSet4 As String
  Public StrOptionToneFreequencySet4 As Decimal
  Public StrOptionToneGainSet4 As String
  Public StrOptionToneSet5Name As String
  Public StrOptionToneTypeSet5 As String
  Public StrOptionToneFreequencySet5 As Decimal
  Public StrOptionToneGainSet5 As String
  Public StrOptionToneSetMemory As String
  Public StrOptionEnableComPort2 As String
  Public StrOptionComPort2 As String

  '//////////////////////////////////////////
  '// Wave録音関連 ------------------ここから
  '//////////////////////////////////////////
  Private Sub flwaveIn_DataAvailable(ByVal sender As Object, ByVal e As WaveInEventArgs) Handles flwaveIn.DataAvailable

    ' NAudio's WaveFileWriter.Flush also rewrites the length fields in the WAV header, so flushing
    ' after each block keeps the MemoryStream a valid WAV up to the last sample written, which
    ' lets Stop copy the bytes without closing the writer.
    If flwriter IsNot Nothing Then
      flwriter.Write(e.Buffer, 0, e.BytesRecorded)
      flwriter.Flush()
    End If

  End Sub

  Private Sub flwaveIn_RecordingStopped(ByVal sender As Object, ByVal e As StoppedEventArgs) Handles flwaveIn.RecordingStopped

    ' A last flush when capture ends so the header also counts the final block.
    If flwriter IsNot Nothing Then
      flwriter.Flush()
    End If

  End Sub

  Private Sub lpwaveIn_DataAvailable(ByVal sender As Object, ByVal e As WaveInEventArgs) Handles lpwaveIn.DataAvailable

    ' Same write-then-flush pattern as the microphone writer, keeping the header lengths current
    ' after each block.
    If lpwriter IsNot Nothing Then
      lpwriter.Write(e.Buffer, 0, e.BytesRecorded)
      lpwriter.Flush()
    End If

  End Sub

  Private Sub lpwaveIn_RecordingStopped(ByVal sender As Object, ByVal e As StoppedEventArgs) Handles lpwaveIn.RecordingStopped

    ' Brings the header lengths up to date once more when this capture stops.
    If lpwriter IsNot Nothing Then
      lpwriter.Flush()
    End If

  End Sub

  Private Sub cpwaveIn_DataAvailable(ByVal sender As Object, ByVal e As WaveInEventArgs) Handles cpwaveIn.DataAvailable

    ' Blocks are copied exactly as captured; the writer's header was built from
    ' cpwaveIn.WaveFormat as it stood in the Record handler.
    If cpWriter IsNot Nothing Then
      'Write out the voice for Recording
      cpWriter.Write(e.Buffer, 0, e.BytesRecorded)
      'Set Stream Write for comfirmation stream write done...
      cpWriter.Flush()
    End If

  End Sub

  Private Sub cpwaveIn_RecordingStopped(ByVal sender As Object, ByVal e As StoppedEventArgs) Handles cpwaveIn.RecordingStopped

    ' Closes out the header counts of the loopback WAV when capture ends.
    If cpWriter IsNot Nothing Then
      'Set Stream Write for comfirmation stream write done...
      cpWriter.Flush()
    End If

  End Sub

  ''' <summary>
  ''' Subscribed when Stop creates a watcher for the file just saved; because SynchronizingObject is
  ''' this form, it runs on the UI thread.
  ''' </summary>
  Private Sub waveWatcher_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) _
      Handles waveWatcher.Changed

  End Sub

  Private Sub waveWatcher_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) _
      Handles waveWatcher.Created

  End Sub

  ''' <summary>
  ''' Receives each 16-bit sample that waveIn_DataAvailable decodes, widened to Integer.
  ''' </summary>
  Private Sub ProcessSample(ByVal sample32 As Integer)

  End Sub


  '//////////////////////////////////////
  '// フォームの管理
  '//////////////////////////////////////

  '///////////////////////////////////////////////////////////
  '// 全体オプションの読込み
  '///////////////////////////////////////////////////////////
  Public Sub PlLoadOptions()

    ' Reads the settings file by position, not by key: line n feeds the option whose constant is
    ' n, taking the text after the first "=". Each value goes into its field and, where a control
    ' shows it, into that control; the TONE_SET_MEMORY entry then selects a tone set and loads its
    ' values into the shared type, frequency and gain controls. Lines missing at the end leave
    ' their fields at their defaults.
    Dim strLines() As String
    Dim strSetting() As String
    Dim outcount As Integer
    Dim _pos As Integer

    Try
      ' Only a missing file is handled; any other read failure leaves the method as an exception.
      ' An empty file gives an empty array, so the loop below sets nothing.
      strLines = File.ReadAllLines(Application.StartupPath & StrSaveMainOptionsPath)
    Catch ex As FileNotFoundException
      '　保存前の起動だった場合にファイル作成
      My.Computer.FileSystem.WriteAllText(Application.StartupPath & StrSaveMainOptionsPath, "", False)
      ' Nothing is loaded on first run; the empty file created above is replaced when
      ' PlSaveOptions deletes and rewrites it.
      Exit Sub
    End Try
    'ファイルの全てを1行(配列の1要素)ずつ読み込む
    ReDim strSetting(OPTIONS_MAX)
    ' Starts at 1 so outcount matches the OPTION_ constants; element 0 of strSetting stays unused.
    outcount = 1

    For Each work As String In strLines

      ' For "TONE_SET1_NAME=Contest", InStr gives 15 and Mid from 16 yields "Contest"; a line
      ' without "=" gives 0, so Mid from 1 keeps the whole line as the value.
      strSetting(outcount) = work
      '"="が開始する位置を取得する(1文字目は1)
      _pos = InStr(strSetting(outcount), "=")
      '"="の右側を取り出す
      strSetting(outcount) = Mid(strSetting(outcount), _pos + 1)

      ' Dispatches by position only, so a reordered or missing line shifts every later value into
      ' a different option.
      Select Case outcount
        Case OPTION_SOUND_OUTPUT
          StrOptionSoundOutput = strSetting(outcount)
          ' The combo holds WaveOutCapabilities items, so this string matches none of them;
          ' FormMain_Load later assigns the saved name to Text, which is what selects the device
          ' by its displayed name.
          ComboBoxOutputDevice.SelectedItem = StrOptionSoundOutput
        Case OPTION_SOUND_INPUT
          StrOptionSoundInput = strSetting(outcount)
          ComboBoxInputDevice.SelectedItem = StrOptionSoundInput
        Case OPTION_SOUND_MONITOR_ON
          StrOptionSoundMonitorOn = strSetting(outcount)
          Select Case StrOptionSoundMonitorOn
            Case "0"
              CheckBoxCrossSoundDevice.Checked = False
            Case "1"
              CheckBoxCrossSoundDevice.Checked = True
          End Select
        Case OPTION_SOUND_OUTPUT_MONITOR
          StrOptionSoundOutputMonitor = strSetting(outcount)
          ComboBoxOutputDeviceJumper.SelectedItem = StrOptionSoundOutputMonitor
        Case OPTION_COM_PORT
          StrOptionComPort = strSetting(outcount)
          ComboBoxKeyComPort.SelectedItem = StrOptionComPort
        Case OPTION_CTS_OR_DSR
          StrOptionCtsOrDsr = strSetting(outcount)
          Select Case StrOptionCtsOrDsr
            Case "CTS"
              RadioButtonComCts.Checked = True
            Case "DSR"
              RadioButtonComDsr.Checked = True
          End Select
        Case OPTION_KEYING_TYPE
          StrOptionKeyingType = strSetting(outcount)
          Select Case StrOptionKeyingType
            Case "BUTTON"
              RadioButtonKeyingButton.Checked = True
            Case "SERIAL"
              RadioButtonKeyingSerial.Checked = True
          End Select
        Case OPTION_SOUND_LOOPBACK
          StrOptionSoundLoopback = strSetting(outcount)
          Select Case StrOptionSoundLoopback
            Case "0"
              CheckBoxSoundLoopback.Checked = False
            Case "1"
              CheckBoxSoundLoopback.Checked = True
          End Select
        Case OPTION_SOUND_LOOPBACK_ST_OR_MONO
          StrOptionSoundLoopbackStOrMono = strSetting(outcount)
          Select Case StrOptionSoundLoopbackStOrMono
            Case "MONO"
              RadioButtonSoundLoopbackMono.Checked = True
            Case "STEREO"
              RadioButtonSoundLoopbackStereo.Checked = True
          End Select
        Case OPTION_TONE_SETMAIN_TYPE
          StrOptionToneTypeMain = strSetting(outcount)
        Case OPTION_TONE_SETMAIN_FREEQUENCY
          ' Convert.ToDecimal parses with the current culture, the same one & used when
          ' PlSaveOptions wrote the value; a blank or non-numeric entry throws here and leaves the
          ' method.
          StrOptionToneFreequencyMain = Convert.ToDecimal(strSetting(outcount))
        Case OPTION_TONE_SETMAIN_GAIN
          StrOptionToneGainMain = strSetting(outcount)
          ' Main is the set on show until TONE_SET_MEMORY is applied, and unchecking it stores the
          ' controls into Main, so they must show Main's loaded values by then.
          NumericUpDownKeyFrequency.Value = StrOptionToneFreequencyMain
          ' The string gain converts implicitly to the track bar's integer; TrackBar.Value throws
          ' when the result lies outside its minimum and maximum.
          TrackBarToneGain.Value = StrOptionToneGainMain
        Case OPTION_TONE_SET1_NAME
          StrOptionToneSet1Name = strSetting(outcount)
          ' Set names are shown in their text boxes at load whichever set ends up selected.
          TextBoxToneSet1.Text = StrOptionToneSet1Name
        Case OPTION_TONE_SET1_TYPE
          StrOptionToneTypeSet1 = strSetting(outcount)
        Case OPTION_TONE_SET1_FREEQUENCY
          StrOptionToneFreequencySet1 = Convert.ToDecimal(strSetting(outcount))
        Case OPTION_TONE_SET1_GAIN
          StrOptionToneGainSet1 = strSetting(outcount)
        Case OPTION_TONE_SET2_NAME
          StrOptionToneSet2Name = strSetting(outcount)
          TextBoxToneSet2.Text = StrOptionToneSet2Name
        Case OPTION_TONE_SET2_TYPE
          StrOptionToneTypeSet2 = strSetting(outcount)
        Case OPTION_TONE_SET2_FREEQUENCY
          StrOptionToneFreequencySet2 = Convert.ToDecimal(strSetting(outcount))
        Case OPTION_TONE_SET2_GAIN
          StrOptionToneGainSet2 = strSetting(outcount)
        Case OPTION_TONE_SET3_NAME
          StrOptionToneSet3Name = strSetting(outcount)
          TextBoxToneSet3.Text = StrOptionToneSet3Name
        Case OPTION_TONE_SET3_TYPE
          StrOptionToneTypeSet3 = strSetting(outcount)
        Case OPTION_TONE_SET3_FREEQUENCY
          StrOptionToneFreequencySet3 = Convert.ToDecimal(strSetting(outcount))
        Case OPTION_TONE_SET3_GAIN
          StrOptionToneGainSet3 = strSetting(outcount)
        Case OPTION_TONE_SET4_NAME
          StrOptionToneSet4Name = strSetting(outcount)
          TextBoxToneSet4.Text = StrOptionToneSet4Name
        Case OPTION_TONE_SET4_TYPE
          StrOptionToneTypeSet4 = strSetting(outcount)
        Case OPTION_TONE_SET4_FREEQUENCY
          StrOptionToneFreequencySet4 = Convert.ToDecimal(strSetting(outcount))
        Case OPTION_TONE_SET4_GAIN
          StrOptionToneGainSet4 = strSetting(outcount)
        Case OPTION_TONE_SET5_NAME
          StrOptionToneSet5Name = strSetting(outcount)
          TextBoxToneSet5.Text = StrOptionToneSet5Name
        Case OPTION_TONE_SET5_TYPE
          StrOptionToneTypeSet5 = strSetting(outcount)
        Case OPTION_TONE_SET5_FREEQUENCY
          StrOptionToneFreequencySet5 = Convert.ToDecimal(strSetting(outcount))
        Case OPTION_TONE_SET5_GAIN
          StrOptionToneGainSet5 = strSetting(outcount)
        ' Comes after every set's values in the file, so the chosen set's fields are already
        ' filled when it copies them into the shared controls; checking the radio button also
        ' raises that set's CheckedChanged handler.
        Case OPTION_TONE_SET_MEMORY
          StrOptionToneSetMemory = strSetting(outcount)
          Select Case StrOptionToneSetMemory
            Case "MAIN"
              RadioButtonToneSetMain.Checked = True
              ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeMain
              NumericUpDownKeyFrequency.Value = StrOptionToneFreequencyMain
              TrackBarToneGain.Value = StrOptionToneGainMain
            Case "SET1"
              RadioButtonToneSet1.Checked = True
              ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet1
              NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet1
              TrackBarToneGain.Value = StrOptionToneGainSet1
            Case "SET2"
              RadioButtonToneSet2.Checked = True
              ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet2
              NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet2
              TrackBarToneGain.Value = StrOptionToneGainSet2
            Case "SET3"
              RadioButtonToneSet3.Checked = True
              ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet3
              NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet3
              TrackBarToneGain.Value = StrOptionToneGainSet3
            Case "SET4"
              RadioButtonToneSet4.Checked = True
              ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet4
              NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet4
              TrackBarToneGain.Value = StrOptionToneGainSet4
            Case "SET5"
              RadioButtonToneSet5.Checked = True
              ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet5
              NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet5
              TrackBarToneGain.Value = StrOptionToneGainSet5
          End Select
        Case OPTION_ENABLE_COM_PORT2
          StrOptionEnableComPort2 = strSetting(outcount)
          Select Case StrOptionEnableComPort2
            Case "0"
              CheckBoxKeyComPort2.Checked = False
            Case "1"
              CheckBoxKeyComPort2.Checked = True
          End Select
        Case OPTION_COM_PORT2
          StrOptionComPort2 = strSetting(outcount)
          ComboBoxKeyComPort2.SelectedItem = StrOptionComPort2
      End Select

      '全ての設定読み込みが完了したのかまだか？）
      If outcount = OPTIONS_MAX Then
        ' Stops after the OPTIONS_MAX-th line; any further lines are ignored.
        Exit Sub
      End If
      outcount = outcount + 1

    Next  ' 以降、ループの開始へ戻る・・・

  End Sub

  '///////////////////////////////////////////////////////////
  '// 全体オプションの保存
  '///////////////////////////////////////////////////////////
  Public Sub PlSaveOptions()

    ' Copies the controls into the fields, then writes every option as KEY=value on its own line
    ' in OPTION_ constant order. Only the tone set whose radio button is checked is refreshed from
    ' the shared controls; the other sets keep what their radio handlers stored when they were
    ' last left. The array is sized OPTIONS_MAX + 1 because VB array bounds are inclusive, and
    ' index 0 is unused.
    Dim strMainSetting(OPTIONS_MAX) As String
    Dim i As Integer

    ' Devices are saved as their displayed product names, which FormMain_Load assigns back to the
    ' combos' Text.
    StrOptionSoundOutput = ComboBoxOutputDevice.Text
    StrOptionSoundInput = ComboBoxInputDevice.Text
    If CheckBoxCrossSoundDevice.Checked Then
      StrOptionSoundMonitorOn = "1"
    ElseIf CheckBoxCrossSoundDevice.Checked = False Then
      StrOptionSoundMonitorOn = "0"
    End If
    StrOptionSoundOutputMonitor = ComboBoxOutputDeviceJumper.Text
    StrOptionComPort = ComboBoxKeyComPort.Text
    ' If neither radio button is checked the field keeps its loaded value, so the file still
    ' receives a value.
    If RadioButtonComCts.Checked Then
      StrOptionCtsOrDsr = "CTS"
    ElseIf RadioButtonComDsr.Checked Then
      StrOptionCtsOrDsr = "DSR"
    End If
    If RadioButtonKeyingButton.Checked Then
      StrOptionKeyingType = "BUTTON"
    ElseIf RadioButtonKeyingSerial.Checked Then
      StrOptionKeyingType = "SERIAL"
    End If
    If CheckBoxSoundLoopback.Checked Then
      StrOptionSoundLoopback = "1"
    ElseIf CheckBoxSoundLoopback.Checked = False Then
      StrOptionSoundLoopback = "0"
    End If
    If RadioButtonSoundLoopbackMono.Checked Then
      StrOptionSoundLoopbackStOrMono = "MONO"
    ElseIf RadioButtonSoundLoopbackStereo.Checked Then
      StrOptionSoundLoopbackStOrMono = "STEREO"
    End If
    ' For SET1 to SET5 the name text box is stored too; Main has no name.
    If RadioButtonToneSetMain.Checked Then
      StrOptionToneTypeMain = ComboBoxKeyToneType.Text
      StrOptionToneFreequencyMain = NumericUpDownKeyFrequency.Value
      StrOptionToneGainMain = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet1.Checked Then
      StrOptionToneSet1Name = TextBoxToneSet1.Text
      StrOptionToneTypeSet1 = ComboBoxKeyToneType.Text
      StrOptionToneFreequencySet1 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet1 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet2.Checked Then
      StrOptionToneSet2Name = TextBoxToneSet2.Text
      StrOptionToneTypeSet2 = ComboBoxKeyToneType.Text
      StrOptionToneFreequencySet2 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet2 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet3.Checked Then
      StrOptionToneSet3Name = TextBoxToneSet3.Text
      StrOptionToneTypeSet3 = ComboBoxKeyToneType.Text
      StrOptionToneFreequencySet3 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet3 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet4.Checked Then
      StrOptionToneSet4Name = TextBoxToneSet4.Text
      StrOptionToneTypeSet4 = ComboBoxKeyToneType.Text
      StrOptionToneFreequencySet4 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet4 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet5.Checked Then
      StrOptionToneSet5Name = TextBoxToneSet5.Text
      StrOptionToneTypeSet5 = ComboBoxKeyToneType.Text
      StrOptionToneFreequencySet5 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet5 = TrackBarToneGain.Value
    End If
    ' Recorded so PlLoadOptions can reselect the same set at the next start.
    If RadioButtonToneSetMain.Checked Then
      StrOptionToneSetMemory = "MAIN"
    ElseIf RadioButtonToneSet1.Checked Then
      StrOptionToneSetMemory = "SET1"
    ElseIf RadioButtonToneSet2.Checked Then
      StrOptionToneSetMemory = "SET2"
    ElseIf RadioButtonToneSet3.Checked Then
      StrOptionToneSetMemory = "SET3"
    ElseIf RadioButtonToneSet4.Checked Then
      StrOptionToneSetMemory = "SET4"
    ElseIf RadioButtonToneSet5.Checked Then
      StrOptionToneSetMemory = "SET5"
    End If
    If CheckBoxKeyComPort2.Checked Then
      StrOptionEnableComPort2 = "1"
    ElseIf CheckBoxKeyComPort2.Checked = False Then
      StrOptionEnableComPort2 = "0"
    End If
    StrOptionComPort2 = ComboBoxKeyComPort2.Text

    Try
      ' The file is deleted and rebuilt line by line; a failed delete, such as a missing file, is
      ' only shown and the lines are still appended.
      My.Computer.FileSystem.DeleteFile(Application.StartupPath & StrSaveMainOptionsPath)
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try

    ' Builds one line per pass from 1 to OPTIONS_MAX; element 0 of strMainSetting is never
    ' written.
    i = 1
    Do
      Select Case i
        Case OPTION_SOUND_OUTPUT
          strMainSetting(i) = "SND_OUTPUT=" & StrOptionSoundOutput
        Case OPTION_SOUND_INPUT
          strMainSetting(i) = "SND_INPUT=" & StrOptionSoundInput
        Case OPTION_SOUND_MONITOR_ON
          strMainSetting(i) = "SND_MONITOR_ON=" & StrOptionSoundMonitorOn
        Case OPTION_SOUND_OUTPUT_MONITOR
          strMainSetting(i) = "SND_OUTPUT_MONITOR=" & StrOptionSoundOutputMonitor
        Case OPTION_COM_PORT
          strMainSetting(i) = "COM_PORT=" & StrOptionComPort
        Case OPTION_CTS_OR_DSR
          strMainSetting(i) = "CTS_OR_DSR=" & StrOptionCtsOrDsr
        Case OPTION_KEYING_TYPE
          strMainSetting(i) = "KEYING_TYPE=" & StrOptionKeyingType
        Case OPTION_SOUND_LOOPBACK
          strMainSetting(i) = "SND_LOOPBACK=" & StrOptionSoundLoopback
        Case OPTION_SOUND_LOOPBACK_ST_OR_MONO
          strMainSetting(i) = "SND_LOOPBACK_ST_OR_MONO=" & StrOptionSoundLoopbackStOrMono
        Case OPTION_TONE_SETMAIN_TYPE
          strMainSetting(i) = "TONE_SETMAIN_TYPE=" & StrOptionToneTypeMain
        Case OPTION_TONE_SETMAIN_FREEQUENCY
          ' & formats the Decimal with the current culture, matching the Convert.ToDecimal call
          ' that reads it back on load.
          strMainSetting(i) = "TONE_SETMAIN_FREEQUENCY=" & StrOptionToneFreequencyMain
        Case OPTION_TONE_SETMAIN_GAIN
          strMainSetting(i) = "TONE_SETMAIN_GAIN=" & StrOptionToneGainMain
        Case OPTION_TONE_SET1_NAME
          strMainSetting(i) = "TONE_SET1_NAME=" & StrOptionToneSet1Name
        Case OPTION_TONE_SET1_TYPE
          strMainSetting(i) = "TONE_SET1_TYPE=" & StrOptionToneTypeSet1
        Case OPTION_TONE_SET1_FREEQUENCY
          strMainSetting(i) = "TONE_SET1_FREEQUENCY=" & StrOptionToneFreequencySet1
        Case OPTION_TONE_SET1_GAIN
          strMainSetting(i) = "TONE_SET1_GAIN=" & StrOptionToneGainSet1
        Case OPTION_TONE_SET2_NAME
          strMainSetting(i) = "TONE_SET2_NAME=" & StrOptionToneSet2Name
        Case OPTION_TONE_SET2_TYPE
          strMainSetting(i) = "TONE_SET2_TYPE=" & StrOptionToneTypeSet2
        Case OPTION_TONE_SET2_FREEQUENCY
          strMainSetting(i) = "TONE_SET2_FREEQUENCY=" & StrOptionToneFreequencySet2
        Case OPTION_TONE_SET2_GAIN
          strMainSetting(i) = "TONE_SET2_GAIN=" & StrOptionToneGainSet2
        Case OPTION_TONE_SET3_NAME
          strMainSetting(i) = "TONE_SET3_NAME=" & StrOptionToneSet3Name
        Case OPTION_TONE_SET3_TYPE
          strMainSetting(i) = "TONE_SET3_TYPE=" & StrOptionToneTypeSet3
        Case OPTION_TONE_SET3_FREEQUENCY
          strMainSetting(i) = "TONE_SET3_FREEQUENCY=" & StrOptionToneFreequencySet3
        Case OPTION_TONE_SET3_GAIN
          strMainSetting(i) = "TONE_SET3_GAIN=" & StrOptionToneGainSet3
        Case OPTION_TONE_SET4_NAME
          strMainSetting(i) = "TONE_SET4_NAME=" & StrOptionToneSet4Name
        Case OPTION_TONE_SET4_TYPE
          strMainSetting(i) = "TONE_SET4_TYPE=" & StrOptionToneTypeSet4
        Case OPTION_TONE_SET4_FREEQUENCY
          strMainSetting(i) = "TONE_SET4_FREEQUENCY=" & StrOptionToneFreequencySet4
        Case OPTION_TONE_SET4_GAIN
          strMainSetting(i) = "TONE_SET4_GAIN=" & StrOptionToneGainSet4
        Case OPTION_TONE_SET5_NAME
          strMainSetting(i) = "TONE_SET5_NAME=" & StrOptionToneSet5Name
        Case OPTION_TONE_SET5_TYPE
          strMainSetting(i) = "TONE_SET5_TYPE=" & StrOptionToneTypeSet5
        Case OPTION_TONE_SET5_FREEQUENCY
          strMainSetting(i) = "TONE_SET5_FREEQUENCY=" & StrOptionToneFreequencySet5
        Case OPTION_TONE_SET5_GAIN
          strMainSetting(i) = "TONE_SET5_GAIN=" & StrOptionToneGainSet5
        Case OPTION_TONE_SET_MEMORY
          strMainSetting(i) = "TONE_SET_MEMORY=" & StrOptionToneSetMemory
        Case OPTION_ENABLE_COM_PORT2
          strMainSetting(i) = "ENABLE_COM_PORT2=" & StrOptionEnableComPort2
        Case OPTION_COM_PORT2
          strMainSetting(i) = "COM_PORT2=" & StrOptionComPort2
      End Select

      Try
        ' Each pass opens the file, appends one CRLF-terminated line and closes it; a failure is
        ' shown and the loop continues with the next option.
        My.Computer.FileSystem.WriteAllText(Application.StartupPath & StrSaveMainOptionsPath, strMainSetting(i) & vbCrLf, True)
      Catch ex As Exception
        MsgBox(ex.Message)
      End Try

      If i = OPTIONS_MAX Then
        ' Starting this timer leads to the saved dialog and then to the form's disposal, so both
        ' callers shown here, FormClosing and the End menu item, end with the form disposed about
        ' a second after the dialog appears.
        TimerFileSaved.Enabled = True
        Exit Sub
      End If

      i = i + 1
    Loop

  End Sub

  ''' <summary>
  ''' Keyboard press on the focused key button. It starts the tone and, when port 2 is enabled,
  ''' raises the port-2 output paired with the chosen input line. The players exist only between Key
  ''' On and Key Off, which is also the span in which ButtonKey is enabled.
  ''' </summary>
  Private Sub ButtonKey_KeyDown(sender As Object, e As KeyEventArgs) Handles ButtonKey.KeyDown

    ' CTS mode drives RTS on port 2 and DSR mode drives DTR, the same pairing used by the serial
    ' keying handlers.
    If CheckBoxKeyComPort2.Checked = True And RadioButtonComCts.Checked = True Then
      SerialPortKey2.RtsEnable = True
    ElseIf CheckBoxKeyComPort2.Checked = True And RadioButtonComDsr.Checked = True Then
      SerialPortKey2.DtrEnable = True
    End If
    If CheckBoxCrossSoundDevice.Checked = True Then
      waveOutToneMonitor.Play()
      waveOutTone.Play()
    Else
      waveOutTone.Play()
    End If
    ' Blue marks the key as down; the release handlers restore SystemColors.Control.
    ButtonKey.BackColor = Color.Blue

  End Sub

  ''' <summary>
  ''' Key On. It opens the serial key port when serial keying is chosen and port 2 when enabled,
  ''' configures the generators from the controls and builds fresh players on the chosen devices.
  ''' Only the transition to checked does anything; the opposite side is handled by
  ''' RadioButtonKeyOff.
  ''' </summary>
  Private Sub RadioButtonKeyOn_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonKeyOn.CheckedChanged

    If RadioButtonKeyOn.Checked = True Then

      If RadioButtonKeyingSerial.Checked Then
        ' In VB a string compared with = to Nothing is treated as "", so this catches an empty
        ' port name.
        If ComboBoxKeyComPort.Text = Nothing Then
          MsgBox("シリアルポート名が空白です。", MsgBoxStyle.Critical, "Error")
          ComboBoxKeyComPort.Select()
        ElseIf ComboBoxKeyComPort.Text <> Nothing Then
          ' The port is closed and reopened so that a port name changed since the last Key On
          ' takes effect. A port that fails to open is reported and left closed.
          If SerialPortKey.IsOpen = True Then
            Try
              SerialPortKey.Close()
            Catch
            End Try
          End If
          If SerialPortKey.IsOpen = False Then
            Try
              SerialPortKey.PortName = ComboBoxKeyComPort.SelectedItem.ToString
              SerialPortKey.Open()
              ' The port combo stays locked while the port is open; Key Off re-enables it after
              ' closing the port.
              ComboBoxKeyComPort.Enabled = False
              ' Serial keying is driven both by this polling timer and by the PinChanged event;
              ' Key Off stops the timer before closing the port.
              TimerKeyingComPort.Start()
            Catch ex As Exception
              MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
            End Try
          End If
        End If
      ElseIf RadioButtonKeyingButton.Checked Then
        'IO NoApply
      End If

      If CheckBoxKeyComPort2.Checked = True Then
        If ComboBoxKeyComPort2.Text = Nothing Then
          MsgBox("シリアルポート名が空白です。", MsgBoxStyle.Critical, "Error")
          ComboBoxKeyComPort2.Select()
        ElseIf ComboBoxKeyComPort2.Text <> Nothing Then
          If SerialPortKey2.IsOpen = True Then
            Try
              SerialPortKey2.Close()
            Catch
            End Try
          End If
          If SerialPortKey2.IsOpen = False Then
            Try
              SerialPortKey2.PortName = ComboBoxKeyComPort2.SelectedItem.ToString
              SerialPortKey2.Open()
              ComboBoxKeyComPort2.Enabled = False
            Catch ex As Exception
              MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
            End Try
          End If
        End If
      End If
      ' Locked while keyed on because Key Off decides from this box whether a monitor player
      ' exists to dispose, so the box must keep the value it has at this point.
      CheckBoxCrossSoundDevice.Enabled = False
      ' Enabling the key button here, and disabling it at Key Off, marks the keyed-on state that
      ' RadioButtonKeyOff checks before releasing anything.
      ButtonKey.Enabled = True

      ' Texts must match the combo's item strings exactly; an unmatched text leaves the
      ' generator's type from the previous run.
      Select Case ComboBoxKeyToneType.Text
        Case "Sin（正弦波）"
          sg.Type = SampleProviders.SignalGeneratorType.Sin
        Case "Square（矩形波）"
          sg.Type = SampleProviders.SignalGeneratorType.Square
        Case "Triangle（三角波）"
          sg.Type = SampleProviders.SignalGeneratorType.Triangle
        Case "SawTooth（鋸波）"
          sg.Type = SampleProviders.SignalGeneratorType.SawTooth
        Case "White（ホワイトノイズ）"
          sg.Type = SampleProviders.SignalGeneratorType.White
        Case "Pink（ピンクノイズ）"
          sg.Type = SampleProviders.SignalGeneratorType.Pink
        Case "Sweep（スウィープ正弦波）"
          ' With a 600 Hz setting the sweep runs between 600 Hz and 300 Hz over the 15 seconds set
          ' below.
          sg.Type = SampleProviders.SignalGeneratorType.Sweep
          'StartとEndの周波数 の指定（試験稼働)
          sg.FrequencyEnd = Convert.ToDouble(NumericUpDownKeyFrequency.Value / 2)
          'StartとEndの時間差の指定（15秒）
          sg.SweepLengthSecs = 15
      End Select


      ' Track bar steps of 0.1: a value of 5 gives gain 0.5, and 10 gives 1.0.
      sg.Gain = TrackBarToneGain.Value * 0.1
      ' Set at every Key On so the generator starts from the current control value;
      ' NumericUpDownKeyFrequency_ValueChanged keeps it current afterwards.
      sg.Frequency = Convert.ToDouble(NumericUpDownKeyFrequency.Value)

      ' The monitor generator is configured only when a second device is in use; otherwise it
      ' keeps its earlier settings and no player reads it.
      If CheckBoxCrossSoundDevice.Checked = True Then
        Select Case ComboBoxKeyToneType.Text
          Case "Sin（正弦波）"
            sgMonitor.Type = SampleProviders.SignalGeneratorType.Sin
          Case "Square（矩形波）"
            sgMonitor.Type = SampleProviders.SignalGeneratorType.Square
          Case "Triangle（三角波）"
            sgMonitor.Type = SampleProviders.SignalGeneratorType.Triangle
          Case "SawTooth（鋸波）"
            sgMonitor.Type = SampleProviders.SignalGeneratorType.SawTooth
          Case "White（ホワイトノイズ）"
            sgMonitor.Type = SampleProviders.SignalGeneratorType.White
          Case "Pink（ピンクノイズ）"
            sgMonitor.Type = SampleProviders.SignalGeneratorType.Pink
          Case "Sweep（スウィープ正弦波）"
            sgMonitor.Type = SampleProviders.SignalGeneratorType.Sweep
            'StartとEndの周波数 の指定（試験稼働)
            sgMonitor.FrequencyEnd = Convert.ToDouble(NumericUpDownKeyFrequency.Value / 2)
            'StartとEndの時間差の指定（15秒）
            sgMonitor.SweepLengthSecs = 15
        End Select

        sgMonitor.Gain = TrackBarToneGain.Value * 0.1
        sgMonitor.Frequency = Convert.ToDouble(NumericUpDownKeyFrequency.Value)

        ' DeviceNumber equals the combo index because FormMain_Load adds devices in waveOut order;
        ' with nothing selected the index is -1, which NAudio treats as the default device mapper.
        waveOutTone = New WaveOutEvent() With {
          .DeviceNumber = ComboBoxOutputDevice.SelectedIndex
        }

        waveOutToneMonitor = New WaveOutEvent() With {
          .DeviceNumber = ComboBoxOutputDeviceJumper.SelectedIndex
        }

        ' Init only prepares the players; sound starts when a key-down handler, the polling timer
        ' or PinChanged calls Play.
        waveOutTone.Init(New SampleProviders.SampleToWaveProvider(sg))
        waveOutToneMonitor.Init(New SampleProviders.SampleToWaveProvider(sgMonitor))

      ElseIf CheckBoxCrossSoundDevice.Checked = False Then
        ' Without the cross-device box only the main player is built, and waveOutToneMonitor is
        ' left as it was.
        waveOutTone = New WaveOutEvent() With {
          .DeviceNumber = ComboBoxOutputDevice.SelectedIndex
        }
        waveOutTone.Init(New SampleProviders.SampleToWaveProvider(sg))
      End If

    End If

  End Sub

  ''' <summary>
  ''' Key Off. It stops serial keying, closes the ports, unlocks the controls locked at Key On and
  ''' disposes the players. It acts only when the radio button becomes checked while ButtonKey is
  ''' enabled, that is while keyed on, so the many handlers that select Key Off to force a rebuild
  ''' do nothing when keying is already off.
  ''' </summary>
  Private Sub RadioButtonKeyOff_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonKeyOff.CheckedChanged

    ' Static, so it keeps its value between calls; it is False only until the first event, which
    ' is skipped.
    Static flTriggerOff As Boolean = False

    If flTriggerOff = True And RadioButtonKeyOff.Checked = True And ButtonKey.Enabled = True Then

      ' Serial keying stops first, so no tick reads a closed port or reaches a disposed player.
      TimerKeyingComPort.Stop()
      If SerialPortKey.IsOpen = True Then
        Try
          SerialPortKey.Close()
          ComboBoxKeyComPort.Enabled = True
        Catch
        End Try
      End If
      If CheckBoxKeyComPort2.Checked = True Then
        If SerialPortKey2.IsOpen = True Then
          Try
            SerialPortKey2.Close()
            ComboBoxKeyComPort2.Enabled = True
          Catch
          End Try
        End If
      End If
      CheckBoxCrossSoundDevice.Enabled = True
      ButtonKey.Enabled = False


      ' The player is set to Nothing after disposal, and the next Key On builds a new one.
      waveOutTone.Stop()
      waveOutTone.Dispose()
      waveOutTone = Nothing

      ' The monitor player exists only when the box was checked at Key On, and the box cannot
      ' change while keyed on.
      If CheckBoxCrossSoundDevice.Checked = True Then
        waveOutToneMonitor.Stop()
        waveOutToneMonitor.Dispose()
        waveOutToneMonitor = Nothing
      End If
    ElseIf flTriggerOff = False Then       '初回起動時に一度だけはOFFイベントに進入させない
      flTriggerOff = True
    End If

  End Sub

  ''' <summary>
  ''' Key release. It drops the port-2 line raised on press and pauses rather than disposes the
  ''' players, so the next press resumes them without rebuilding.
  ''' </summary>
  Private Sub ButtonKey_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonKey.KeyUp

    If CheckBoxKeyComPort2.Checked = True And RadioButtonComCts.Checked = True Then
      SerialPortKey2.RtsEnable = False
    ElseIf CheckBoxKeyComPort2.Checked = True And RadioButtonComDsr.Checked = True Then
      SerialPortKey2.DtrEnable = False
    End If

    If CheckBoxCrossSoundDevice.Checked = True Then
      waveOutToneMonitor.Pause()
      waveOutTone.Pause()
    Else
      waveOutTone.Pause()
    End If
    ButtonKey.BackColor = SystemColors.Control

  End Sub

  ''' <summary>
  ''' Fills the port and device lists before loading options, since PlLoadOptions and the Text
  ''' assignments at the end select entries from them.
  ''' </summary>
  Private Sub FormMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' Port names as the system reports them; the lists are built only here, so ports attached
    ' later appear only after the form is loaded again.
    Dim portNames As String() = SerialPort.GetPortNames()
    Dim portName As String
    Dim comportNames1 As String()
    Dim portName1 As String

    '*****************************
    '*** COMポートの初期設定（#1）
    '******************************

    'ポートの全てのポート名を1つずつ処理する
    ComboBoxKeyComPort.Items.Clear()
    For Each portName In portNames
      ComboBoxKeyComPort.Items.Add(portName)
    Next

    If ComboBoxKeyComPort.Items.Count > 0 Then
    End If

    '*****************************
    '*** COMポートの初期設定（#2）
    '******************************

    comportNames1 = SerialPort.GetPortNames()

    'ポートの全てのポート名を1つずつ処理する
    ComboBoxKeyComPort2.Items.Clear()
    For Each portName1 In comportNames1
      ComboBoxKeyComPort2.Items.Add(portName1)
    Next

    If ComboBoxKeyComPort2.Items.Count > 0 Then
    End If


    '****************************************
    '*** サウンド入出力ポートの初期設定
    '****************************************
    'OutputDeviceの設定
    ComboBoxOutputDevice.DropDownStyle = ComboBoxStyle.DropDownList
    ' Items are WaveOutCapabilities structures whose ProductName is displayed, and the item at
    ' index i is waveOut device i, which Key On and Play rely on when they use SelectedIndex as
    ' the device number.
    ComboBoxOutputDevice.DisplayMember = "ProductName"
    ComboBoxOutputDevice.BeginUpdate()
    ComboBoxOutputDevice.Items.Clear()

    If WaveOut.DeviceCount > 0 Then
      For i As Integer = 0 To WaveOut.DeviceCount - 1
        ComboBoxOutputDevice.Items.Add(WaveOut.GetCapabilities(i))
      Next
    Else
    End If
    ComboBoxOutputDevice.EndUpdate()

    '//////////////////////////////////////
    '// InputDeviceの設定
    '//////////////////////////////////////
    ComboBoxInputDevice.DropDownStyle = ComboBoxStyle.DropDownList
    ComboBoxInputDevice.DisplayMember = "ProductName"
    ComboBoxInputDevice.BeginUpdate()
    ComboBoxInputDevice.Items.Clear()

    ' The Record handler uses this SelectedIndex as the WaveInEvent device number and reads
    ' Channels from the selected WaveInCapabilities.
    If WaveInEvent.DeviceCount > 0 Then
      For i As Integer = 0 To WaveInEvent.DeviceCount - 1
        ComboBoxInputDevice.Items.Add(WaveInEvent.GetCapabilities(i))
      Next
    Else
    End If
    ComboBoxInputDevice.EndUpdate()

    '//////////////////////////////////////
    '// OutputDeviceJumpの設定
    '//////////////////////////////////////
    ComboBoxOutputDeviceJumper.DropDownStyle = ComboBoxStyle.DropDownList
    ' Same waveOut device list, used for the monitor player, for playback with the cross-device
    ' box checked, and by name for loopback capture.
    ComboBoxOutputDeviceJumper.DisplayMember = "ProductName"
    ComboBoxOutputDeviceJumper.BeginUpdate()
    ComboBoxOutputDeviceJumper.Items.Clear()

    If WaveOut.DeviceCount > 0 Then
      For i As Integer = 0 To WaveOut.DeviceCount - 1
        ComboBoxOutputDeviceJumper.Items.Add(WaveOut.GetCapabilities(i))
      Next
    Else
    End If
    ComboBoxOutputDeviceJumper.EndUpdate()

    '***************************
    '前回終了時のオプションを読込み
    '***************************
    PlLoadOptions()

    ' With the DropDownList style, assigning Text selects the item whose displayed name matches,
    ' which is how the saved product names restore the device choices.
    ComboBoxOutputDevice.Text = StrOptionSoundOutput
    ComboBoxInputDevice.Text = StrOptionSoundInput
    ComboBoxOutputDeviceJumper.Text = StrOptionSoundOutputMonitor

  End Sub

  '********************************
  '**************Talk Throughボタン
  '*********************************
  Private Sub ButtonKey_Click(sender As Object, e As EventArgs) Handles ButtonKey.Click

  End Sub

  ''' <summary>
  ''' Mouse form of the key press, identical to ButtonKey_KeyDown; keying uses the down and up
  ''' events because Click fires only after release.
  ''' </summary>
  Private Sub ButtonKey_MouseDown(sender As Object, e As MouseEventArgs) Handles ButtonKey.MouseDown

    If CheckBoxKeyComPort2.Checked = True And RadioButtonComCts.Checked = True Then
      SerialPortKey2.RtsEnable = True
    ElseIf CheckBoxKeyComPort2.Checked = True And RadioButtonComDsr.Checked = True Then
      SerialPortKey2.DtrEnable = True
    End If

    If CheckBoxCrossSoundDevice.Checked = True Then
      waveOutToneMonitor.Play()
      waveOutTone.Play()
    Else
      waveOutTone.Play()
    End If
    ButtonKey.BackColor = Color.Blue

  End Sub

  ''' <summary>
  ''' Mouse release, the same as ButtonKey_KeyUp.
  ''' </summary>
  Private Sub ButtonKey_MouseUp(sender As Object, e As MouseEventArgs) Handles ButtonKey.MouseUp

    If CheckBoxKeyComPort2.Checked = True And RadioButtonComCts.Checked = True Then
      SerialPortKey2.RtsEnable = False
    ElseIf CheckBoxKeyComPort2.Checked = True And RadioButtonComDsr.Checked = True Then
      SerialPortKey2.DtrEnable = False
    End If

    If CheckBoxCrossSoundDevice.Checked = True Then
      waveOutToneMonitor.Pause()
      waveOutTone.Pause()
    Else
      waveOutTone.Pause()
    End If
    ButtonKey.BackColor = SystemColors.Control

  End Sub

  ''' <summary>
  ''' Changes the main generator's type at once for the four periodic shapes; the noise and sweep
  ''' types take effect at the next Key On, which this forces by selecting Key Off.
  ''' </summary>
  Private Sub ComboBoxKeyToneType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles ComboBoxKeyToneType.SelectedIndexChanged

    Select Case ComboBoxKeyToneType.Text
      Case "Sin（正弦波）"
        sg.Type = SampleProviders.SignalGeneratorType.Sin
      Case "Square（矩形波）"
        sg.Type = SampleProviders.SignalGeneratorType.Square
      Case "Triangle（三角波）"
        sg.Type = SampleProviders.SignalGeneratorType.Triangle
      Case "SawTooth（鋸波）"
        sg.Type = SampleProviders.SignalGeneratorType.SawTooth
    End Select

    RadioButtonKeyOff.Checked = True

  End Sub

  ''' <summary>
  ''' ValueChanged also fires when code sets the value, as tone-set loading does, so the generators
  ''' follow every frequency change, even during a tone. The sweep end stays at half the frequency:
  ''' 800 Hz gives 400 Hz.
  ''' </summary>
  Private Sub NumericUpDownKeyFrequency_ValueChanged(sender As Object, e As EventArgs) _
      Handles NumericUpDownKeyFrequency.ValueChanged


    sg.Frequency = Convert.ToDouble(NumericUpDownKeyFrequency.Value)
    sg.FrequencyEnd = Convert.ToDouble(NumericUpDownKeyFrequency.Value / 2)


    ' The monitor generator is updated only while the second device is in use; Key On sets it
    ' fully otherwise.
    If CheckBoxCrossSoundDevice.Checked = True Then
      sgMonitor.Frequency = Convert.ToDouble(NumericUpDownKeyFrequency.Value)
      sgMonitor.FrequencyEnd = Convert.ToDouble(NumericUpDownKeyFrequency.Value / 2)
    End If

  End Sub

  Private Sub ComboBoxInputDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles ComboBoxInputDevice.SelectedIndexChanged


  End Sub

  ''' <summary>
  ''' A new main device needs new players, so keying is turned off and the next Key On opens the
  ''' selected device.
  ''' </summary>
  Private Sub ComboBoxOutputDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles ComboBoxOutputDevice.SelectedIndexChanged

    RadioButtonKeyOff.Checked = True

  End Sub

  ''' <summary>
  ''' Decodes 16-bit little-endian PCM two bytes at a time, then appends the raw block to bw. The
  ''' loop runs index up to BytesRecorded inclusive; the step that reaches BytesRecorded exits
  ''' without reading past the recorded data.
  ''' </summary>
  Private Sub waveIn_DataAvailable(ByVal sender As Object, ByVal e As WaveInEventArgs) Handles waveIn.DataAvailable

    Dim sample As Short '// 16ビットのサンプル
    Dim sample32 As Integer '// 正規化した32ビットのサンプル
    Dim index As Integer

    For index = 0 To e.BytesRecorded Step 2 '//全てのサンプル(2バイトずつ)
      ' For bytes 0x34 then 0x12 the sample is 0x1234, which is 4660, with the second byte as the
      ' high half.
      If index < e.BytesRecorded Then
        '// bufferは 8ビットなので、16ビット幅にする
        sample = CShort((e.Buffer(index + 1) << 8) Or _
                        e.Buffer(index + 0))
        '// 32768（16ビット範囲）で割って-1と1の間に、正規化する
        sample32 = CInt(sample / 32768.0F)
        ProcessSample(sample)

      ElseIf index = e.BytesRecorded Then

        Exit For
      End If

    Next
    bw.AddSamples(e.Buffer, 0, e.BytesRecorded)

  End Sub

  '// 録音継続停止
  Private Sub waveIn_RecordingStopped(ByVal sender As Object, ByVal e As StoppedEventArgs) Handles waveIn.RecordingStopped

  End Sub


  ''' <summary>
  ''' Polling form of SerialPortKey_PinChanged at a 3 ms interval, run from the serial Key On to Key
  ''' Off. It uses Stop rather than Pause when the line drops.
  ''' </summary>
  Private Sub TimerKeyingComPort_Tick(sender As Object, e As EventArgs) Handles TimerKeyingComPort.Tick

    ' Each tick rereads the selected input line and reapplies the whole key state, so a change
    ' that PinChanged missed is caught within one tick. With port 2 enabled, its RTS (in CTS mode)
    ' or DTR (in DSR mode) follows the line; when port 2 is disabled the tests fall through to the
    ' branches that drive only the tone and the key colour.
    If RadioButtonComCts.Checked Then
      If SerialPortKey.CtsHolding = True And CheckBoxKeyComPort2.Checked = True Then
        SerialPortKey2.RtsEnable = True
        waveOutTone.Play()
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Play()
        End If
        ButtonKey.BackColor = Color.Blue
      ElseIf SerialPortKey.CtsHolding = False And CheckBoxKeyComPort2.Checked = True Then
        SerialPortKey2.RtsEnable = False
        waveOutTone.Stop()
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Stop()
        End If
        ButtonKey.BackColor = SystemColors.Control
      ElseIf SerialPortKey.CtsHolding = True Then
        waveOutTone.Play()
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Play()
        End If
        ButtonKey.BackColor = Color.Blue
      ElseIf SerialPortKey.CtsHolding = False Then
        waveOutTone.Stop()
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Stop()
        End If
        ButtonKey.BackColor = SystemColors.Control
      End If
    ElseIf RadioButtonComDsr.Checked Then
      ' DSR mode repeats the CTS branches, with DtrEnable on port 2.
      If SerialPortKey.DsrHolding = True And CheckBoxKeyComPort2.Checked = True Then
        SerialPortKey2.DtrEnable = True
        waveOutTone.Play()
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Play()
        End If
        ButtonKey.BackColor = Color.Blue
      ElseIf SerialPortKey.DsrHolding = False And CheckBoxKeyComPort2.Checked = True Then
        SerialPortKey2.DtrEnable = False
        waveOutTone.Stop()
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Stop()
        End If
        ButtonKey.BackColor = SystemColors.Control
      ElseIf SerialPortKey.DsrHolding = True Then
        waveOutTone.Play()
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Play()
        End If
        ButtonKey.BackColor = Color.Blue
      ElseIf SerialPortKey.DsrHolding = False Then
        waveOutTone.Stop()
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Stop()
        End If
        ButtonKey.BackColor = SystemColors.Control
      End If

    End If

  End Sub

  ''' <summary>
  ''' Switching keying mode forces Key Off, which stops the polling timer and closes any open serial
  ''' port before the next Key On applies the new mode.
  ''' </summary>
  Private Sub RadioButtonKeyingButton_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonKeyingButton.CheckedChanged

    RadioButtonKeyOff.Checked = True

  End Sub

  ''' <summary>
  ''' Same as for button keying: every mode change passes through Key Off.
  ''' </summary>
  Private Sub RadioButtonKeyingSerial_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonKeyingSerial.CheckedChanged

    RadioButtonKeyOff.Checked = True

  End Sub

  Private Sub CheckBoxCrossSoundDevice_CheckedChanged(sender As Object, e As EventArgs) _
      Handles CheckBoxCrossSoundDevice.CheckedChanged

    RadioButtonKeyOff.Checked = True

    ' The box also drives loopback recording: with a second device in use, Record captures that
    ' device's output instead of the microphone, and the device's combo becomes selectable.
    If CheckBoxCrossSoundDevice.Checked = False Then
      ComboBoxOutputDeviceJumper.Enabled = False
      CheckBoxSoundLoopback.Checked = False
    ElseIf CheckBoxCrossSoundDevice.Checked = True Then
      ComboBoxOutputDeviceJumper.Enabled = True
      CheckBoxSoundLoopback.Checked = True
    End If

  End Sub

  Private Sub ComboBoxOutputDeviceJumper_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles ComboBoxOutputDeviceJumper.SelectedIndexChanged

    ' A new monitor device needs new players, so keying is turned off.
    RadioButtonKeyOff.Checked = True

  End Sub

  Private Sub TrackBarToneGain_Scroll(sender As Object, e As EventArgs) Handles TrackBarToneGain.Scroll

    ' Scroll fires only when the user moves the track bar, not when code sets Value, so a tone-set
    ' switch changes the generator gain only at the next Key On. Gain is the value times 0.1: 7
    ' gives 0.7.
    sg.Gain = TrackBarToneGain.Value * 0.1
    If CheckBoxCrossSoundDevice.Checked Then

      sgMonitor.Gain = TrackBarToneGain.Value * 0.1

    End If

  End Sub

  ''' <summary>
  ''' Serial keying: a level change on CTS or DSR of the key port starts or pauses the tone.
  ''' SerialPort raises PinChanged on a worker thread, so the event is handed to the UI thread,
  ''' where it does nothing once Key Off has closed the port and disposed the players.
  ''' </summary>
  Private Sub SerialPortKey_PinChanged(sender As Object,
    e As IO.Ports.SerialPinChangedEventArgs) Handles SerialPortKey.PinChanged

    ' BeginInvoke queues this same handler on the UI thread with the original arguments and
    ' returns without waiting, so the serial worker thread is not blocked.
    If InvokeRequired Then
      BeginInvoke(New SerialPinChangedEventHandler(AddressOf SerialPortKey_PinChanged), sender, e)
      Exit Sub
    ElseIf SerialPortKey.IsOpen = False Then
      Exit Sub
    End If

    ' The handler reads the current holding state rather than the event type, so any pin event,
    ' such as a DSR change while CTS mode is selected, just reapplies the CTS state.
    If RadioButtonComCts.Checked Then
      If SerialPortKey.CtsHolding = True And CheckBoxKeyComPort2.Checked = True Then
        ' Port 2 follows the key: RTS goes high with CTS here and drops in the branch below when
        ' CTS drops.
        SerialPortKey2.RtsEnable = True
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Play()
          waveOutTone.Play()
        Else
          waveOutTone.Play()
        End If
        ButtonKey.BackColor = Color.Blue
      ElseIf SerialPortKey.CtsHolding = False And CheckBoxKeyComPort2.Checked = True Then
        SerialPortKey2.RtsEnable = False
        If CheckBoxCrossSoundDevice.Checked = True Then
          ' Pause keeps the players initialized, so the next Play resumes without a rebuild.
          waveOutToneMonitor.Pause()
          waveOutTone.Pause()
        Else
          waveOutTone.Pause()
        End If
        ButtonKey.BackColor = SystemColors.Control
      ElseIf SerialPortKey.CtsHolding = True Then
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Play()
          waveOutTone.Play()
        Else
          waveOutTone.Play()
        End If
        ButtonKey.BackColor = Color.Blue
      ElseIf SerialPortKey.CtsHolding = False Then
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Pause()
          waveOutTone.Pause()
        Else
          waveOutTone.Pause()
        End If
        ButtonKey.BackColor = SystemColors.Control
      End If
    ElseIf RadioButtonComDsr.Checked = True Then
      ' DSR mode repeats the CTS logic, with DtrEnable on port 2.
      If SerialPortKey.DsrHolding = True And CheckBoxKeyComPort2.Checked = True Then
        SerialPortKey2.DtrEnable = True
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Play()
          waveOutTone.Play()
        Else
          waveOutTone.Play()
        End If
        ButtonKey.BackColor = Color.Blue
      ElseIf SerialPortKey.DsrHolding = False And CheckBoxKeyComPort2.Checked = True Then
        SerialPortKey2.DtrEnable = False
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Pause()
          waveOutTone.Pause()
        Else
          waveOutTone.Pause()
        End If
        ButtonKey.BackColor = SystemColors.Control
      ElseIf SerialPortKey.DsrHolding = True Then
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Play()
          waveOutTone.Play()
        Else
          waveOutTone.Play()
        End If
        ButtonKey.BackColor = Color.Blue
      ElseIf SerialPortKey.DsrHolding = False Then
        If CheckBoxCrossSoundDevice.Checked = True Then
          waveOutToneMonitor.Pause()
          waveOutTone.Pause()
        Else
          waveOutTone.Pause()
        End If
        ButtonKey.BackColor = SystemColors.Control
      End If
    End If

  End Sub


  Private Sub FormMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    ' Cancelling keeps the form open while PlSaveOptions writes the file and starts
    ' TimerFileSaved; the timer's second tick then disposes the form.
    e.Cancel = True

    PlSaveOptions()

  End Sub

  Private Sub Ton2OscillatorToolStripMenuItem_Click(sender As Object, e As EventArgs) _
      Handles Ton2OscillatorToolStripMenuItem.Click

    DialogAbout.ShowDialog()

  End Sub

  Private Sub EndXToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EndXToolStripMenuItem.Click

    ' Exits by the same route as closing the window: save, show the saved dialog, and let the
    ' timer dispose the form.
    PlSaveOptions()

  End Sub

  Private Sub FormMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    ' The saved dialog is shown modeless by TimerFileSaved, so it is disposed here along with the
    ' form.
    DialogFileSaved.Dispose()

  End Sub

  ''' <summary>
  ''' Two-tick sequence after a save. The first tick centres DialogFileSaved over the form and shows
  ''' it, then switches to a 1000 ms interval; the next tick disposes the form and stops the timer.
  ''' The static flag records which tick is due.
  ''' </summary>
  Private Sub TimerFileSaved_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles TimerFileSaved.Tick

    Static flInterval As Boolean = False

    If flInterval = False Then
      ' For a form at Left 100 and Width 800 and a dialog 200 wide, Left becomes 100 + (800 - 200)
      ' / 2 = 400; Top is worked out the same way.
      DialogFileSaved.Left = Me.Left + (Me.Width - DialogFileSaved.Width) / 2
      DialogFileSaved.Top = Me.Top + (Me.Height - DialogFileSaved.Height) / 2
      DialogFileSaved.Show()
      flInterval = True
      TimerFileSaved.Interval = 1000          'Dialog表示後は一秒間隔で繰り返し
    ElseIf flInterval = True Then
      Me.Dispose()
      flInterval = False
      TimerFileSaved.Enabled = False
    End If

  End Sub

  Private Sub OnlineManualMToolStripMenuItem_Click(sender As Object, e As EventArgs) _
      Handles OnlineManualMToolStripMenuItem.Click

    'Onlineマニュアルのinstance（インスタンス）の作成
    Process.Start(ONLINE_MANUAL_URL)

  End Sub

  Private Sub ButtonSoundRecord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSoundRecord.Click

    ' Record starts only from idle. The button fore colours serve as state flags: ControlText
    ' means idle, red means recording and blue means playing. An input device must be selected
    ' even for loopback capture.
    If ButtonSoundRecord.ForeColor <> SystemColors.ControlText Then
      Exit Sub
    End If
    If ButtonSoundPlay.ForeColor <> SystemColors.ControlText Then
      Exit Sub
    End If
    If ComboBoxInputDevice.SelectedIndex < 0 Then
      Exit Sub
    End If

    ' flwaveIn is set only during microphone recording; in loopback mode it stays Nothing, and the
    ' button colour alone blocks a second start.
    If flwaveIn Is Nothing Then
      ' Microphone path: 8000 samples per second of 16-bit PCM with the selected device's channel
      ' count, so a mono device adds 16,000 bytes per second to flrecordingData until Stop.
      If CheckBoxSoundLoopback.Checked = False Then
        'フィルターのかからない録音開始処理
        'waveInイベントの初期設定
        flwaveIn = New WaveInEvent() With {
          .DeviceNumber = ComboBoxInputDevice.SelectedIndex
        }
        '規定サンプリングレートでの録音
        flwaveIn.WaveFormat = New WaveFormat(8000, CType(ComboBoxInputDevice.SelectedItem, WaveInCapabilities).Channels)
        'Create output audio stream
        flrecordingData = New MemoryStream()
        'Get audio stream from waveIn object
        flwriter = New WaveFileWriter(flrecordingData, flwaveIn.WaveFormat)
        'チャンクビュフェアー記録開始
        flwaveIn.StartRecording()
      ElseIf CheckBoxSoundLoopback.Checked = True Then
        '周辺ノイズキャッチ用マイクの初期設定
        ' The monitor device is found by name, since WASAPI does not number devices as waveOut
        ' does. waveOut cuts names to 31 characters.
        cpwaveIn = New WasapiLoopbackCapture(New MMDeviceEnumerator().EnumerateAudioEndPoints(DataFlow.Render, DeviceState.Active).First(
          Function(device) device.FriendlyName.StartsWith(ComboBoxOutputDeviceJumper.Text)))

        ' Mono at 8000 Hz stores 16,000 bytes per second and stereo at 44100 Hz stores 176,400,
        ' all kept in memory until Stop; with neither button checked the capture keeps its own
        ' default format.
        If RadioButtonSoundLoopbackMono.Checked Then
          cpwaveIn.WaveFormat = New WaveFormat(8000, 1)
        ElseIf RadioButtonSoundLoopbackStereo.Checked Then
          cpwaveIn.WaveFormat = New WaveFormat(44100, 2)
        End If
        'Create forLoopBack output audio stream
        cprecordingData = New MemoryStream()
        'Get audio stream from waveIn object
        cpWriter = New WaveFileWriter(cprecordingData, cpwaveIn.WaveFormat)
        'チャンクビュフェアー記録開始
        cpwaveIn.StartRecording()
      End If
      '録音中のマーキング処理
      ButtonSoundRecord.ForeColor = Color.Red
      ' Play, the recorded list and a second Record stay blocked until Stop resets these.
      ButtonSoundRecord.BackColor = Color.LightCoral
      ButtonSoundPlay.Enabled = False
      ButtonSoundStop.Enabled = True
      ButtonOpenRecordedList.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Plays the current recording path on the main device, or on the monitor device when the
  ''' cross-device box is checked, and only while neither playing nor recording. A failure such as
  ''' having no file yet is shown in a message box, and the buttons stay idle because their state
  ''' changes come after Play.
  ''' </summary>
  Private Sub ButtonSoundPlay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSoundPlay.Click

    '再生中でなく、録音中であるかのチェック
    If ButtonSoundPlay.ForeColor <> SystemColors.ControlText Then
      Exit Sub
    End If
    If ButtonSoundRecord.ForeColor <> SystemColors.ControlText Then
      Exit Sub
    End If

    Try
      flreader = New AudioFileReader(StrRecordedDateTimeFileNamePath)
      If CheckBoxCrossSoundDevice.Checked = False Then
        '自分で聞くMonitor再生パスの設定（マイコンからヘッドフォーンアウト）
        flwaveOutPlay = New WaveOut() With {
          .DeviceNumber = ComboBoxOutputDevice.SelectedIndex
        }
      ElseIf CheckBoxCrossSoundDevice.Checked = True Then
        'メインレシーバ用の音声再生パスの設定（オデオ＝＞パワーアンプ）
        flwaveOutPlay = New WaveOut() With {
          .DeviceNumber = ComboBoxOutputDeviceJumper.SelectedIndex
        }
      End If

      flwaveOutPlay.Init(flreader)
      flwaveOutPlay.Play()
      ' The timer polls for the end of the file so the buttons can be reset; Stop disables it when
      ' the user ends playback early.
      TimerSoundPlayBack.Enabled = True

      ButtonSoundRecord.Enabled = False
      ButtonSoundPlay.ForeColor = Color.Blue
      ButtonSoundPlay.BackColor = Color.LightSkyBlue
      ButtonSoundStop.Enabled = True
      ButtonOpenRecordedList.Enabled = False

    Catch ex As Exception
      MsgBox(ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Ends whichever activity the button colours show. Playback is stopped and its player and reader
  ''' released; a recording is stopped and the buffered WAV bytes are written to RecData under a
  ''' name stamped to the second. After a recording, a FileSystemWatcher is set on that file and the
  ''' new path becomes the one Play uses.
  ''' </summary>
  Private Sub ButtonSoundStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSoundStop.Click

    Dim fileName As String

    'MONタンを止めるボタンをクリックした時
    If ButtonSoundPlay.ForeColor = Color.Blue Then

      'Status reset of begining sound play
      ButtonSoundRecord.Enabled = True
      ButtonSoundStop.Enabled = False
      ButtonOpenRecordedList.Enabled = True
      ButtonSoundPlay.ForeColor = SystemColors.ControlText
      ButtonSoundPlay.BackColor = SystemColors.Control
      '再生ボタンを押していた時
      flwaveOutPlay.Stop()
      flwaveOutPlay.Dispose()
      flwaveOutPlay = Nothing
      ' Closing the reader releases the file it held open.
      flreader.Close()
      ' Disabled in the same UI-thread call that cleared the player, so TimerSoundPlayBack_Tick
      ' does not run again against it.
      TimerSoundPlayBack.Enabled = False
      'Rec中に止めるボタンをクリックした時（録音終了）
    ElseIf ButtonSoundRecord.ForeColor = Color.Red Then
      ' File names are stamped to the second, so two recordings stopped in the same second share a
      ' name and the later WriteAllBytes replaces the earlier file.
      If CheckBoxSoundLoopback.Checked = False Then
        ' The capture is stopped and disposed before its buffer is copied to disk.
        flwaveIn.StopRecording()
        flwaveIn.Dispose()
        flwaveIn = Nothing
        'ファイル名の設定
        fileName = "recorded" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".wav"
        'ファイルパス＋ファイル名の設定
        StrRecordedDateTimeFileNamePath = (Application.StartupPath & "\RecData\" & fileName)

        ' An IOException is retried once after closing the playback reader, if any, which may
        ' still hold a file open. A second failure is not caught here.
        Try
          File.WriteAllBytes(StrRecordedDateTimeFileNamePath, flrecordingData.ToArray())
        Catch ex As System.IO.IOException
          flreader?.Close()
          File.WriteAllBytes(StrRecordedDateTimeFileNamePath, flrecordingData.ToArray())
        End Try
      ElseIf CheckBoxSoundLoopback.Checked = True Then
        ' Loopback capture ends the same way, with the file taken from cprecordingData.
        cpwaveIn.StopRecording()
        cpwaveIn.Dispose()
        cpwaveIn = Nothing
        'ファイル名の設定
        fileName = "recorded" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".wav"
        'ファイルパス＋ファイル名の設定
        StrRecordedDateTimeFileNamePath = (Application.StartupPath & "\RecData\" & fileName)

        Try
          ' Same retry rule as the microphone branch: an IOException closes the playback reader,
          ' if any, and the write is tried once more.
          File.WriteAllBytes(StrRecordedDateTimeFileNamePath, cprecordingData.ToArray())
        Catch ex As System.IO.IOException
          flreader?.Close()
          File.WriteAllBytes(StrRecordedDateTimeFileNamePath, cprecordingData.ToArray())
        End Try
      End If
      'Waveファイル書込み監視タイマーイベントの起動
      waveWatcher?.Dispose()
      ' Any watcher from an earlier recording is disposed first, leaving one watcher at a time.
      waveWatcher = New FileSystemWatcher

      waveWatcher.Path = Application.StartupPath & "\RecData"
      ' The filter is the bare file name, so only the file just written is reported; LastWrite
      ' limits Changed events to content writes.
      waveWatcher.Filter = fileName
      waveWatcher.NotifyFilter = NotifyFilters.LastWrite
      waveWatcher.IncludeSubdirectories = False

      ' With SynchronizingObject set to the form, the watcher's events are marshalled to the UI
      ' thread.
      waveWatcher.SynchronizingObject = Me

      AddHandler waveWatcher.Changed, AddressOf waveWatcher_Changed
      AddHandler waveWatcher.Created, AddressOf waveWatcher_Created

      ' Events are enabled only after the file was written, so the watcher reports later changes
      ' rather than this write.
      waveWatcher.EnableRaisingEvents = True

      'Setstatus reset begining sound play
      ButtonSoundRecord.ForeColor = SystemColors.ControlText
      ButtonSoundRecord.BackColor = SystemColors.Control
      ButtonSoundStop.Enabled = False
      ButtonSoundPlay.Enabled = True
      ButtonOpenRecordedList.Enabled = True
    End If

  End Sub

  Private Sub TimerSoundPlayBack_Tick(sender As Object, e As EventArgs) Handles TimerSoundPlayBack.Tick

    ' Polls the player once per tick; when it reports Stopped, as it does after the last sample,
    ' the buttons return to idle before the player and reader are released and the timer is
    ' switched off.
    If flwaveOutPlay.PlaybackState = PlaybackState.Stopped Then
      'Statys reset of begining sound play
      ButtonSoundRecord.Enabled = True
      ButtonSoundStop.Enabled = False
      ButtonSoundPlay.Enabled = True
      ButtonSoundPlay.ForeColor = SystemColors.ControlText
      ButtonSoundPlay.BackColor = SystemColors.Control
      ButtonOpenRecordedList.Enabled = True

      flwaveOutPlay.Stop()
      flwaveOutPlay.Dispose()

      flreader.Close()

      TimerSoundPlayBack.Enabled = False
    End If

  End Sub

  ''' <summary>
  ''' The tone-set radio handlers share one pattern, since Main and SET1 to SET5 use the same type,
  ''' frequency and gain controls. A set whose frequency is 0 has never been stored, so either
  ''' transition seeds 600 Hz and gain 5 into the controls and the set. Otherwise checking loads the
  ''' set into the controls and unchecking stores the controls into the set, so the values being
  ''' left are kept before the next set is shown.
  ''' </summary>
  Private Sub RadioButtonToneSetMain_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonToneSetMain.CheckedChanged

    If StrOptionToneFreequencyMain = 0 Then
      NumericUpDownKeyFrequency.Value = 600
      TrackBarToneGain.Value = 5
      StrOptionToneFreequencyMain = NumericUpDownKeyFrequency.Value
      StrOptionToneGainMain = TrackBarToneGain.Value
    ElseIf RadioButtonToneSetMain.Checked = True Then
      ' Assigning these raises SelectedIndexChanged and ValueChanged when the values differ, so
      ' the generators follow the new frequency and a type change also turns keying off;
      ' TrackBar.Value raises no Scroll, so gain waits for Key On.
      ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeMain
      NumericUpDownKeyFrequency.Value = StrOptionToneFreequencyMain
      TrackBarToneGain.Value = StrOptionToneGainMain
    ElseIf RadioButtonToneSetMain.Checked = False Then
      If StrOptionToneFreequencyMain = 0 Then
        NumericUpDownKeyFrequency.Value = 600
      End If
      ' When the set's stored gain is "0", the track bar is raised to 5 before its value is
      ' stored, so a set saved with gain 0 leaves with gain 0.5.
      If StrOptionToneGainMain = "0" Then
        TrackBarToneGain.Value = 5
      End If
      ' An empty type text keeps the type stored earlier.
      If ComboBoxKeyToneType.Text <> Nothing Then
        StrOptionToneTypeMain = ComboBoxKeyToneType.Text
      End If
      StrOptionToneFreequencyMain = NumericUpDownKeyFrequency.Value
      StrOptionToneGainMain = TrackBarToneGain.Value
    End If

  End Sub

  ''' <summary>
  ''' Same pattern as Main for SET1, with the name text box also loaded on check and stored on
  ''' uncheck.
  ''' </summary>
  Private Sub RadioButtonToneSet1_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonToneSet1.CheckedChanged

    If StrOptionToneFreequencySet1 = 0 Then
      NumericUpDownKeyFrequency.Value = 600
      TrackBarToneGain.Value = 5
      StrOptionToneFreequencySet1 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet1 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet1.Checked = True Then
      TextBoxToneSet1.Text = StrOptionToneSet1Name
      ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet1
      NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet1
      TrackBarToneGain.Value = StrOptionToneGainSet1
    ElseIf RadioButtonToneSet1.Checked = False Then
      If StrOptionToneFreequencySet1 = 0 Then
        NumericUpDownKeyFrequency.Value = 600
      End If
      If StrOptionToneGainSet1 = "0" Then
        TrackBarToneGain.Value = 5
      End If
      StrOptionToneSet1Name = TextBoxToneSet1.Text
      If ComboBoxKeyToneType.Text <> Nothing Then
        StrOptionToneTypeSet1 = ComboBoxKeyToneType.Text
      End If
      StrOptionToneFreequencySet1 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet1 = TrackBarToneGain.Value
    End If

  End Sub

  ''' <summary>
  ''' SET2 follows the SET1 pattern.
  ''' </summary>
  Private Sub RadioButtonToneSet2_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonToneSet2.CheckedChanged

    If StrOptionToneFreequencySet2 = 0 Then
      NumericUpDownKeyFrequency.Value = 600
      TrackBarToneGain.Value = 5
      StrOptionToneFreequencySet2 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet2 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet2.Checked = True Then
      TextBoxToneSet2.Text = StrOptionToneSet2Name
      ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet2
      NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet2
      TrackBarToneGain.Value = StrOptionToneGainSet2
    ElseIf RadioButtonToneSet2.Checked = False Then
      If StrOptionToneFreequencySet2 = 0 Then
        NumericUpDownKeyFrequency.Value = 600
      End If
      If StrOptionToneGainSet2 = "0" Then
        TrackBarToneGain.Value = 5
      End If
      StrOptionToneSet2Name = TextBoxToneSet2.Text
      If ComboBoxKeyToneType.Text <> Nothing Then
        StrOptionToneTypeSet2 = ComboBoxKeyToneType.Text
      End If
      StrOptionToneFreequencySet2 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet2 = TrackBarToneGain.Value
    End If

  End Sub

  ''' <summary>
  ''' SET3 follows the SET1 pattern.
  ''' </summary>
  Private Sub RadioButtonToneSet3_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonToneSet3.CheckedChanged

    If StrOptionToneFreequencySet3 = 0 Then
      NumericUpDownKeyFrequency.Value = 600
      TrackBarToneGain.Value = 5
      StrOptionToneFreequencySet3 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet3 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet3.Checked = True Then
      TextBoxToneSet3.Text = StrOptionToneSet3Name
      ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet3
      NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet3
      TrackBarToneGain.Value = StrOptionToneGainSet3
    ElseIf RadioButtonToneSet3.Checked = False Then
      If StrOptionToneFreequencySet3 = 0 Then
        NumericUpDownKeyFrequency.Value = 600
      End If
      If StrOptionToneGainSet3 = "0" Then
        TrackBarToneGain.Value = 5
      End If
      StrOptionToneSet3Name = TextBoxToneSet3.Text
      If ComboBoxKeyToneType.Text <> Nothing Then
        StrOptionToneTypeSet3 = ComboBoxKeyToneType.Text
      End If
      StrOptionToneFreequencySet3 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet3 = TrackBarToneGain.Value
    End If

  End Sub

  Private Sub CheckBoxKeyComPort2_CheckedChanged(sender As Object, e As EventArgs) _
      Handles CheckBoxKeyComPort2.CheckedChanged

    ' Static, so the chat page opens automatically only the first time the box is checked in a
    ' run.
    Static flDitDahChatAutomagicStart As Boolean = False

    ' Enables the port-2 combo with the box and, on the first check, opens the chat page constant
    ' in the browser named in the call.
    If CheckBoxKeyComPort2.Checked = True Then
      ComboBoxKeyComPort2.Enabled = True
      'Dit Dah Chatへ接続設定
      If flDitDahChatAutomagicStart = False Then
        Process.Start("chrome", DITDAHCHAT_URL)
        flDitDahChatAutomagicStart = True
      End If
    ElseIf CheckBoxKeyComPort2.Checked = False Then
      ComboBoxKeyComPort2.Enabled = False
    End If


  End Sub

  Private Sub ButtonOpenRecordedList_Click(sender As Object, e As EventArgs) Handles ButtonOpenRecordedList.Click

    ' Lets the user pick any WAV file under RecData as the next playback file; starting at the
    ' last path keeps that file preselected, and cancelling leaves both the path and the Play
    ' button unchanged.
    Dim OpenWaveFileDialog As New OpenFileDialog()

    '初期表示するファイル名
    OpenWaveFileDialog.FileName = StrRecordedDateTimeFileNamePath
    '初期表示するディレクトリ
    OpenWaveFileDialog.InitialDirectory = Application.StartupPath & "\RecData\"
    '[ファイルの種類]に表示する選択肢
    '指定しないとすべてのファイルが表示される
    OpenWaveFileDialog.Filter = "waveファイル(*.wav)|*.wav"
    'ダイアログのタイトル
    OpenWaveFileDialog.Title = "再生ファイルを選択してください"
    '実行時のディレクトリを記憶し、次回復元する
    OpenWaveFileDialog.RestoreDirectory = True
    '存在しないファイルの名前が指定されたとき警告を表示する
    'デフォルトがTrue
    OpenWaveFileDialog.CheckFileExists = True
    '存在しないパスが指定されたとき警告を表示する
    'デフォルトがTrue
    OpenWaveFileDialog.CheckPathExists = True

    '［ファイルを開く］ダイアログを表示する
    If OpenWaveFileDialog.ShowDialog() = DialogResult.OK Then
      StrRecordedDateTimeFileNamePath = OpenWaveFileDialog.FileName
      ButtonSoundPlay.Enabled = True
    End If
  End Sub

  Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

  End Sub

  ''' <summary>
  ''' SET4 follows the SET1 pattern.
  ''' </summary>
  Private Sub RadioButtonToneSet4_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonToneSet4.CheckedChanged

    If StrOptionToneFreequencySet4 = 0 Then
      NumericUpDownKeyFrequency.Value = 600
      TrackBarToneGain.Value = 5
      StrOptionToneFreequencySet4 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet4 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet4.Checked = True Then
      TextBoxToneSet4.Text = StrOptionToneSet4Name
      ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet4
      NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet4
      TrackBarToneGain.Value = StrOptionToneGainSet4
    ElseIf RadioButtonToneSet4.Checked = False Then
      If StrOptionToneFreequencySet4 = 0 Then
        NumericUpDownKeyFrequency.Value = 600
      End If
      If StrOptionToneGainSet4 = "0" Then
        TrackBarToneGain.Value = 5
      End If
      StrOptionToneSet4Name = TextBoxToneSet4.Text
      If ComboBoxKeyToneType.Text <> Nothing Then
        StrOptionToneTypeSet4 = ComboBoxKeyToneType.Text
      End If
      StrOptionToneFreequencySet4 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet4 = TrackBarToneGain.Value
    End If

  End Sub

  ''' <summary>
  ''' SET5 follows the SET1 pattern.
  ''' </summary>
  Private Sub RadioButtonToneSet5_CheckedChanged(sender As Object, e As EventArgs) _
      Handles RadioButtonToneSet5.CheckedChanged

    If StrOptionToneFreequencySet5 = 0 Then
      NumericUpDownKeyFrequency.Value = 600
      TrackBarToneGain.Value = 5
      StrOptionToneFreequencySet5 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet5 = TrackBarToneGain.Value
    ElseIf RadioButtonToneSet5.Checked = True Then
      TextBoxToneSet5.Text = StrOptionToneSet5Name
      ComboBoxKeyToneType.SelectedItem = StrOptionToneTypeSet5
      NumericUpDownKeyFrequency.Value = StrOptionToneFreequencySet5
      TrackBarToneGain.Value = StrOptionToneGainSet5
    ElseIf RadioButtonToneSet5.Checked = False Then
      If StrOptionToneFreequencySet5 = 0 Then
        NumericUpDownKeyFrequency.Value = 600
      End If
      If StrOptionToneGainSet5 = "0" Then
        TrackBarToneGain.Value = 5
      End If
      StrOptionToneSet5Name = TextBoxToneSet5.Text
      If ComboBoxKeyToneType.Text <> Nothing Then
        StrOptionToneTypeSet5 = ComboBoxKeyToneType.Text
      End If
      StrOptionToneFreequencySet5 = NumericUpDownKeyFrequency.Value
      StrOptionToneGainSet5 = TrackBarToneGain.Value
    End If

  End Sub

  Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

  End Sub

  ''' <summary>
  ''' Opens the chat page on every click, unlike the checkbox's once-per-run launch.
  ''' </summary>
  Private Sub ButtonGoDitDahChat_Click(sender As Object, e As EventArgs) Handles ButtonGoDitDahChat.Click

    Process.Start("chrome", DITDAHCHAT_URL)

  End Sub


End Class
