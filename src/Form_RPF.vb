' Renews the Windows page file through a chain of hidden cmd.exe runs of wmic, logging their
' output to the main form and advancing one step each time a run exits. On load, Reload finds
' pagefile.sys at the root of each fixed drive; if any exist, step 1 turns off automatic page-file
' management. After that, FN_RenewingPageFileProcess is called from each process's Exited handler
' to delete each found page file one run at a time, turn automatic management back on, and finally
' mark the task done on the main form. The step number in RenewingPageFileProcess and the per-file
' index in Counter are the shared state that carries the sequence across runs. Closing the form
' opens the next pending task form.
Imports System.IO
Imports System.Text
Imports System.Diagnostics

Public Class Form_RPF
    Dim SysMainDirectory As String = Environment.SystemDirectory
    Dim TerminalCommand As String = SysMainDirectory + "\cmd.exe"
    Dim TerminalCommandArguments As String = CStr(0)
    ''' <summary>
    ''' Current step of the sequence: 1 disable, 2 delete files, 3 enable, 4 finish; 0 means idle,
    ''' and the Exited handler only advances while it is 1 to 4.
    ''' </summary>
    Dim RenewingPageFileProcess As Integer = 0
    ''' <summary>
    ''' Must equal "RenewingPageFile" for an exiting process to advance the sequence; Load sets it.
    ''' </summary>
    Dim varOption As String = CStr(0)
    Dim ComputerName As String = My.Computer.Name

    ''' <summary>
    ''' Found page-file paths, stored from index 1 up with doubled backslashes; index 0 is never
    ''' filled.
    ''' </summary>
    Dim SysPageFile(0) As Object
    Dim SysPageFileExist As Boolean = False
    Dim allDrives As Object = IO.DriveInfo.GetDrives()
    ''' <summary>
    ''' One column per drive and nine attribute rows (0 label, 1 root name, 2 type, 3 ready, 4
    ''' format, 5 total MB, 6 available MB, 7 root directory, 8 free MB); drives sit in the last
    ''' dimension because ReDim Preserve can only grow that one.
    ''' </summary>
    Dim Drives(8, 0) As Object
    Dim CountDrives As Integer = 0
    Dim CountFixedDrives As Integer = 0
    ''' <summary>
    ''' Number of page files found, which is also the last filled index of SysPageFile.
    ''' </summary>
    Dim HowManyPageFileExist As Integer = 0
    ''' <summary>
    ''' Index of the page file being deleted in step 2; while it is nonzero,
    ''' FN_RenewingPageFileProcess stays on step 2 instead of advancing.
    ''' </summary>
    Dim Counter As Integer = 0

    ''' <summary>
    ''' Fills Drives and SysPageFile from the drive list taken when the form was created. The
    ''' counters are fields that are not reset here, so a second call would append to what the first
    ''' one found.
    ''' </summary>
    Sub Reload()
        lblPercentage.Text = "%"
        TerminalCommand = SysMainDirectory + "\cmd.exe"

        For Each s As IO.DriveInfo In allDrives
            If s.Name IsNot Nothing Then
                ReDim Preserve Drives(8, CountDrives)
                ' Properties of a drive that is not ready throw; errors are skipped, so such cells
                ' stay Nothing and the loop goes on to the next drive.
                On Error Resume Next
                Drives(0, CountDrives) = s.VolumeLabel 'Volume Name
                Drives(1, CountDrives) = s.Name ' Letter Drives 
                Drives(2, CountDrives) = s.DriveType.ToString ' [Network][USB][CD-ROM]
                If s.DriveType.ToString = "Fixed" Then
                    CountFixedDrives += 1
                End If
                Drives(3, CountDrives) = s.IsReady
                Drives(4, CountDrives) = s.DriveFormat
                Drives(7, CountDrives) = s.RootDirectory.ToString
                ' Bytes to megabytes with two decimals, e.g. 549755813888 bytes becomes
                ' 524,288.00, with separators from the current culture.
                Drives(5, CountDrives) = Format(s.TotalSize / 1024 / 1024, "N2")
                Drives(6, CountDrives) = Format(s.AvailableFreeSpace / 1024 / 1024, "N2")
                Drives(8, CountDrives) = Format(s.TotalFreeSpace / 1024 / 1024, "N2")
                CountDrives += 1
            End If
        Next

        Dim SysPageFilePath As String
        SysPageFilePath = Nothing

        For i As Integer = 0 To CountDrives - 1
            ' Only fixed drives are checked; a root name such as "C:\" gives the path
            ' "C:\pagefile.sys".
            If Drives(2, i) = "Fixed" Then
                SysPageFilePath = Drives(1, i) + "pagefile.sys"
                If My.Computer.FileSystem.FileExists(SysPageFilePath) Then
                    SysPageFileExist = True
                    HowManyPageFileExist += 1
                    ReDim Preserve SysPageFile(HowManyPageFileExist)
                    ' Backslashes are doubled, giving "C:\\pagefile.sys", because the path is
                    ' later placed in a wmic where clause whose WQL string literals treat the
                    ' backslash as an escape.
                    SysPageFile(HowManyPageFileExist) = SysPageFilePath.Replace("\", "\\")
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs a console command hidden, streams each stdout and stderr line with a timestamp into the
    ''' main form's log, and on exit calls FN_RenewingPageFileProcess for the next step. It returns
    ''' right after starting the process, so the steps chain through Exited rather than through this
    ''' method's caller.
    ''' </summary>
    Private Sub StartProcess(FileName As String, Arguments As String)
        ' Code page 850 decodes the console output; it is only available because Load registers
        ' the code-pages provider first.
        Dim processInfo As ProcessStartInfo = New ProcessStartInfo() With {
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

        ' SynchronizingObject makes the Exited event run on the form's UI thread.
        Dim proc As Process = New Process() With {
            .StartInfo = processInfo,
            .EnableRaisingEvents = True,
            .SynchronizingObject = Me
        }

        proc.Start()

        Try
            ' Output events arrive on a pool thread, so each line is posted to the UI thread with
            ' BeginInvoke; empty lines and the null that marks the end of the stream are dropped.
            AddHandler proc.OutputDataReceived, Sub(sender, e)
                                                            If Not String.IsNullOrEmpty(e.Data) Then
                                                                Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                                     timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                                                     TextData = "[" + timestamp + "] " + e.Data
                                                                                                     MainForm.RichTextBox1.AppendText(TextData & Environment.NewLine)
                                                                                                     MainForm.RichTextBox1.ScrollToCaret()
                                                                                                 End Sub))
                                                            End If
                                                        End Sub
            AddHandler proc.ErrorDataReceived, Sub(sender, e)
                                                            If Not String.IsNullOrEmpty(e.Data) Then
                                                                Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                                     timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                                                     TextData = "[" + timestamp + "] " + e.Data
                                                                                                     MainForm.RichTextBox1.AppendText(TextData & Environment.NewLine)
                                                                                                     MainForm.RichTextBox1.ScrollToCaret()
                                                                                                 End Sub))
                                                            End If
                                                        End Sub
        Catch ex As Exception
            ' A failure while attaching the handlers is shown in a message box and added to the
            ' main log, using texts from varMulti for the current language.
            Console.WriteLine(ex.Message)
            MsgBox(varMulti(51, varLanguageNumber) + ex.Message + Chr(13) + Chr(10) + varMulti(52, varLanguageNumber), MsgBoxStyle.Critical, varMulti(40, varLanguageNumber))
            MainForm.RichTextBox1.AppendText(varMulti(51, varLanguageNumber) + ex.Message + Chr(13) + Chr(10) + Chr(13) + Chr(10))
        End Try

        ' The output is read from here on, once its handlers are attached, so no line is lost.
        proc.BeginOutputReadLine()
        proc.BeginErrorReadLine()

        AddHandler proc.Exited, Async Sub(source, ev)
                                            With proc
                                                Await .WaitForExitAsync() ' the last output lines are read before Close drops them
                                                .Close()
                                                If proc IsNot Nothing Then proc.Dispose()
                                            End With
                                            ' After the run ends and is released, a blank line
                                            ' separates its output from the next run's.
                                            MainForm.RichTextBox1.AppendText(Chr(13) + Chr(10))
                                            MainForm.RichTextBox1.ScrollToCaret()
                                            ' After step 4 resets the step to 0, later exits no
                                            ' longer call the step function.
                                            If varOption = "RenewingPageFile" And RenewingPageFileProcess > 0 And RenewingPageFileProcess < 5 Then
                                                FN_RenewingPageFileProcess()
                                            End If
                                        End Sub
    End Sub

    ''' <summary>
    ''' Starts the sequence: sizes and centres the form, hides other task forms, finds page files,
    ''' then either launches step 1 or, with no page file, marks the task finished at once.
    ''' </summary>
    Private Sub Form_RPF_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Must run before StartProcess asks for code page 850, which .NET does not provide without
        ' this provider.
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)

        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Size = New System.Drawing.Size(521, 86)
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size
        Me.ProgressBar1.Size = New System.Drawing.Size(390, 23)
        Me.ProgressBar1.MaximumSize = Me.ProgressBar1.Size
        Me.ProgressBar1.MinimumSize = Me.ProgressBar1.Size
        Me.ProgressBar1.Anchor = AnchorStyles.Top + AnchorStyles.Left


        Close_FormTimeBar()
        MainInterface.DisableAltF4(Me)
        Reload()

        RenewingPageFileProcess = 1
        varOption = "RenewingPageFile"

        If Form_DATOSF.Visible = True Then
            Form_DATOSF.Hide()
        End If
        If Form_HRF.Visible = True Then
            Form_HRF.Hide()
        End If
        If Form_OSChkDsk.Visible = True Then
            Form_OSChkDsk.Hide()
        End If
        If Form_NCR.Visible = True Then
            Form_NCR.Hide()
        End If
        If Form_SFC.Visible = True Then
            Form_SFC.Hide()
        End If
        If Form_DISM.Visible = True Then
            Form_DISM.Hide()
        End If
        If Form_PrintSpooler.Visible = True Then
            Form_PrintSpooler.Hide()
        End If
        If Form_WinUpdate.Visible = True Then
            Form_WinUpdate.Hide()
        End If

        Dim ScreenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim ScreenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.Manual
        ' Centres on the primary screen, e.g. a 1920x1080 screen and a 521x86 form give left
        ' 699.5, rounded to 700, and top 497.
        Me.SetBounds((ScreenWidth / 2) - (Me.Width / 2), (ScreenHeight / 2) - ((Me.Height) / 2), Me.Width, Me.Height)

        RichTextBox1_MainTitles("Renewing PageFile")

        If SysPageFileExist = True Then
            RichTextBox1_SubTitles("*** Disable PageFile System ***", "", "")

            Me.Text = "Renewing PageFile is disabling PageFile System. Please wait ..."
            ' Step 1 turns off automatic page-file management for this computer; the exit of this
            ' run triggers step 2.
            TerminalCommandArguments = "/c wmic computersystem where name=" + Chr(34) + ComputerName + Chr(34) + " set AutomaticManagedPageFile=False"
            StartProcess(TerminalCommand, TerminalCommandArguments)
        Else
            ' With no page file there is nothing to renew, so the task is reported as finished
            ' with a red mark instead of the green one used on success.
            ProgressBar1.Value = 100
            lblPercentage.Text = ProgressBar1.Value & "%"
            RenewingPageFileProcess = 0
            Me.Text = "Renewing PageFile - PageFile System doesn't exist."
            MainForm.RichTextBox1.AppendText("Pagefile.sys doesn't exist, check your Virtual Memory System settings")
            MainForm.RichTextBox1.AppendText(Global.System.Environment.NewLine)
            MainForm.RichTextBox1.ScrollToCaret()
            MainForm.CheckBoxRenewingPageFile.Checked = False
            MainForm.Label_RPF.Visible = True
            MainForm.Label_RPF.Text = "r"
            MainForm.Label_RPF.ForeColor = Color.Red
            MainForm.Label_RPF.Visible = True
            varPendingProcesses -= 1
            ' Overall progress is truncated, e.g. 3 selected tasks with 1 still pending gives
            ' Int(2 / 3 * 100) = 66.
            MainForm.ToolStripProgressBar.Value = CInt(Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100))
            varTaskCompleted = True
            FormTimerBar.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Called once per finished process; it moves to the next step only when Counter is 0, so step
    ''' 2 repeats once per page file. With two page files the calls run: step 2 deletes file 1
    ''' (Counter 1), step 2 deletes file 2 (Counter back to 0), step 3 enables, step 4 finishes.
    ''' </summary>
    Public Function FN_RenewingPageFileProcess()
        If Counter = 0 Then
            RenewingPageFileProcess += 1
        End If

        Select Case RenewingPageFileProcess
            ' Step 1's work is started by Load, so nothing is done here.
            Case 1
            Case 2
                ' The bar shows one third per finished step: 33.33 and 66.67 become 33 and 67 when
                ' stored as Integer, and step 4 gives 100.
                ProgressBar1.Value = 33.333333333333336 * (RenewingPageFileProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                If Counter <= HowManyPageFileExist Then
                    Counter += 1
                    If SysPageFile(Counter) IsNot Nothing Then
                        RichTextBox1_SubTitles("*** Deleting Old PageFile System ***" + SysPageFile(Counter), "", "")
                        Me.Text = "Renewing PageFile is deleting Old PageFile System. " + SysPageFile(Counter) + " Please wait ..."
                        TerminalCommandArguments = "/c wmic pagefileset where name=" + Chr(34) + SysPageFile(Counter) + Chr(34) + " delete"
                        ' Pauses one second on the UI thread before each delete starts.
                        Threading.Thread.Sleep(1000)
                        StartProcess(TerminalCommand, TerminalCommandArguments)
                        ' After the last file, Counter returns to 0 so the next exit advances to
                        ' step 3.
                        If Counter = HowManyPageFileExist Then
                            Counter = 0
                        End If
                    End If
                Else
                    ' Counter is past the last file, so it is reset and the next call advances.
                    Counter = 0
                End If
            Case 3
                ProgressBar1.Value = 33.333333333333336 * (RenewingPageFileProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Enable PageFile System ***", "", "")
                Me.Text = "Renewing PageFile is enabling PageFile System. Please wait ..."
                TerminalCommandArguments = "/c wmic computersystem where name=" + Chr(34) + ComputerName + Chr(34) + " set AutomaticManagedPageFile=True"
                StartProcess(TerminalCommand, TerminalCommandArguments)
            Case 4
                Me.Text = "Renewing PageFile its Ready ..."
                ProgressBar1.Value = 33.333333333333336 * (RenewingPageFileProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                ' Step 0 keeps the Exited handler from calling this function again.
                RenewingPageFileProcess = 0
                MainForm.CheckBoxRenewingPageFile.Checked = False
                MainForm.Label_RPF.Text = "a"
                MainForm.Label_RPF.ForeColor = Color.DarkGreen
                MainForm.Label_RPF.Visible = True
                varPendingProcesses -= 1
                MainForm.ToolStripProgressBar.Value = CInt(Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100))
                varTaskCompleted = True
                ' ShowDialog blocks here until the timer bar form closes.
                FormTimerBar.ShowDialog()
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens only the first pending follow-up task, checking varToDo in the order 8, 9, 6, 7, 3;
    ''' the opened form is modal, so this handler waits for it.
    ''' </summary>
    Private Sub Form_RPF_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        If varToDo(8) = True Then
            Form_PrintSpooler.ShowDialog()
        Else
            If varToDo(9) = True Then
                Form_WinUpdate.ShowDialog()
            Else
                If varToDo(6) = True Then
                    Form_DISM.ShowDialog()
                Else
                    If varToDo(7) = True Then
                        Form_SFC.ShowDialog()
                    Else
                        If varToDo(3) = True Then
                            Form_DATOSF.ShowDialog()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
End Class
