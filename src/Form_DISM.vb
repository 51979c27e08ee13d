' Runs DISM with /online /cleanup-image /restorehealth through cmd.exe in a hidden window and
' shows its progress in this small fixed-size form. Load prepares the form and calls StartProcess,
' whose handlers pass each stdout and stderr line to the UI thread. There, percentage lines drive
' the progress bar through DisplayPercentage, and other lines get a timestamp and go to MainForm's
' log. Timer2 counts ticks since the last line and changes the window title, while Timer1 ends the
' run once the figure reaches 100 or that count reaches varTimeOutMinutes, updating MainForm's
' status and queue progress. On close, the form may open the SFC or DATOSF form next.
Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class Form_DISM
    Dim CurrentlyProcess As String
    ''' <summary>
    ''' Counts output lines with no percent sign. When it is 7, the next percentage line adds a
    ''' blank line to the log and moves it to 8, and while it is 8 each incoming line resets the
    ''' window title.
    ''' </summary>
    Dim Counter As Integer = 0
    Dim SysMainDirectory As String = Environment.SystemDirectory
    Dim TerminalCommand As String = SysMainDirectory + "\cmd.exe"
    Dim TerminalCommandArguments As String
    ''' <summary>
    ''' Last progress figure as text, digits and dots only; Timer1 reads it to detect 100 and to
    ''' report the final value.
    ''' </summary>
    Dim PercentageBar As String
    Dim TextData As String
    ''' <summary>
    ''' Keeps the 100% branch of Timer1 from running a second time.
    ''' </summary>
    Dim varClosed As Boolean = False
    ''' <summary>
    ''' Threshold counted in Timer2 ticks, not clock time, and compared with varTimeOutCounter in
    ''' Timer1.
    ''' </summary>
    Dim varTimeOutMinutes As Integer = 15
    ''' <summary>
    ''' Ticks since the last output line: Timer2 raises it, and both output handlers set it back to
    ''' 0.
    ''' </summary>
    Dim varTimeOutCounter As Integer = 0
    ''' <summary>
    ''' Strips every character except digits, dots and underscores, so "[=====50.0%=====]" becomes
    ''' "50.0". Val reads 50 and Int truncates it for the bar, while the label shows the stripped
    ''' text as "50.0%". The figure stays in PercentageBar for Timer1, and the return value is
    ''' always 0.
    ''' </summary>
    Public Function DisplayPercentage(TextData As String) As Integer
        PercentageBar = Regex.Replace(TextData, "[^0-9.0-9_]+", "")
        ProgressBar1.Value = Int(Val(PercentageBar))
        lblPercentage.Text = PercentageBar & "%"
        Return 0
    End Function
    Private Sub StartProcess(ByVal FileName As String, ByVal Arguments As String)
        ' Redirected streams need UseShellExecute False. Both streams are decoded with code page
        ' 850, which needs the provider registered in Form_DISM_Load before this runs, and the
        ' working directory is the folder of FileName, here the system directory.
        Dim psi As New ProcessStartInfo() With {
                .FileName = FileName,
                .Arguments = Arguments,
                .WorkingDirectory = IO.Path.GetDirectoryName(FileName),
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .UseShellExecute = False,
                .CreateNoWindow = True,
                .StandardOutputEncoding = Encoding.GetEncoding(850),
                .StandardErrorEncoding = Encoding.GetEncoding(850)
            }

        Dim Process As New Process()
        Process.StartInfo = psi
        Process.EnableRaisingEvents = True
        ' Events that honour SynchronizingObject, such as Exited, are raised on the form's thread
        ' instead of a pool thread.
        Process.SynchronizingObject = Me

        ' The process starts before the handlers are attached, but no line is read until
        ' BeginOutputReadLine below.
        Process.Start()

        Try
            AddHandler Process.OutputDataReceived,
                Sub(sender, e)
                    ' Null marks the end of the stream and empty lines are dropped, so only text
                    ' reaches the UI. BeginInvoke queues the update on the form's thread, because
                    ' the lambda touches controls and shared fields.
                    If Not String.IsNullOrEmpty(e.Data) Then
                        BeginInvoke(New MethodInvoker(
                            Sub()
                                TextData = e.Data
                                If Counter = 8 Then
                                    Text = "Deployment Image & Servicing Management (DISM) is repairing. Please wait ..."
                                End If
                                ' Percentage lines only move the bar and are not logged; any other
                                ' line increments Counter and is logged with a timestamp.
                                If TextData.Contains("%") = True Then
                                    DisplayPercentage(TextData)
                                    If Counter = 7 Then
                                        MainForm.RichTextBox1.AppendText(System.Environment.NewLine)
                                        MainForm.RichTextBox1.ScrollToCaret()
                                        Counter += 1
                                    End If
                                Else
                                    Counter += 1
                                    If String.IsNullOrEmpty(TextData) Then
                                        TextData = ""
                                    Else
                                        TextData &= vbCrLf
                                    End If
                                    TimeStamp = "[" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "] "
                                    MainForm.RichTextBox1.AppendText(TimeStamp & TextData)
                                    MainForm.RichTextBox1.ScrollToCaret()
                                End If
                                ' Every line, with or without a percentage, restarts the timeout
                                ' count.
                                varTimeOutCounter = 0
                            End Sub))
                    End If
                End Sub

            AddHandler Process.ErrorDataReceived,
                Sub(sender, e)
                    ' Same handling as stdout, so stderr lines also move the bar and reset the
                    ' timeout; logged lines get an extra space after the timestamp.
                    If Not String.IsNullOrEmpty(e.Data) Then
                        BeginInvoke(New MethodInvoker(
                            Sub()
                                TextData = e.Data
                                If Counter = 8 Then
                                    Text = "Deployment Image & Servicing Management (DISM) is repairing. Please wait ..."
                                End If
                                If TextData.Contains("%") = True Then
                                    DisplayPercentage(TextData)
                                    If Counter = 7 Then
                                        MainForm.RichTextBox1.AppendText(System.Environment.NewLine)
                                        MainForm.RichTextBox1.ScrollToCaret()
                                        Counter += 1
                                    End If
                                Else
                                    Counter += 1
                                    If String.IsNullOrEmpty(TextData) Then
                                        TextData = ""
                                    Else
                                        TextData &= vbCrLf
                                    End If
                                    TimeStamp = "[" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "] "
                                    MainForm.RichTextBox1.AppendText(TimeStamp & " " & TextData)
                                    MainForm.RichTextBox1.ScrollToCaret()
                                End If
                                varTimeOutCounter = 0
                            End Sub))

                    End If
                End Sub
        Catch ex As Exception
            ' Only failures while attaching the handlers land here. The message is written to the
            ' console, shown in a dialog built from varMulti texts and logged, and the method then
            ' still starts reading.
            Console.WriteLine(ex.Message)
            MsgBox(varMulti(51, varLanguageNumber) & ex.Message & vbCrLf & varMulti(52, varLanguageNumber), vbCritical, varMulti(40, varLanguageNumber))
            MainForm.RichTextBox1.AppendText(varMulti(51, varLanguageNumber) & ex.Message & vbCrLf & vbCrLf)
        End Try

        ' The output is read from here on, once its handlers are attached, so no line is lost.
        Process.BeginOutputReadLine()
        Process.BeginErrorReadLine()

        ' Exited fires because EnableRaisingEvents is True, and through SynchronizingObject it
        ' runs on the form's thread.
        AddHandler Process.Exited,
            Async Sub()
                Await Process.WaitForExitAsync() ' the last output lines are read before Close drops them
                Process.Close()
                If Process IsNot Nothing Then Process.Dispose()
            End Sub
    End Sub
    Private Sub Form_DISM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Registers the code pages so Encoding.GetEncoding(850) in StartProcess works; it must
        ' come before the StartProcess call at the end of this method.
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        ' Equal minimum and maximum sizes lock the form at 521x86, and AutoScaleMode None keeps
        ' scaling from changing it.
        Size = New Size(521, 86)
        MaximumSize = Me.Size
        MinimumSize = Me.Size
        ProgressBar1.Size = New Size(390, 23)
        ProgressBar1.MaximumSize = ProgressBar1.Size 'Tamaño máximo
        ProgressBar1.MinimumSize = ProgressBar1.Size 'Tamaño mínimo
        ProgressBar1.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        Close_FormTimeBar()
        DISM_Executed = True
        ' Timer1 watches for completion or timeout and Timer2 counts idle ticks; both start before
        ' the process, so the count covers the wait for the first output.
        Timer1.Enabled = True
        Timer2.Enabled = True
        MainInterface.DisableAltF4(Me)
        ProgressBar1.Value = 1
        PercentageBar = "0"
        varClosed = False
        lblPercentage.Text = "0%"
        ' Hides any other task form that is showing, so only this one is visible.
        If Form_DATOSF.Visible = True Then Form_DATOSF.Hide()
        If Form_HRF.Visible = True Then Form_HRF.Hide()
        If Form_OSChkDsk.Visible = True Then Form_OSChkDsk.Hide()
        If Form_NCR.Visible = True Then Form_NCR.Hide()
        If Form_SFC.Visible = True Then Form_SFC.Hide()
        If Form_RPF.Visible = True Then Form_RPF.Hide()
        If Form_PrintSpooler.Visible = True Then Form_PrintSpooler.Hide()
        If Form_WinUpdate.Visible = True Then Form_WinUpdate.Hide()
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        ' Centres the form on the primary screen. The / results are Double and are converted to
        ' Integer with banker's rounding, so a 1920x1080 screen gives x = 960 - 260.5 = 699.5,
        ' rounded to 700, and y = 540 - 43 = 497.
        Me.SetBounds((screenWidth / 2) - (Me.Width / 2), (screenHeight / 2) - (Me.Height / 2), Me.Width, Me.Height)
        CurrentlyProcess = "DISM"
        Text = "Deployment Image & Servicing Management (DISM) is repairing. Please wait ..."
        RichTextBox1_MainTitles("Deployment Image & Servicing Management")
        RichTextBox1_SubTitles("*** DISM with Cleanup Image and Recovery Health ***", "", "")
        ' /c makes cmd.exe exit when dism.exe finishes, which raises Exited in StartProcess.
        StartProcess(TerminalCommand, "/c " & SysMainDirectory + "\dism.exe /online /cleanup-image /restorehealth")
    End Sub
    Private Sub Form_DISM_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' At most one follow-up form opens, because varToDo(7) is checked before varToDo(3). Each
        ' is modal, so this handler waits until that form closes.
        If varToDo(7) = True Then
            Form_SFC.ShowDialog()
        ElseIf varToDo(3) = True Then
            Form_DATOSF.ShowDialog()
        End If
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' And binds tighter than Or, so this reads (reached 100 And not yet closed) Or timed out.
        ' Val turns "100.0" into 100, and a timeout alone ends the run even below 100.
        If (Int(Val(PercentageBar)) >= 100) And Not varClosed Or varTimeOutCounter >= varTimeOutMinutes Then
            varClosed = True
            If varTimeOutCounter >= varTimeOutMinutes Then
                RichTextBox1_SubTitles("Warning! Timeout ...", "", "")
                Text = "Deployment Image & Servicing Management (DISM) - Warning! A timeout occur ..."
                MainForm.Label_DISM.Text = "r"
                MainForm.Label_DISM.ForeColor = Color.Red
            Else
                Text = "Finally Deployment Image & Servicing Management (DISM) its Ready ..."
                MainForm.Label_DISM.Text = "a"
                MainForm.Label_DISM.ForeColor = Color.DarkGreen
            End If
            TimeStamp = "[" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "] "
            ' Logs the last figure DisplayPercentage saw, so a timeout reports where progress
            ' stopped.
            RichTextBox1_SubTitles(vbCrLf & TimeStamp & "Dism Reach: " & PercentageBar & "%" & vbCrLf, "", "")
            MainForm.RichTextBox1.ScrollToCaret()
            MainForm.CheckBoxDISM.Checked = False
            MainForm.Label_DISM.Visible = True
            ' One fewer selected task is pending, and the strip bar shows the finished share: 4
            ' selected with 2 left gives Int(2 / 4 * 100) = 50.
            varPendingProcesses = varPendingProcesses - 1
            MainForm.ToolStripProgressBar.Value = Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100)
            varTaskCompleted = True
            Timer1.Enabled = False
            Timer2.Enabled = False
            ' ShowDialog blocks here until FormTimerBar closes. Timer1 is disabled first so its
            ' ticks cannot enter this block again, and Timer2 so it renames the window no more.
            FormTimerBar.ShowDialog()
        End If
    End Sub
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' Every output line sets this back to 0, so it counts ticks since the last one; Timer1
        ' compares it with varTimeOutMinutes.
        varTimeOutCounter += 1
        ' The title changes with each idle tick, and past 15 it stays on the last message.
        Select Case varTimeOutCounter
            Case 1
                Text = "Yes, it is working, please wait ..."
            Case 2
                Text = "This is taking a bit, please keep waiting ..."
            Case 3
                Text = "Don't lose hope, it is working ..."
            Case 4
                Text = "Come back in a while, I invite you to have a coffee ..."
            Case 5
                Text = "No, it's not done yet, stay calm ..."
            Case 6
                Text = "DISM is doing its best ..."
            Case 7
                Text = "Still repairing, please wait ..."
            Case 8
                Text = "The situation is difficult ..."
            Case 9
                Text = "It's getting complicated, but don't worry ..."
            Case 10
                Text = "All under control, DISM is doing its job ..."
            Case 11
                Text = "Taking a while, right ..."
            Case 12
                Text = "It's almost ready, have patience ..."
            Case 13
                Text = "No, the equipment hasn't crashed, it's still working ..."
            Case 14
                Text = "Don't touch anything, still working ..."
            Case 15
                Text = "This is a bit boring, but don't stress ..."
            Case Else
                Text = "Possibly something is going wrong ..."
        End Select
    End Sub
End Class
