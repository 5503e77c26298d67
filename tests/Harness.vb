Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: one thread that does all the window work, as the program's own thread
''' does, with the program's folder as the working folder and ComSpec naming the command
''' interpreter there; media that ffmpeg makes; and a stand-in for the desktop's opener
''' (xdg-open) that notes what the program asks it to open.
''' </summary>
Module Harness
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "EditorTests" & Process.GetCurrentProcess().Id)
    Public ReadOnly Opened As String = Path.Combine(Work, "opened.txt")
    Private ReadOnly Jobs As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly Worker As Thread = StartWorker()

    Private Function StartWorker() As Thread
        ' The program's folder ends with a separator, as it does when the program runs by itself.
        Dim Setup As AppDomainSetup = CType(GetType(AppDomain).GetMethod("get_SetupInformationNoCopy", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(AppDomain.CurrentDomain, Nothing), AppDomainSetup)
        Setup.ApplicationBase = Folder
        ' Mono gives the program's settings only to the program itself: the tests read them from
        ' its configuration (EditorTests.dll.config is Editor.exe.config).
        Dim Section As Configuration.ClientSettingsSection = CType(Configuration.ConfigurationManager.GetSection("applicationSettings/Editor.My.MySettings"), Configuration.ClientSettingsSection)
        For Each Setting As Configuration.SettingElement In Section.Settings
            Editor.My.MySettings.Default(Setting.Name) = Setting.Value.ValueXml.InnerText
        Next
        Directory.CreateDirectory(Work)
        Environment.CurrentDirectory = Folder
        Environment.SetEnvironmentVariable("ComSpec", Path.Combine(Folder, "cmd"))
        Dim Opener As String = Path.Combine(Work, "xdg-open")
        File.WriteAllText(Opener, "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & Opened & """" & vbLf)
        Process.Start("chmod", "+x " & Opener).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Work & ":" & Folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        Dim UiThread As New Thread(Sub()
                                       For Each Job As Action In Jobs.GetConsumingEnumerable()
                                           Job()
                                       Next
                                   End Sub)
        UiThread.IsBackground = True
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.Start()
        Return UiThread
    End Function

    Private Stuck As Boolean

    ''' <summary>
    ''' Runs Test on the window thread and passes on what it throws. A test that has not ended in
    ''' three minutes fails, and so do the tests after it, at once.
    ''' </summary>
    Sub Run(ByVal Test As Action)
        If Stuck Then Throw New TimeoutException("An earlier test holds the window thread.")
        Dim Failure As ExceptionDispatchInfo = Nothing
        Dim Done As New ManualResetEventSlim
        Jobs.Add(Sub()
                     Try
                         Test()
                     Catch ex As Exception
                         Failure = ExceptionDispatchInfo.Capture(ex)
                     Finally
                         Done.Set()
                     End Try
                 End Sub)
        Stuck = Not Done.Wait(TimeSpan.FromMinutes(3))
        If Stuck Then Throw New TimeoutException("The test did not end in three minutes.")
        If Failure IsNot Nothing Then Failure.Throw()
    End Sub

    ''' <summary>
    ''' Closes a dialog that no test answers within five seconds, so that a test fails instead of
    ''' waiting for ever; Quit reports it.
    ''' </summary>
    Private WithEvents Watchdog As Windows.Forms.Timer
    Private Unanswered As String
    Private Sleeping As Integer

    Private Sub Watchdog_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Watchdog.Tick
        Dim Shown As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(Open) Open.Modal AndAlso Open.Visible)
        Sleeping = If(Shown Is Nothing, 0, Sleeping + 1)
        If Sleeping < 5 Then Exit Sub
        Unanswered = Shown.Text
        Shown.Close()
    End Sub

    ''' <summary>
    ''' The main window as Sub Main makes it, shown: a new run, with no settings kept from earlier
    ''' runs unless asked.
    ''' </summary>
    Function Start(Optional ByVal KeepSettings As Boolean = False) As Editor.frmMain
        If Watchdog Is Nothing Then
            Watchdog = New Windows.Forms.Timer With {.Interval = 1000}
            Watchdog.Start()
        End If
        Unanswered = Nothing
        If Not KeepSettings Then File.Delete(Path.Combine(Folder, "Settings.xml"))
        Environment.CurrentDirectory = Folder
        Editor.Main.gSettings = New Editor.Settings(Path.Combine(Folder, "Settings.xml"))
        Editor.Main.mTranslator.Language = "English"
        Dim Form As New Editor.frmMain()
        Form.Show()
        Pump()
        Return Form
    End Function

    ''' <summary>
    ''' Opens a media file as File > Open does and waits until it plays.
    ''' </summary>
    Sub Load(ByVal Form As Editor.frmMain, ByVal Media As String)
        Using New Dialogs(Media)
            Form.mnuOpen.PerformClick()
        End Using
        WaitFor(Function() Field(Of Boolean)(Form, "mFileLoaded"), "the file to load")
    End Sub

    ''' <summary>
    ''' Closes the window, dropping changed selections unasked.
    ''' </summary>
    Sub Quit(ByVal Form As Editor.frmMain)
        SetField(Form, "mSelsDirty", False)
        Form.Close()
        Form.Dispose()
        Assert.Null(Unanswered)
    End Sub

    Sub Pump(Optional ByVal Milliseconds As Integer = 100)
        Dim Until As Date = Now.AddMilliseconds(Milliseconds)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While Now < Until
    End Sub

    Sub WaitFor(ByVal Condition As Func(Of Boolean), ByVal What As String, Optional ByVal Seconds As Double = 20)
        Dim Until As Date = Now.AddSeconds(Seconds)
        While Not Condition()
            If Now > Until Then Throw New TimeoutException("Waited in vain for " & What)
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Function Field(Of T)(ByVal Target As Object, ByVal Name As String) As T
        Return CType(Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Target), T)
    End Function

    Sub SetField(ByVal Target As Object, ByVal Name As String, ByVal Value As Object)
        Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Target, Value)
    End Sub

    Function Invoke(ByVal Target As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        Return Target.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Target, Args)
    End Function

    ''' <summary>
    ''' Presses and lets go of a key on a control, as the keyboard does.
    ''' </summary>
    Sub Press(ByVal Target As Control, ByVal Key As Keys)
        Invoke(Target, "OnKeyDown", New KeyEventArgs(Key))
        Invoke(Target, "OnKeyUp", New KeyEventArgs(Key))
    End Sub

    Sub ClickButton(ByVal Bar As ToolBar, ByVal Button As ToolBarButton)
        Invoke(Bar, "OnButtonClick", New ToolBarButtonClickEventArgs(Button))
    End Sub

    ''' <summary>
    ''' The rows of the selected parts as "start-end".
    ''' </summary>
    Function Rows(ByVal Form As Editor.frmMain) As String
        Return String.Join(" ", From Row As ListViewItem In Form.lvPositions.Items Select Row.Text & "-" & If(Row.SubItems.Count > 1, Row.SubItems(1).Text, ""))
    End Function

    ''' <summary>
    ''' Opens the media as File > Open does, and puts the parts given ("mm:ss.fff" start, end, ...)
    ''' in the place of its start mark.
    ''' </summary>
    Sub LoadMarked(ByVal Form As Editor.frmMain, ByVal Media As String, ParamArray Parts() As String)
        Load(Form, Media)
        Form.lvPositions.Items.Clear()
        For i As Integer = 0 To Parts.Length - 1 Step 2
            Form.lvPositions.Items.Add(Parts(i)).SubItems.Add(Parts(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' A new empty folder for one test's files.
    ''' </summary>
    Function NewFolder(ByVal Name As String) As String
        Dim Made As String = Path.Combine(Work, Name)
        If Directory.Exists(Made) Then Directory.Delete(Made, True)
        Directory.CreateDirectory(Made)
        Return Made
    End Function

    Function Tool(ByVal Program As String, ByVal Arguments As String) As String
        Dim Info As New ProcessStartInfo(Program, Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using P As Process = Process.Start(Info)
            Dim Output As String = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            Return Output.Trim()
        End Using
    End Function

    ''' <summary>
    ''' A media file that ffmpeg makes once: 60 s of a test picture (176x144, 25 frames a second)
    ''' and a tone, or only the tone for .mp3 and .wma.
    ''' </summary>
    Function Clip(ByVal Extension As String, Optional ByVal Seconds As Integer = 60, Optional ByVal Name As String = "clip") As String
        Dim Made As String = Path.Combine(Work, Name & Extension)
        If File.Exists(Made) Then Return Made
        Dim Codecs As String = ""
        Select Case Extension
            Case ".wmv" : Codecs = "-c:v wmv2 -c:a wmav2"
            Case ".mpg" : Codecs = "-c:v mpeg1video -c:a mp2"
            Case ".flv" : Codecs = "-c:v flv1 -c:a libmp3lame -ar 44100"
            Case ".rm" : Codecs = "-c:v rv10 -c:a ac3"
            Case ".wma" : Codecs = "-vn -c:a wmav2"
            Case ".mp3" : Codecs = "-vn -b:a 128k -write_xing 0"
        End Select
        Tool("ffmpeg", "-v error -y -f lavfi -i testsrc=size=176x144:rate=25 -f lavfi -i sine=frequency=440:sample_rate=44100 -t " & Seconds & " " & Codecs & " """ & Made & """")
        Return Made
    End Function

    ''' <summary>
    ''' The play time of a media file in seconds, from its frames where it has a picture (mpgtx
    ''' keeps the time stamps of the parts it copies).
    ''' </summary>
    Function Length(ByVal Media As String) As Double
        Dim Frames As String = Tool("ffprobe", "-v error -select_streams v:0 -count_packets -show_entries stream=nb_read_packets -of csv=p=0 """ & Media & """")
        If Frames <> "" Then Return CDbl(Frames) / 25
        Return Val(Tool("ffprobe", "-v error -show_entries format=duration -of csv=p=0 """ & Media & """"))
    End Function
End Module

''' <summary>
''' Answers, in turn, the dialogs that the program opens while this lives: a file dialog gets
''' the file name given, a message box the button given ("Yes", "No", "OK", "Cancel"); with no
''' answer left, Cancel. Told holds what each dialog said.
''' </summary>
Class Dialogs
    Implements IDisposable

    Private WithEvents Clock As New System.Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly Replies As New Queue(Of String)
    Public ReadOnly Told As New List(Of String)

    Sub New(ParamArray Replies() As String)
        For Each Reply As String In Replies
            Me.Replies.Enqueue(Reply)
        Next
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each Shown As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Shown.Modal AndAlso Shown.Visible Then
                Answer(Shown)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub Answer(ByVal Dialog As Form)
        Dim Reply As String = If(Replies.Count > 0, Replies.Dequeue(), "Cancel")
        Dim Buttons As List(Of Button) = Controls(Of Button)(Dialog)
        Dim Message As FieldInfo = Dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If Message IsNot Nothing Then
            Told.Add(CStr(Message.GetValue(Dialog)))
        Else
            Told.Add(Dialog.Text)
            If Reply <> "Cancel" Then
                Controls(Of ComboBox)(Dialog).First(Function(Box) Box.GetType() Is GetType(ComboBox) AndAlso Box.DropDownStyle = ComboBoxStyle.DropDown).Text = Reply
                Reply = If(Buttons.Any(Function(b) b.Text.Contains("Save")), "Save", "Open")
            End If
        End If
        Dim Chosen As Button = Buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = Reply)
        If Chosen Is Nothing Then Chosen = Buttons.First()
        Chosen.PerformClick()
    End Sub

    Private Shared Function Controls(Of T As Control)(ByVal Parent As Control) As List(Of T)
        Dim Found As New List(Of T)
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is T Then Found.Add(CType(Child, T))
            Found.AddRange(Controls(Of T)(Child))
        Next
        Return Found
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Stop()
        Clock.Dispose()
    End Sub
End Class
