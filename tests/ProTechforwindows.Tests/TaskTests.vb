''' <summary>
''' Each task ticked alone and started from the main window, as a user does: its commands run to
''' the end (Wine's tools or the stand-ins), the log gets its steps and the tools' output, its
''' status label its mark, the overall bar 100 and the completion report follows.
''' </summary>
Public Class TaskTests
    ''' <summary>
    ''' Matches a bracketed date and time with a four-digit year and two-digit fields, followed by
    ''' spaces. Text that follows it in a pattern must appear as a stamped log line.
    ''' </summary>
    Private Const Stamp As String = "\[\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\] +"

    ''' <summary>
    ''' Each call uses a fresh Driver, ticks only the given box and waits up to the given number of
    ''' seconds. It checks the report, the label's mark, a full bar, the box being unticked again
    ''' and the log's heading, then returns the log for task-specific checks.
    ''' </summary>
    Private Function RunAlone(box As Func(Of MainForm, CheckBox), status As Func(Of MainForm, Label), mark As String, heading As String, Optional seconds As Integer = 180) As String
        Using program As New Driver()
            Dim report As String = program.RunTasks(seconds, box)
            Assert.Equal(program.OnUi(Function(m) varMulti(33, varLanguageNumber)), report)
            ' An invisible label yields "hidden", so a missing mark fails with a readable value
            ' rather than the label's stale text.
            Assert.Equal(mark, program.OnUi(Function(m) If(status(m).Visible, status(m).Text, "hidden")))
            Assert.Equal(100, program.OnUi(Function(m) m.ToolStripProgressBar.Value))
            Assert.False(program.OnUi(Function(m) box(m).Checked))
            ' No task window goes on counting idle minutes (and renaming itself) once it is done.
            Assert.False(program.OnUi(Function(m) Pro_Tech_for_windows.My.MyProject.Forms.Form_DISM.Timer2.Enabled OrElse Pro_Tech_for_windows.My.MyProject.Forms.Form_SFC.Timer2.Enabled))
            Dim log As String = program.Log()
            Assert.Contains(heading, log)
            Assert.Contains(program.OnUi(Function(m) varMulti(32, varLanguageNumber)), log)
            Return log
        End Using
    End Function

    <Fact>
    Public Sub NetworkCacheResetRunsItsSixSteps()
        Dim log = RunAlone(Function(m) m.CheckBoxNetworkCacheReset, Function(m) m.Label_NCR, "a", "Network Cache Reset")
        ' (.|\n)* is used because "." does not match a newline by default in .NET. The steps must
        ' therefore occur in this order, even across lines.
        Assert.Matches("Flush DNS(.|\n)*Firewall(.|\n)*Branchcache(.|\n)*IPv4(.|\n)*IPv6(.|\n)*Winsock Reset", log)
        Assert.Matches(Stamp & "\S", log)
    End Sub

    <Fact>
    Public Sub DiskCheckSchedulesTheSystemDrive()
        Dim log = RunAlone(Function(m) m.CheckBoxHDDCheckdisk, Function(m) m.Label_OSChkDsk, "a", "HDD CheckDisk")
        Assert.Matches(Stamp & "C: will be checked at the next restart", log)
    End Sub

    <Fact>
    Public Sub HibernationFileIsTurnedOffThenOn()
        Dim log = RunAlone(Function(m) m.CheckBoxHibernationResetFile, Function(m) m.Label_HRF, "a", "Hibernation Reset File")
        Assert.Matches(Stamp & "Hibernation turned off(.|\n)*Enable Hibernation(.|\n)*Hibernation turned on", log)
    End Sub

    <Fact>
    Public Sub PageFileIsRenewedWhereOneExists()
        ' An empty file is enough for the task to find a page file. The Finally block removes it
        ' even when an assertion fails, so the no-page-file test still finds none.
        IO.File.WriteAllText("C:\pagefile.sys", "")
        Try
            Dim log = RunAlone(Function(m) m.CheckBoxRenewingPageFile, Function(m) m.Label_RPF, "a", "Renewing PageFile")
            ' Four backslashes in the pattern match two in the log, so the path is expected there
            ' with its backslash doubled.
            Assert.Matches("AutomaticManagedPageFile=False(.|\n)*Deleting Old PageFile System \*\*\*C:\\\\pagefile.sys(.|\n)*Instance deletion successful(.|\n)*AutomaticManagedPageFile=True", log)
        Finally
            IO.File.Delete("C:\pagefile.sys")
        End Try
    End Sub

    <Fact>
    Public Sub PageFileTaskFailsWithoutAPageFile()
        ' With no page file the label is expected to show "r" and the log to say why, while the
        ' completion report still follows. Sixty seconds suffices for this short path.
        Dim log = RunAlone(Function(m) m.CheckBoxRenewingPageFile, Function(m) m.Label_RPF, "r", "Renewing PageFile", 60)
        Assert.Contains("Pagefile.sys doesn't exist", log)
    End Sub

    <Fact>
    Public Sub PrintSpoolerIsStoppedEmptiedAndStarted()
        ' A folder placed in the spooler's queue directory stands for a queued job.
        Dim queued As String = Environment.SystemDirectory & "\spool\printers\queued"
        IO.Directory.CreateDirectory(queued)
        Dim log = RunAlone(Function(m) m.CheckBoxRPS, Function(m) m.Label_RPS, "a", "Renewing Print Spooler")
        Assert.Matches("Stop Spooler(.|\n)*Emptying the print list(.|\n)*Starting Spooler", log)
        ' Regex.Escape is needed because the path's backslashes and dots are regex metacharacters.
        Assert.Matches(Stamp & Regex.Escape(queued), log)
        Assert.False(IO.Directory.Exists(queued))
        ' The queued entry is removed while the printers folder itself stays, so the queue is
        ' emptied rather than deleted.
        Assert.True(IO.Directory.Exists(IO.Path.GetDirectoryName(queued)))
    End Sub

    <Fact>
    Public Sub WindowsUpdateIsResetToTheLastStep()
        ' This task gets the longest wait of all, 300 seconds.
        Dim log = RunAlone(Function(m) m.CheckBoxWinUpdate, Function(m) m.Label_WinUpdate, "a", "Windows Update", 300)
        Assert.Matches("Deleting Software Distribution files(.|\n)*Deleting CatRoot2 files(.|\n)*local system policies", log)
        Assert.Matches(Stamp & "Computer Policy update has completed successfully.", log)
    End Sub

    <Fact>
    Public Sub DismReachesItsEndFromTheProgressLines()
        Dim log = RunAlone(Function(m) m.CheckBoxDISM, Function(m) m.Label_DISM, "a", "Deployment Image & Servicing Management", 120)
        Assert.Matches(Stamp & "The restore operation completed successfully.", log)
        ' DISM's reach is logged with one decimal place, unlike SFC's whole-number "100%" below.
        Assert.Contains("Dism Reach: 100.0%", log)
    End Sub

    <Fact>
    Public Sub SfcReachesItsEndFromTheProgressLines()
        Dim log = RunAlone(Function(m) m.CheckBoxSFC, Function(m) m.Label_SFC, "a", "System File Checker", 120)
        Assert.Matches(Stamp & "Beginning verification phase of system scan.", log)
        Assert.Contains("SFC Reach: 100%", log)
    End Sub

    <Fact>
    Public Sub TempDataIsDeleted()
        ' A subfolder holding a file and a loose file in the user's temp folder must both be gone
        ' after the task.
        Dim leftOver As String = IO.Path.Combine(IO.Path.GetTempPath(), "left-over")
        IO.Directory.CreateDirectory(leftOver)
        IO.File.WriteAllText(IO.Path.Combine(leftOver, "file.tmp"), "x")
        Dim loose As String = IO.Path.Combine(IO.Path.GetTempPath(), "loose.tmp")
        IO.File.WriteAllText(loose, "x")
        Dim log = RunAlone(Function(m) m.CheckBoxDeleteAllTempOSFiles, Function(m) m.Label_DATOSF, "a", "Delete All Temp Data")
        Assert.Matches("user temp files(.|\n)*SuperFetch(.|\n)*Windows temp files(.|\n)*Empty RecycleBin", log)
        Assert.False(IO.Directory.Exists(leftOver))
        Assert.False(IO.File.Exists(loose))
        ' The folders are emptied, not removed.
        For Each folder As String In {IO.Path.GetTempPath(), Environment.GetEnvironmentVariable("windir") & "\temp", Environment.GetEnvironmentVariable("windir") & "\prefetch"}
            Assert.True(IO.Directory.Exists(folder), folder)
        Next
    End Sub
End Class
