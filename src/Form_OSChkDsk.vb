' Schedules a disk check on every fixed drive by running one cmd.exe command at a time and
' chaining each next command from the previous process's exit. Load reads the drive list into the
' Drives table, marks the system drive dirty, and sets ChkDskProcess to 0. Each exit calls
' FN_ChkDskProcess, which uses ChkDskProcess, DriveDirty and DriveChkDsk to pick the next step.
' Once ChkDskProcess reaches CountDrives, the form reports completion to the main form, and
' closing it opens the next queued task form.
Imports System.IO
Imports System.Text
Imports PublicVariables
Imports Module_PublicFunctions

Public Class Form_OSChkDsk
    Dim SysMainDirectory As String = Environment.SystemDirectory
    Dim TerminalCommand As String = SysMainDirectory & "\cmd.exe"
    Dim TerminalCommandArguments As String = 0
    Dim varOption As String = 0
    Dim ChkDskProcess As Integer = -1
    ''' <summary>
    ''' Drives holds one column per drive, with rows 0 label, 1 name, 2 type, 3 ready, 4 format, 5
    ''' total MB, 6 available MB, 7 root and 8 total free MB. Drives are indexed on the last
    ''' dimension because ReDim Preserve can only grow that one.
    ''' </summary>
    Dim allDrives = System.IO.DriveInfo.GetDrives(), Drives(8, 0)
    Dim CountDrives, CountFixedDrives As Integer
    Dim DriveDirty, DriveChkDsk As Boolean
    Dim SysOSDrive As String = System.IO.Path.GetPathRoot(Environment.SystemDirectory)

    ''' <summary>
    ''' CountDrives is not reset here, so columns are appended after any earlier ones; Load calls
    ''' this once.
    ''' </summary>
    Public Sub Reload()
        TerminalCommand = SysMainDirectory & "\cmd.exe"
        allDrives = System.IO.DriveInfo.GetDrives()
        For Each drive As System.IO.DriveInfo In allDrives
            If drive.Name IsNot Nothing Then
                ReDim Preserve Drives(8, CountDrives)
                ' Properties such as VolumeLabel or TotalSize throw on drives that are not ready,
                ' so a failing read leaves that cell empty and the rest of the column still fills.
                On Error Resume Next
                Drives(0, CountDrives) = drive.VolumeLabel
                Drives(1, CountDrives) = drive.Name
                Drives(2, CountDrives) = drive.DriveType.ToString
                If drive.DriveType.ToString = "Fixed" Then CountFixedDrives += 1
                Drives(3, CountDrives) = drive.IsReady
                Drives(4, CountDrives) = drive.DriveFormat
                Drives(7, CountDrives) = drive.RootDirectory.ToString
                ' Byte counts become megabytes with two decimals, e.g. 1073741824 / 1024 / 1024
                ' gives "1,024.00" in a culture with a comma group separator.
                Drives(5, CountDrives) = Format(drive.TotalSize / 1024 / 1024, "N2")
                Drives(6, CountDrives) = Format(drive.AvailableFreeSpace / 1024 / 1024, "N2")
                Drives(8, CountDrives) = Format(drive.TotalFreeSpace / 1024 / 1024, "N2")
                CountDrives += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs one hidden command, posts each stdout and stderr line with a timestamp to the main
    ''' form's log, and on exit either starts the next drive step or finishes the whole run.
    ''' </summary>
    Private Sub StartProcess(ByVal FileName As String, ByVal Arguments As String)
        ' Code page 850 can only be resolved after Load registers the code-pages provider.
        Dim psi As New ProcessStartInfo() With {
            .FileName = FileName,
            .Arguments = Arguments,
            .WorkingDirectory = Path.GetDirectoryName(FileName),
            .RedirectStandardOutput = True,
            .RedirectStandardError = True,
            .UseShellExecute = False,
            .CreateNoWindow = True,
            .StandardOutputEncoding = System.Text.Encoding.GetEncoding(850),
            .StandardErrorEncoding = System.Text.Encoding.GetEncoding(850)
        }

        Dim p As New Process() With {
            .StartInfo = psi,
            .EnableRaisingEvents = True,
            .SynchronizingObject = Me
        } ' Asigna el formulario actual como el objeto de sincronización
        p.Start()

        Try
            AddHandler p.OutputDataReceived, Sub(sender, e)
                                                 If Not String.IsNullOrEmpty(e.Data) Then
                                                     ' BeginInvoke posts the append to this form's UI
                                                     ' thread, because data events arrive on a background
                                                     ' thread.
                                                     BeginInvoke(New MethodInvoker(Sub()
                                                                                       timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                                       TextData = $"[{timestamp}] {e.Data}"
                                                                                       MainForm.RichTextBox1.AppendText(TextData + Environment.NewLine)
                                                                                       MainForm.RichTextBox1.ScrollToCaret()
                                                                                   End Sub))
                                                 End If
                                             End Sub

            AddHandler p.ErrorDataReceived, Sub(sender, e)
                                                If Not String.IsNullOrEmpty(e.Data) Then
                                                    BeginInvoke(New MethodInvoker(Sub()
                                                                                      timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                                      TextData = $"[{timestamp}] {e.Data}"
                                                                                      MainForm.RichTextBox1.AppendText(TextData + Environment.NewLine)
                                                                                      MainForm.RichTextBox1.ScrollToCaret()
                                                                                  End Sub))
                                                End If
                                            End Sub
        Catch Ex As Exception
            Console.WriteLine(Ex.Message)
            MsgBox(varMulti(51, varLanguageNumber) & Ex.Message & vbCrLf & varMulti(52, varLanguageNumber), MsgBoxStyle.Critical, varMulti(40, varLanguageNumber))
            MainForm.RichTextBox1.AppendText(varMulti(51, varLanguageNumber) & Ex.Message & vbCrLf & vbCrLf)
        End Try

        ' The output is read from here on, once its handlers are attached, so no line is lost.
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()

        ' SynchronizingObject = Me raises Exited on the form's thread, so this handler sets
        ' controls directly.
        AddHandler p.Exited, Async Sub(source As Object, ev As EventArgs)
                                 Await p.WaitForExitAsync() ' the last output lines are read before Close drops them
                                 p.Close()
                                 If p IsNot Nothing Then
                                     p.Dispose()
                                 End If
                                 MainForm.RichTextBox1.AppendText(vbCrLf)
                                 MainForm.RichTextBox1.ScrollToCaret()
                                 ' ChkDskProcess is still within range, so further drives remain
                                 ' and the chain continues.
                                 If varOption = "HDD CheckDisk" And ChkDskProcess >= 0 And ChkDskProcess < CountDrives Then
                                     FN_ChkDskProcess()
                                 ElseIf varOption = "HDD CheckDisk" Then
                                     Text = "HDD CheckDisk its Ready ..."
                                     ' After the last step ChkDskProcess equals CountDrives, e.g.
                                     ' 100 / 3 * 3 = 100%.
                                     ProgressBar1.Value = CInt(100 / CountDrives * ChkDskProcess)
                                     lblPercentage.Text = ProgressBar1.Value & "%"
                                     ChkDskProcess = -1
                                     DriveDirty = False
                                     DriveChkDsk = False
                                     MainForm.CheckBoxHDDCheckdisk.Checked = False
                                     MainForm.Label_OSChkDsk.Text = "a"
                                     MainForm.Label_OSChkDsk.ForeColor = Color.DarkGreen
                                     MainForm.Label_OSChkDsk.Visible = True
                                     varPendingProcesses -= 1
                                     ' Main progress counts finished tasks, e.g. 3 selected with 1
                                     ' pending left gives Int(2 / 3 * 100) = 66.
                                     MainForm.ToolStripProgressBar.Value = Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100)
                                     varTaskCompleted = True
                                     FormTimerBar.ShowDialog()
                                 End If
                             End Sub
    End Sub
    ''' <summary>
    ''' The form is fixed at 521x86 and centred, e.g. on a 1920-wide screen its left edge is
    ''' CInt(960 - 260.5) = 700. It then starts the first step, which marks the system drive dirty.
    ''' </summary>
    Private Sub Form_OSChkDsk_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Without this registration, Encoding.GetEncoding(850) in StartProcess is not available.
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        AutoScaleMode = AutoScaleMode.None
        Size = New Size(521, 86)
        MaximumSize = Size
        MinimumSize = Size
        ProgressBar1.Size = New Size(390, 23)
        ProgressBar1.MaximumSize = ProgressBar1.Size
        ProgressBar1.MinimumSize = ProgressBar1.Size
        ProgressBar1.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        Close_FormTimeBar()
        Call MainInterface.DisableAltF4(Me)
        Reload()
        ' ChkDskProcess and varOption must be set before the first process exits, or the Exited
        ' handler will not continue the chain.
        ChkDskProcess = 0
        varOption = "HDD CheckDisk"
        If Form_DATOSF.Visible = True Then Form_DATOSF.Hide()
        If Form_HRF.Visible = True Then Form_HRF.Hide()
        If Form_NCR.Visible = True Then Form_NCR.Hide()
        If Form_SFC.Visible = True Then Form_SFC.Hide()
        If Form_DISM.Visible = True Then Form_DISM.Hide()
        If Form_RPF.Visible = True Then Form_RPF.Hide()
        If Form_PrintSpooler.Visible = True Then Form_PrintSpooler.Hide()
        If Form_WinUpdate.Visible = True Then Form_WinUpdate.Hide()
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        WindowState = FormWindowState.Normal
        StartPosition = FormStartPosition.Manual
        SetBounds(CInt((screenWidth / 2) - (Width / 2)), CInt((screenHeight / 2) - (Height / 2)), Width, Height)

        RichTextBox1_MainTitles("HDD CheckDisk")
        RichTextBox1_SubTitles("*** Schedule drive ", SysOSDrive, " ***")
        Me.Text = "HDD CheckDisk is scheduling drive " & SysOSDrive & ". Please wait ..."
        DriveChkDsk = False
        DriveDirty = True
        ' The trailing backslash is removed, so "C:\" becomes "C:".
        TerminalCommandArguments = "/c fsutil dirty set " & SysOSDrive.Replace("\", "")
        StartProcess(TerminalCommand, TerminalCommandArguments)
    End Sub
    ''' <summary>
    ''' Acts on one drive per call, alternating between marking a fixed drive dirty and running
    ''' chkntfs /c on it. The index advances only after the chkntfs or skip step, so each fixed
    ''' drive takes two process runs. Example with C: Fixed, D: CDRom, E: Fixed: C: is scheduled, D:
    ''' is queried and skipped, then E: is marked dirty and scheduled.
    ''' </summary>
    Function FN_ChkDskProcess()
        ' This branch handles only the first call: the system drive was already marked dirty in
        ' Load, and here it must be column 0, fixed, and match SysOSDrive.
        If ChkDskProcess = 0 And Drives(2, 0) = "Fixed" And DriveChkDsk = False And DriveDirty = True And SysOSDrive = Drives(1, ChkDskProcess) Then
            DriveDirty = False
            DriveChkDsk = True
            TerminalCommandArguments = "/c chkntfs /c " & SysOSDrive.Replace("\", "")
            ChkDskProcess += 1
            StartProcess(TerminalCommand, TerminalCommandArguments)

        ElseIf DriveDirty = False And Drives(2, ChkDskProcess) = "Fixed" Then
            ' Progress divides by CountDrives - 1, e.g. with 3 drives and index 1 it shows 50%.
            ProgressBar1.Value = CInt(100 / (CountDrives - 1) * ChkDskProcess)
            lblPercentage.Text = ProgressBar1.Value & "%"
            RichTextBox1_SubTitles("*** Schedule drive ", Drives(1, ChkDskProcess), " ***")
            Me.Text = "HDD CheckDisk is scheduling drive " + Drives(1, ChkDskProcess) + ". Please wait ..."
            DriveDirty = True
            DriveChkDsk = False
            TerminalCommandArguments = "/c fsutil dirty set " + Drives(1, ChkDskProcess).Replace("\", "")
            StartProcess(TerminalCommand, TerminalCommandArguments)

        ElseIf DriveChkDsk = False And Drives(2, ChkDskProcess) = "Fixed" Then
            DriveDirty = False
            DriveChkDsk = True
            TerminalCommandArguments = "/c chkntfs /c " + Drives(1, ChkDskProcess).Replace("\", "")
            ChkDskProcess += 1
            StartProcess(TerminalCommand, TerminalCommandArguments)

        Else
            ProgressBar1.Value = CInt(100 / (CountDrives - 1) * ChkDskProcess)
            lblPercentage.Text = ProgressBar1.Value & "%"
            RichTextBox1_SubTitles("*** Skipping drive ", Drives(1, ChkDskProcess), " ***")
            Me.Text = "HDD CheckDisk is skipping drive " + Drives(1, ChkDskProcess) + ". Please wait ..."
            ' A skipped drive is only queried, not marked dirty, and counts as done, so the next
            ' fixed drive is marked and scheduled in full.
            DriveDirty = False
            DriveChkDsk = True
            TerminalCommandArguments = "/c fsutil dirty query " + Drives(1, ChkDskProcess).Replace("\", "")
            ChkDskProcess += 1
            StartProcess(TerminalCommand, TerminalCommandArguments)

        End If
        ' No caller uses the returned value.
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the first pending task form in the fixed order 1, 4, 8, 9, 6, 7, 3, and only that one.
    ''' Each of those forms carries the queue forward.
    ''' </summary>
    Private Sub Form_OSChkDsk_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        If varToDo(1) = True Then
            Form_HRF.ShowDialog()
        ElseIf varToDo(4) = True Then
            Form_RPF.ShowDialog()
        ElseIf varToDo(8) = True Then
            Form_PrintSpooler.ShowDialog()
        ElseIf varToDo(9) = True Then
            Form_WinUpdate.ShowDialog()
        ElseIf varToDo(6) = True Then
            Form_DISM.ShowDialog()
        ElseIf varToDo(7) = True Then
            Form_SFC.ShowDialog()
        ElseIf varToDo(3) = True Then
            Form_DATOSF.ShowDialog()
        End If
    End Sub

End Class
