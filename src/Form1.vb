Imports System.IO

Public Class Form1
    Private countdownSeconds As Integer = 10
    Private syncCancelled As Boolean = False
    Private syncSucceeded As Boolean = False
    Private logFilePath As String = Path.Combine(Application.StartupPath, "synclog.txt")
    Private autoStartedSync As Boolean = False
    Private shutdownCountdown As Integer = 30
    Private isShuttingDown As Boolean = False
    Private startMinimized As Boolean = False
    Private isSyncing As Boolean = False

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        FolderBrowserDialog1.Description = "Select Source Folder"
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
            ' These key names must match the ones read back in Form1_Load.
            SaveSetting("OneMoreSync", "Settings", "SelectedFolder", FolderBrowserDialog1.SelectedPath)
        End If
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Lets the form see keys before the focused control, so the shortcuts work while a text
        ' box has focus.
        Me.KeyPreview = True  ' Enable keyboard event capture for the form

        ' Set form title with version number
        Dim appVersion As System.Version = My.Application.Info.Version
        Me.Text = $"One More Sync - v{appVersion.Major}.{appVersion.Minor}.{appVersion.Build}"

        ' Check for start minimized command line argument
        Dim args() As String = Environment.GetCommandLineArgs()
        For Each arg As String In args
            ' The first argument is the executable path, which never equals either switch. ToLower
            ' makes the match case-insensitive.
            If arg.ToLower() = "--minimized" OrElse arg.ToLower() = "/minimized" Then
                startMinimized = True
                Me.WindowState = FormWindowState.Minimized
                Me.ShowInTaskbar = True
                WriteLog("Application started in minimized mode")
                Exit For
            End If
        Next

        ' Load saved source folder
        TextBox1.Text = GetSetting("OneMoreSync", "Settings", "SelectedFolder", "")
        ' Load saved destination folder
        TextBox2.Text = GetSetting("OneMoreSync", "Settings", "SelectedFolder2", "")
        ' Load auto sync setting
        CheckBox1.Checked = (GetSetting("OneMoreSync", "Settings", "AutoSync", "False") = "True")

        ' Load auto exit setting
        If CheckBox1.Checked Then
            ' Auto exit is honoured only together with auto sync, so a saved AutoExit is ignored
            ' while auto sync is off.
            CheckBox2.Enabled = True
            CheckBox2.Checked = (GetSetting("OneMoreSync", "Settings", "AutoExit", "False") = "True")
        Else
            CheckBox2.Enabled = False
            CheckBox2.Checked = False
        End If

        ' Start countdown if auto sync is enabled
        If CheckBox1.Checked Then
            ' Only a launch with auto sync on sets this, which makes PerformSync quit the app
            ' afterwards. Checking the box later does not.
            autoStartedSync = True
            StartCountdown()
        End If
    End Sub

    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Handle Escape key - same as Cancel button
        If e.KeyCode = Keys.Escape Then
            ' Unchecking first runs CheckBox1_CheckedChanged, which stops Timer1, saves AutoSync
            ' as False and clears auto exit, so Escape also turns off auto sync for later
            ' launches.
            CheckBox1.Checked = False   ' Disable auto-sync when cancelled
            Button4_Click(Nothing, Nothing)
            e.Handled = True
        End If

        ' Handle Ctrl+S - same as Sync Now button
        If e.Control AndAlso e.KeyCode = Keys.S Then
            Button3_Click(Nothing, Nothing)
            e.Handled = True
            ' Stops the S from also being typed into a focused text box.
            e.SuppressKeyPress = True
        End If

        ' Handle Alt+S - same as select source folder button
        If e.Alt AndAlso e.KeyCode = Keys.S Then
            Button1_Click(Nothing, Nothing)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

        ' Handle Alt+D - same as select destination folder button
        If e.Alt AndAlso e.KeyCode = Keys.D Then
            Button2_Click(Nothing, Nothing)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

        ' Handle F1 - open help URL in browser
        If e.KeyCode = Keys.F1 Then
            Try
                Dim psi As New ProcessStartInfo("https://help.example/apps/onemoresync") With {
                    .UseShellExecute = True
                }
                Process.Start(psi)
                WriteLog("Help URL opened: https://help.example/apps/onemoresync")
            Catch ex As Exception
                WriteLog($"Failed to open help URL: {ex.Message}")
                MessageBox.Show($"Failed to open help URL: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        FolderBrowserDialog1.Description = "Select Destination Folder"
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            TextBox2.Text = FolderBrowserDialog1.SelectedPath
            SaveSetting("OneMoreSync", "Settings", "SelectedFolder2", FolderBrowserDialog1.SelectedPath)
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Save the auto sync setting
        SaveSetting("OneMoreSync", "Settings", "AutoSync", CheckBox1.Checked.ToString())

        If CheckBox1.Checked Then
            ' Enable auto exit checkbox when auto sync is checked
            CheckBox2.Enabled = True
            ' Start countdown if checkbox is checked
            StartCountdown()
        Else
            ' Stop countdown if checkbox is unchecked
            Timer1.Stop()
            ToolStripStatusLabel1.Text = ""

            ' Disable and uncheck auto exit checkbox when auto sync is unchecked
            CheckBox2.Enabled = False
            CheckBox2.Checked = False

            ' Save the auto exit setting as false
            SaveSetting("OneMoreSync", "Settings", "AutoExit", "False")
        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        ' Save the auto exit setting
        If CheckBox1.Checked Then
            SaveSetting("OneMoreSync", "Settings", "AutoExit", CheckBox2.Checked.ToString())
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Button4 and Escape do double duty: abort a pending shutdown if one is counting down,
        ' otherwise flag the running sync as cancelled.
        If isShuttingDown Then
            ' Cancel shutdown by running shutdown /a
            Process.Start("shutdown", "/a")
            isShuttingDown = False
            Timer1.Stop()
            ToolStripStatusLabel1.Text = "Shutdown cancelled"
            ToolStripProgressBar1.Value = 0
            WriteLog("Shutdown cancelled by user")
        Else
            ' Cancel the sync
            syncCancelled = True
            ToolStripStatusLabel1.Text = "Sync cancelled by user"
            WriteLog("Sync cancelled by user")
        End If
    End Sub

    Private Sub StartCountdown()
        ' Reset countdown value
        countdownSeconds = 10
        ' Clearing the flag makes the next ticks take the sync branch even if a shutdown countdown
        ' was running.
        isShuttingDown = False

        ' Update status with countdown
        ToolStripStatusLabel1.Text = $"Starting automatic sync in {countdownSeconds} seconds"

        ' Set up and start the timer
        Timer1.Interval = 1000  ' 1 second intervals
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Timer1 drives both the sync countdown and the shutdown countdown, and isShuttingDown
        ' picks which one this tick belongs to.
        If isShuttingDown Then
            ' Handle shutdown countdown
            shutdownCountdown -= 1
            ToolStripProgressBar1.Value = shutdownCountdown

            If shutdownCountdown > 0 Then
                ' Continue shutdown countdown
                ToolStripStatusLabel1.Text = $"Computer will shut down in {shutdownCountdown} seconds"
            Else
                ' Shutdown countdown finished
                Timer1.Stop()
                ToolStripStatusLabel1.Text = "Shutting down..."
                WriteLog("Computer shutdown initiated")
                ' This only closes the app. The OS shutdown was already scheduled by "shutdown /s
                ' /t 30" and goes ahead unless aborted with /a.
                Application.Exit()  ' Close the application
            End If
        Else
            ' Handle sync countdown
            countdownSeconds -= 1

            ' Starting from 10, the first tick shows 9 and the sync begins on the tenth tick,
            ' about 10 seconds after the start.
            If countdownSeconds > 0 Then
                ' Continue countdown
                ToolStripStatusLabel1.Text = $"Starting automatic sync in {countdownSeconds} seconds"
            Else
                ' Countdown finished
                Timer1.Stop()
                ToolStripStatusLabel1.Text = "Syncing..."
                ' Start the sync process after countdown
                PerformSync()
            End If
        End If
    End Sub

    Private Sub PerformSync()
        ' Flags are reset on every run, and Button3_Click reads syncSucceeded after this returns
        ' to decide whether to show the success dialog.
        ' SyncDirectory pumps messages, so a click, Ctrl+S or Timer1 may call this mid-sync.
        If isSyncing Then Return
        syncCancelled = False
        syncSucceeded = False
        Dim sourcePath As String = TextBox1.Text.Trim()
        Dim destPath As String = TextBox2.Text.Trim()

        ' Validate source folder exists
        If String.IsNullOrEmpty(sourcePath) OrElse Not Directory.Exists(sourcePath) Then
            MessageBox.Show("Source folder does not exist or is not specified!",
                            "Sync Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ToolStripStatusLabel1.Text = "Sync failed: Source folder missing"
            WriteLog($"Sync failed: Source folder '{sourcePath}' does not exist")

            ' If auto sync was triggered by app launch or started minimized, quit the app
            If autoStartedSync OrElse startMinimized Then
                WriteLog("Auto-quitting application after sync error")
                Application.Exit()
            End If
            ' Application.Exit does not end this method, so the Return is still needed to skip the
            ' sync.
            Return
        End If

        ' Validate destination path is specified
        If String.IsNullOrEmpty(destPath) Then
            MessageBox.Show("Destination folder is not specified!",
                            "Sync Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ToolStripStatusLabel1.Text = "Sync failed: Destination folder not specified"
            WriteLog("Sync failed: Destination folder not specified")

            ' If auto sync was triggered by app launch or started minimized, quit the app
            If autoStartedSync OrElse startMinimized Then
                WriteLog("Auto-quitting application after sync error")
                Application.Exit()
            End If
            Return
        End If

        Try
            isSyncing = True
            ' Ensure destination folder exists
            If Not Directory.Exists(destPath) Then
                Directory.CreateDirectory(destPath)
                WriteLog($"Created destination folder: {destPath}")
            End If

            WriteLog($"===== Sync started: {DateTime.Now} =====")
            WriteLog($"Source: {sourcePath}")
            WriteLog($"Destination: {destPath}")

            ' Count files for progress indication
            Dim totalFiles As Integer = Directory.GetFiles(sourcePath, "*.*", SearchOption.AllDirectories).Length
            ' The total is taken before copying starts and is used only for the progress bar.
            ToolStripProgressBar1.Maximum = totalFiles
            ToolStripProgressBar1.Value = 0

            ' Start the sync process
            SyncDirectory(sourcePath, destPath, totalFiles)

            ' Update status if not cancelled
            If Not syncCancelled Then
                ToolStripStatusLabel1.Text = "Sync completed successfully"
                syncSucceeded = True
                WriteLog($"===== Sync completed: {DateTime.Now} =====")
                ToolStripProgressBar1.Value = 0 ' Reset progress bar

                ' Initiate shutdown if checkbox is checked
                If CheckBox2.Checked Then
                    InitiateShutdown()
                ElseIf autoStartedSync OrElse startMinimized Then
                    WriteLog("Auto-quitting application after successful sync")
                    Application.Exit()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show($"Sync error: {ex.Message}",
                            "Sync Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ToolStripStatusLabel1.Text = "Sync failed with error"
            WriteLog($"Sync error: {ex.Message}")

            ' Auto-quit application if it was automatically started or minimized
            If autoStartedSync OrElse startMinimized Then
                WriteLog("Auto-quitting application after sync error")
                Application.Exit()
            End If
        Finally
            isSyncing = False
        End Try
    End Sub

    Private Sub InitiateShutdown()
        WriteLog("Initiating Windows shutdown in 30 seconds")

        ' Execute Windows shutdown command
        Process.Start("shutdown", "/s /t 30")

        ' Set up shutdown countdown
        isShuttingDown = True
        shutdownCountdown = 30
        ToolStripProgressBar1.Maximum = 30
        ToolStripProgressBar1.Value = 30
        ToolStripStatusLabel1.Text = $"Computer will shut down in {shutdownCountdown} seconds"

        ' Start countdown timer
        Timer1.Interval = 1000  ' 1 second intervals
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Copies the files of this folder first, then recurses into subfolders, creating destination
    ''' folders as needed. Nothing is ever deleted from the destination.
    ''' </summary>
    Private Sub SyncDirectory(sourceDir As String, destDir As String, totalFiles As Integer)
        ' Don't proceed if sync was cancelled
        If syncCancelled Then Return

        ' Create destination directory if it doesn't exist
        If Not Directory.Exists(destDir) Then
            Directory.CreateDirectory(destDir)
        End If

        ' Sync files
        For Each sourceFilePath As String In Directory.GetFiles(sourceDir)
            ' Check for cancellation
            If syncCancelled Then Exit For

            ' Get just the filename
            Dim fileName As String = Path.GetFileName(sourceFilePath)
            Dim destFile As String = Path.Combine(destDir, fileName)

            ' Update status label with current file
            ToolStripStatusLabel1.Text = $"Syncing: {fileName}"
            ' The sync runs on the UI thread, so pumping messages here is what lets a Cancel click
            ' or Escape set syncCancelled mid-sync.
            Application.DoEvents() ' Allow UI to update

            ' Copy file if it doesn't exist or is different
            If ShouldCopyFile(sourceFilePath, destFile) Then
                Try
                    ' A failed copy is logged and the sync continues, so the run can still end as
                    ' successful.
                    File.Copy(sourceFilePath, destFile, True) ' Overwrite if exists
                    WriteLog($"Copied: {sourceFilePath} -> {destFile}")
                Catch ex As Exception
                    WriteLog($"Error copying {sourceFilePath}: {ex.Message}")
                End Try
            Else
                WriteLog($"Skipped (identical): {sourceFilePath}")
            End If

            ' Update progress
            If ToolStripProgressBar1.Value < ToolStripProgressBar1.Maximum Then
                ToolStripProgressBar1.Value += 1
            End If
            Application.DoEvents() ' Allow UI to update
        Next

        ' Recursively sync subdirectories
        For Each subdir As String In Directory.GetDirectories(sourceDir)
            If syncCancelled Then Exit For

            Dim folderName As String = Path.GetFileName(subdir)
            Dim destSubDir As String = Path.Combine(destDir, folderName)

            SyncDirectory(subdir, destSubDir, totalFiles)
        Next
    End Sub

    Private Function ShouldCopyFile(sourceFile As String, destFile As String) As Boolean
        ' If destination file doesn't exist, copy
        If Not File.Exists(destFile) Then
            Return True
        End If

        ' If file sizes are different, copy
        Dim sourceInfo As New FileInfo(sourceFile)
        Dim destInfo As New FileInfo(destFile)

        ' Comparing sizes first avoids reading both files to hash them whenever the lengths
        ' already differ.
        If sourceInfo.Length <> destInfo.Length Then
            Return True
        End If

        ' If file sizes match, compare file hashes
        Try
            ' If hashes don't match, copy
            Return GetFileHash(sourceFile) <> GetFileHash(destFile)
        Catch ex As Exception
            ' If the hash check fails, compare last write times
            WriteLog($"CRC check failed for {sourceFile}, using size comparison")
            ' Reached only when the sizes already match and hashing failed, so differing
            ' last-write times decide whether the file counts as changed.
            Return sourceInfo.LastWriteTime <> destInfo.LastWriteTime
        End Try
    End Function

    Private Function GetFileHash(filePath As String) As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Using stream As FileStream = File.OpenRead(filePath)
                Dim hash As Byte() = md5.ComputeHash(stream)
                ' The MD5 bytes become lowercase hex without separators, for example bytes AB 01
                ' give "AB-01" and then "ab01".
                Return BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant()
            End Using
        End Using
    End Function

    Private Sub WriteLog(message As String)
        Try
            ' Each line reads "yyyy-MM-dd HH:mm:ss - message". A failed append is ignored so
            ' logging never stops a sync.
            File.AppendAllText(logFilePath, $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} - {message}{Environment.NewLine}")
        Catch ex As Exception
            ' Silently fail if logging fails
        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Start sync immediately
        If Not isShuttingDown Then Timer1.Stop() ' in place of a pending automatic sync
        ToolStripStatusLabel1.Text = "Syncing..."
        ' PerformSync runs synchronously and returns only after the sync has finished, failed or
        ' been cancelled, or at once while another sync is running.
        PerformSync()

        ' Show confirmation on success (provides user feedback)
        If syncSucceeded Then
            MessageBox.Show("Sync operation completed successfully!", "Sync Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Class
