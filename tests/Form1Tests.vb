<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Form1 the way a user does. Each test starts with folders of its own under the temp
''' folder saved as source and destination, auto sync off and no synclog.txt; a launch that quits
''' the program runs the built exe.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets a freshly created folder with a random name, so runs never share
    ''' files, and Dispose deletes it with everything inside. Source is created by the constructor,
    ''' but Destination is never created here, so the first sync has to create it.
    ''' </summary>
    Private ReadOnly Temp As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly Source As String = Path.Combine(Temp, "source")
    Private ReadOnly Destination As String = Path.Combine(Temp, "destination")
    ''' <summary>
    ''' The built exe is expected beside the test assembly, and AutoSyncLaunch reads the synclog.txt
    ''' that the exe writes in this same folder.
    ''' </summary>
    Private ReadOnly ExePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SyncFolders.exe")
    Private Window As Sync_Folders.Form1

    Public Sub New()
        ' Every test writes the same OneMoreSync settings keys and the same synclog.txt, so
        ' parallel tests would clash; the assembly attribute runs them one at a time. The source
        ' tree is a.txt plus sub\b.txt.
        SaveSettings(Source, Destination, "False", "False")
        Directory.CreateDirectory(Path.Combine(Source, "sub"))
        File.WriteAllText(Path.Combine(Source, "a.txt"), "one")
        File.WriteAllText(Path.Combine(Source, "sub", "b.txt"), "two")
        ' File.Delete does nothing when the file is absent, so a run never fails for lack of an
        ' earlier log.
        File.Delete(Path.Combine(Application.StartupPath, "synclog.txt"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Window stays Nothing in tests that only launch the exe.
        Window?.Dispose()
        File.Delete(Path.Combine(Application.StartupPath, "synclog.txt"))
        Directory.Delete(Temp, True)
    End Sub

    Private Shared Sub SaveSettings(sourceFolder As String, destinationFolder As String, autoSync As String, autoExit As String)
        SaveSetting("OneMoreSync", "Settings", "SelectedFolder", sourceFolder)
        SaveSetting("OneMoreSync", "Settings", "SelectedFolder2", destinationFolder)
        SaveSetting("OneMoreSync", "Settings", "AutoSync", autoSync)
        SaveSetting("OneMoreSync", "Settings", "AutoExit", autoExit)
    End Sub

    Private Shared Function Setting(key As String) As String
        ' An absent key comes back as Nothing, so a test can tell "never saved" from an empty
        ' value.
        Return GetSetting("OneMoreSync", "Settings", key, Nothing)
    End Function

    Private Shared Function ReadSyncLog(folder As String) As String
        Return File.ReadAllText(Path.Combine(folder, "synclog.txt"))
    End Function

    Private ReadOnly Property Status As String
        Get
            Return Window.ToolStripStatusLabel1.Text
        End Get
    End Property

    Private Sub OpenForm()
        ' Disposing the earlier window lets a test reopen the form and have it read the settings
        ' it just saved.
        Window?.Dispose()
        Window = New Sync_Folders.Form1()
        Window.Show()
    End Sub

    ' Sends a key to the form's own KeyDown, as the form sees it before the focused control.
    Private Sub PressKey(keyData As Keys)
        ' OnKeyDown is protected, so it is fetched by reflection on Control; Invoke still calls
        ' the override that runs for Form1.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Window, {New KeyEventArgs(keyData)})
    End Sub

    ' Runs the action while a timer answers each dialog it opens with its default button, and
    ' returns the dialogs' captions.
    Private Function Answering(action As Action) As List(Of String)
        Dim captions As New List(Of String)
        ' A Tick handler means this is a Windows Forms timer, which fires on the UI thread
        ' whenever messages are pumped. A modal dialog opened by the action pumps messages, so the
        ' handler runs while the action is still blocked inside it.
        Using answer As New Timer With {.Interval = 50}
            AddHandler answer.Tick, Sub()
                                        For Each open As Form In Application.OpenForms
                                            If open IsNot Window Then
                                                captions.Add(open.Text)
                                                ' Only one dialog is answered per tick, so two
                                                ' dialogs in a row come back as two captions, in
                                                ' order.
                                                open.AcceptButton.PerformClick()
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            answer.Start()
            ' If the action opens no dialog, the list comes back empty, which the Escape test
            ' asserts.
            action()
        End Using
        Return captions
    End Function

    ' Pumps messages, Timer1's ticks among them, until the condition holds or the time is up.
    Private Shared Function WaitFor(condition As Func(Of Boolean), seconds As Double) As Boolean
        ' With a condition that is always False, this is just a timed pump of messages that
        ' returns False, used to let Timer1 tick.
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > giveUp Then Return False
            ' Without DoEvents, no tick and no queued BeginInvoke call would run while the test
            ' waits.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Private Function StartProgram(arguments As String) As Process
        ' The exe runs under mono, with its path quoted so spaces survive. Turning off
        ' UseShellExecute starts the process directly.
        Return Process.Start(New ProcessStartInfo("mono", $"""{ExePath}"" {arguments}") With {.UseShellExecute = False})
    End Function

    Private Shared Function WindowShown(title As String) As Boolean
        ' xwininfo exits with code 0 only when it finds a window with that exact title. Its output
        ' is redirected so nothing reaches the test log.
        Using look As Process = Process.Start(New ProcessStartInfo("xwininfo", $"-name ""{title}""") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            look.WaitForExit()
            Return look.ExitCode = 0
        End Using
    End Function

    <Fact>
    Public Sub Start_OpensForm1WithTheVersionInItsTitle()
        Using program As Process = StartProgram("")
            Dim shown As Boolean = WaitFor(Function() WindowShown("One More Sync - v1.0.0"), 20)
            ' The process is killed before the assert, so a failed check doesn't leave the program
            ' running.
            program.Kill()
            Assert.True(shown)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingFolders_FillsTheBoxesAndSavesThem()
        OpenForm()
        ' The folder dialog is answered with its default button, so the form receives this preset
        ' path.
        Window.FolderBrowserDialog1.SelectedPath = Source
        Answering(Sub() Window.Button1.PerformClick())
        Window.FolderBrowserDialog1.SelectedPath = Temp
        ' Alt+D opens the dialog that fills TextBox2, this time with Temp as the answer.
        Answering(Sub() PressKey(Keys.Alt Or Keys.D))
        Assert.Equal({Source, Temp}, {Window.TextBox1.Text, Window.TextBox2.Text})
        Assert.Equal({Source, Temp}, {Setting("SelectedFolder"), Setting("SelectedFolder2")})
    End Sub

    <Fact>
    Public Sub Launch_RestoresSettings_AutoExitOnlyWithAutoSync()
        SaveSettings(Source, Destination, "True", "True")
        OpenForm()
        Assert.Equal({Source, Destination}, {Window.TextBox1.Text, Window.TextBox2.Text})
        Assert.True(Window.CheckBox1.Checked AndAlso Window.CheckBox2.Checked)
        ' AutoExit is saved as True, but with AutoSync False the second box must come up unticked.
        SaveSettings(Source, Destination, "False", "True")
        OpenForm()
        Assert.False(Window.CheckBox2.Checked)
    End Sub

    <Fact>
    Public Sub SyncNow_CopiesNewAndChangedFilesAndKeepsTheRest()
        OpenForm()
        ' Destination doesn't exist yet, so this sync has to create it and log that it did.
        Assert.Equal({"Sync Complete"}, Answering(Sub() Window.Button3.PerformClick()))
        Assert.Equal("two", File.ReadAllText(Path.Combine(Destination, "sub", "b.txt")))
        Assert.Contains($"Created destination folder: {Destination}", ReadSyncLog(Application.StartupPath))

        File.WriteAllText(Path.Combine(Source, "a.txt"), "ONE")
        ' extra.txt exists only in the destination; after the next sync it must still be there, so
        ' syncing doesn't delete.
        File.WriteAllText(Path.Combine(Destination, "extra.txt"), "")
        Assert.Equal({"Sync Complete"}, Answering(Sub() PressKey(Keys.Control Or Keys.S)))
        Assert.Equal("ONE", File.ReadAllText(Path.Combine(Destination, "a.txt")))
        Assert.True(File.Exists(Path.Combine(Destination, "extra.txt")))
        ' b.txt is unchanged since the first sync, so it must be logged as skipped.
        Assert.Contains($"Skipped (identical): {Path.Combine(Source, "sub", "b.txt")}", ReadSyncLog(Application.StartupPath))
        Assert.Equal("Sync completed successfully", Status)

        ' Pressed again mid-sync and during an auto sync countdown, it still syncs once.
        Window.CheckBox1.Checked = True
        ' The queued click runs once the first click's sync pumps messages. Since only one "Sync
        ' Complete" caption comes back, the second press must not start a sync of its own.
        Window.BeginInvoke(Sub() Window.Button3.PerformClick())
        Assert.Equal({"Sync Complete"}, Answering(Sub() Window.Button3.PerformClick()))
        ' The pause covers one countdown tick; if a second sync had started, the status would no
        ' longer read success.
        WaitFor(Function() False, 1.2)
        Assert.Equal("Sync completed successfully", Status)
    End Sub

    <Fact>
    Public Sub SyncNow_WithoutSourceOrDestination_ShowsSyncErrorAndCopiesNothing()
        ' The saved source path is never created, so the sync fails on the source check.
        SaveSettings(Path.Combine(Temp, "missing"), Destination, "False", "False")
        OpenForm()
        Assert.Equal({"Sync Error"}, Answering(Sub() Window.Button3.PerformClick()))
        Assert.Equal("Sync failed: Source folder missing", Status)
        Window.TextBox1.Text = Source
        Window.TextBox2.Text = ""
        Assert.Equal({"Sync Error"}, Answering(Sub() Window.Button3.PerformClick()))
        Assert.Equal("Sync failed: Destination folder not specified", Status)
        ' Neither failed sync may create the destination folder.
        Assert.False(Directory.Exists(Destination))
    End Sub

    <Fact>
    Public Sub Escape_DuringSync_StopsItAndTurnsAutoSyncOff()
        ' With a.txt these make 21 top-level files, which is why fewer than 21 copied means the
        ' sync stopped early.
        For i As Integer = 1 To 20
            File.WriteAllText(Path.Combine(Source, $"{i}.txt"), "")
        Next
        OpenForm()
        Window.CheckBox1.Checked = True
        Using escape As New Timer With {.Interval = 1}
            AddHandler escape.Tick, Sub()
                                        ' Escape is pressed as soon as the first file lands in the
                                        ' destination, and the timer stops so it is pressed only
                                        ' once.
                                        If Directory.Exists(Destination) AndAlso Directory.GetFiles(Destination).Length > 0 Then
                                            escape.Stop()
                                            PressKey(Keys.Escape)
                                        End If
                                    End Sub
            escape.Start()
            ' A cancelled sync must open no dialog at all.
            Assert.Empty(Answering(Sub() Window.Button3.PerformClick()))
        End Using
        Assert.True(Directory.GetFiles(Destination).Length < 21)
        ' Stopping early must also leave the sub folder uncopied.
        Assert.False(Directory.Exists(Path.Combine(Destination, "sub")))
        Assert.Equal("Sync cancelled by user", Status)
        Assert.False(Window.CheckBox1.Checked)
        Assert.Equal("False", Setting("AutoSync"))
    End Sub

    <Fact>
    Public Sub AutoSync_TickedCountsDown_UntickedStopsAndClearsAutoExit()
        OpenForm()
        Window.CheckBox1.Checked = True
        Window.CheckBox2.Checked = True
        Assert.Equal({"True", "True"}, {Setting("AutoSync"), Setting("AutoExit")})
        Assert.Equal("Starting automatic sync in 10 seconds", Status)
        ' The countdown starts at 10 and must reach 9 within two seconds.
        Assert.True(WaitFor(Function() Status = "Starting automatic sync in 9 seconds", 2))
        Window.CheckBox1.Checked = False
        WaitFor(Function() False, 1.2)
        ' Unticking auto sync clears the status and the countdown stops, so no new text appears
        ' after a tick's wait.
        Assert.Equal("", Status)
        Assert.False(Window.CheckBox2.Checked)
        Assert.Equal({"False", "False"}, {Setting("AutoSync"), Setting("AutoExit")})
    End Sub

    <Fact>
    Public Sub ShutDownWhenFinished_SchedulesShutdown_CancelAbortsIt()
        Dim calls As String = Path.Combine(Temp, "shutdown.log")
        ' The test expects "/s /t 30" and then "/a" to be written to this file, each followed by a
        ' line feed.
        Environment.SetEnvironmentVariable("SHUTDOWN_LOG", calls)
        OpenForm()
        Window.CheckBox1.Checked = True
        Window.CheckBox2.Checked = True
        ' Both boxes are ticked, so once the answered "Sync Complete" dialog closes, the form
        ' moves on to the 30-second shutdown countdown.
        Answering(Sub() Window.Button3.PerformClick())
        Assert.Equal("Computer will shut down in 30 seconds", Status)
        Assert.True(WaitFor(Function() File.Exists(calls) AndAlso File.ReadAllText(calls) = "/s /t 30" & vbLf, 5))
        Assert.True(WaitFor(Function() Status = "Computer will shut down in 29 seconds", 2))
        ' Button4 must cancel the shutdown and add the abort call to the log.
        Window.Button4.PerformClick()
        Assert.Equal("Shutdown cancelled", Status)
        Assert.True(WaitFor(Function() File.ReadAllText(calls) = "/s /t 30" & vbLf & "/a" & vbLf, 5))
    End Sub

    ' Launches the built exe with auto sync saved, waits for it to quit after its sync, and
    ' returns its synclog.
    Private Function AutoSyncLaunch(arguments As String) As String
        ' AutoExit is saved as False, yet each launch is still expected to quit on its own after
        ' the sync.
        SaveSettings(Source, Destination, "True", "False")
        Using program As Process = StartProgram(arguments)
            ' WaitForExit returns False after 30 seconds, which fails the test instead of hanging
            ' it.
            Assert.True(program.WaitForExit(30000))
        End Using
        Assert.True(File.Exists(Path.Combine(Destination, "sub", "b.txt")))
        ' The exe keeps its synclog beside itself, not in the test host's startup folder.
        Return ReadSyncLog(Path.GetDirectoryName(ExePath))
    End Function

    <Fact>
    Public Sub AutoSyncLaunch_CountsDownSyncsAndQuits()
        Assert.Contains("Auto-quitting application after successful sync", AutoSyncLaunch(""))
    End Sub

    <Fact>
    Public Sub MinimizedLaunch_LogsItAndQuitsAfterItsSync()
        Assert.Contains("Application started in minimized mode", AutoSyncLaunch("--minimized"))
    End Sub

    <Fact>
    Public Sub F1_WithoutABrowser_LogsAndShowsTheError()
        OpenForm()
        Assert.Equal({"Error"}, Answering(Sub() PressKey(Keys.F1)))
        ' The message box caption is "Error", and the log line begins with this exact prefix.
        Assert.Contains("Failed to open help URL: ", ReadSyncLog(Application.StartupPath))
    End Sub
End Class
