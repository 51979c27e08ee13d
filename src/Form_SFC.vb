' Runs the system file checker through the command interpreter with its output hidden, and mirrors
' its progress in this small window and in the main form's log. On load the form hides the other
' task forms, centres itself and calls StartProcess. StartProcess attaches handlers that take each
' output or error line onto the UI thread, where it either updates the percentage bar or is
' written to the log with a timestamp. Timer1 ends the task when the percentage reaches 100 or
' Timer2's tick count reaches the timeout. The Exited handler reports a failure only when neither
' of those paths has run. Counter, varPreviousMessage, varClosed and varTimeOutCounter carry the
' state shared between the handlers and the timers.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class Form_SFC

    ' -------------------------------------------------------------------------------------------------------------------------
    ' Declare Variables
    Dim CurrentlyProcess As String
    ''' <summary>
    ''' Counts the lines that carry no percentage. At 2 the title switches to the repairing text and
    ''' the starting message closes. At 3 a single line break is written before the percentage lines
    ''' begin.
    ''' </summary>
    Dim Counter As Integer = 0
    ''' <summary>
    ''' The system folder supplies both cmd.exe and sfc.exe, so neither relies on the search path.
    ''' </summary>
    Dim SysMainDirectory As String = Environment.SystemDirectory
    Dim TerminalCommand As String = SysMainDirectory & "\cmd.exe"
    Dim TerminalCommandArguments As String    ' Add here parameters to the command
    ''' <summary>
    ''' Holds only the digits of the last percentage line as text. Timer1 reads it with Val to
    ''' decide completion, and Load resets it to "0".
    ''' </summary>
    Dim PercentageBar As String
    Dim TextData As String
    ' -------------------------------------------------------------------------------------------------------------------------

    Dim varClosed As Boolean = False
    ''' <summary>
    ''' The timeout is counted in Timer2 ticks, not clock time. Timer1 ends the task once
    ''' varTimeOutCounter reaches this value.
    ''' </summary>
    Dim VarPathFile As String
    Dim varTimeOutMinutes As Integer = 15
    ''' <summary>
    ''' Incremented by Timer2 and reset to 0 by every received line, so it measures the idle time
    ''' since the last output rather than the total run time.
    ''' </summary>
    Dim varTimeOutCounter As Integer = 0
    ' -------------------------------------------------------------------------------------------------------------------------
    Dim varPreviousMessage As Boolean = False
    ''' <summary>
    ''' Becomes True once the starting message has been shown or closed. The Exited handler logs the
    ''' exit code only while it is still False.
    ''' </summary>
    Dim percentageValue As Integer
    Dim match As Match
    ' -------------------------------------------------------------------------------------------------------------------------

    Public Function DisplayPercentage(TextData As String) As Integer
        ' Removes every non-digit, so "Verification 45% complete." becomes "45". Val turns an
        ' empty result into 0. The Integer return value is always 0.
        PercentageBar = Regex.Replace(TextData, "\D", "")
        ProgressBar1.Value = CInt(Val(PercentageBar))
        lblPercentage.Text = PercentageBar & "%"
        Return 0
    End Function

    ' -------------------------------------------------------------------------------------------------------------------------
    Private Sub StartProcess(FileName As String, Arguments As String)

        ' The working directory is the folder of the executable being run, which here is the
        ' system folder that holds cmd.exe.
        Dim startInfo As New ProcessStartInfo() With {
                .FileName = FileName,
                .Arguments = Arguments,
                .WorkingDirectory = Path.GetDirectoryName(FileName),
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .UseShellExecute = False,
                .CreateNoWindow = True
                }

        ' Capturar la salida en Unicode cuando se ejecuta sfc.exe
        If Arguments.IndexOf("sfc.exe", StringComparison.OrdinalIgnoreCase) >= 0 Then
            ' The readers decode the redirected streams as UTF-16 only when the arguments name
            ' sfc.exe. Other commands keep the default encoding.
            startInfo.StandardOutputEncoding = Encoding.Unicode
            startInfo.StandardErrorEncoding = Encoding.Unicode
        End If

        ' With SynchronizingObject set to the form, the Exited event is raised on the UI thread.
        Dim process As New Process() With {
            .StartInfo = startInfo,
            .EnableRaisingEvents = True,
            .SynchronizingObject = Me
            }

        process.Start()

        ' Modificar el método para procesar la salida en caliente:
        Try
            ' Lines arrive on a thread-pool thread. Each non-empty line is queued to the UI thread
            ' with BeginInvoke, so both stream handlers run one at a time and share TextData and
            ' Counter without overlapping.
            AddHandler process.OutputDataReceived, Sub(sender, e)
                                                       If Not String.IsNullOrEmpty(e.Data) Then
                                                           Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                                TextData = e.Data

                                                                                                ' The first line received after two plain lines have
                                                                                                ' been counted replaces the starting message with
                                                                                                ' the repairing title. The flag keeps this from
                                                                                                ' running again.
                                                                                                If Counter >= 2 And varPreviousMessage = False Then
                                                                                                    Me.Text = "Windows System File Checker (SFC) is repairing. Please wait ..."
                                                                                                    Form_StartingMessage.Close()
                                                                                                    varPreviousMessage = True
                                                                                                End If

                                                                                                ' Checks if the data received contains a percentage
                                                                                                If TextData.Contains("%") Then
                                                                                                    DisplayPercentage(TextData)
                                                                                                    ' Adds a new line to separate the new data (Scan percentaje)
                                                                                                    If Counter = 3 Then
                                                                                                        MainForm.RichTextBox1.AppendText(Environment.NewLine)
                                                                                                        MainForm.RichTextBox1.ScrollToCaret()
                                                                                                        Counter += 1
                                                                                                    End If
                                                                                                Else
                                                                                                    ' Percentage lines never reach this branch, so
                                                                                                    ' Counter counts only the lines that are logged.
                                                                                                    Counter += 1
                                                                                                    ' e.Data was already checked for emptiness before
                                                                                                    ' queueing, so in practice the else branch runs and
                                                                                                    ' adds the line ending.
                                                                                                    If String.IsNullOrEmpty(TextData) Then
                                                                                                        TextData = ""
                                                                                                    Else
                                                                                                        TextData &= vbCrLf
                                                                                                    End If
                                                                                                    PublicVariables.timestamp = "[" & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "] "
                                                                                                    MainForm.RichTextBox1.AppendText(PublicVariables.timestamp & " " & TextData)
                                                                                                    MainForm.RichTextBox1.ScrollToCaret()
                                                                                                End If
                                                                                                ' Any output, including a percentage update,
                                                                                                ' restarts the idle count that Timer1 compares with
                                                                                                ' varTimeOutMinutes.
                                                                                                varTimeOutCounter = 0 ' Restart Timeout Counter
                                                                                            End Sub))
                                                       End If
                                                   End Sub

            ' Process erros without delay
            AddHandler process.ErrorDataReceived, Sub(sender, e)
                                                      ' The error stream follows exactly the same rules as
                                                      ' standard output, so error lines also advance
                                                      ' Counter and reset the timeout.
                                                      If Not String.IsNullOrEmpty(e.Data) Then
                                                          Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                               ' Update the user interface with data from the error stream
                                                                                               TextData = e.Data
                                                                                               If Counter >= 2 And varPreviousMessage = False Then
                                                                                                   Me.Text = "Windows System File Checker (SFC) is repairing. Please wait ..."
                                                                                                   Form_StartingMessage.Close()
                                                                                                   varPreviousMessage = True
                                                                                               End If
                                                                                               ' Checks if the data received contains a percentage
                                                                                               If TextData.Contains("%") Then
                                                                                                   DisplayPercentage(TextData)
                                                                                                   ' Adds a new line to separate the new data (Scan percentaje)
                                                                                                   If Counter = 3 Then
                                                                                                       MainForm.RichTextBox1.AppendText(Environment.NewLine)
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
                                                                                                   PublicVariables.timestamp = "[" & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "] "
                                                                                                   MainForm.RichTextBox1.AppendText(PublicVariables.timestamp & " " & TextData)
                                                                                                   MainForm.RichTextBox1.ScrollToCaret()
                                                                                               End If
                                                                                               varTimeOutCounter = 0 ' Restart Timeout Counter
                                                                                           End Sub))
                                                      End If
                                                  End Sub
        Catch ex As Exception
            ' Only attaching the handlers is guarded here. After the message box and log entry,
            ' execution still continues and reading starts.
            Console.WriteLine(ex.Message)
            MsgBox(varMulti(51, varLanguageNumber) & ex.Message & vbNewLine & varMulti(52, varLanguageNumber), MsgBoxStyle.Critical, varMulti(40, varLanguageNumber))
            MainForm.RichTextBox1.AppendText(varMulti(51, varLanguageNumber) & ex.Message & vbNewLine & vbNewLine)
        End Try

        ' The output is read from here on, once its handlers are attached, so no line is lost.
        process.BeginOutputReadLine()
        process.BeginErrorReadLine()


        ' Finaly if the process terminate, we report how it ended
        AddHandler process.Exited, Async Sub(source As Object, ev As EventArgs)
                                       Await process.WaitForExitAsync() ' the last output lines are read before Close drops them
                                       ' Stays -1 in the log if ExitCode cannot be read.
                                       Dim exitCode As Integer = -1
                                       Try
                                           exitCode = process.ExitCode
                                       Catch ex As Exception
                                       End Try
                                       ' Queued to the UI thread. The queued code uses only the
                                       ' captured exitCode, so the process can be closed and
                                       ' disposed right after this call.
                                       Me.BeginInvoke(New MethodInvoker(Sub()
                                                                            ' The exit code is logged only when
                                                                            ' varPreviousMessage is False at this point
                                                                            ' and Timer1 has not already ended the task.
                                                                            If Not varPreviousMessage And Not varClosed Then
                                                                                Try
                                                                                    ' The failure branch runs only while the starting
                                                                                    ' message form still exists. It marks the task as
                                                                                    ' failed the same way Timer1 marks a timeout, but
                                                                                    ' without updating the toolbar progress.
                                                                                    If Form_StartingMessage IsNot Nothing AndAlso Not Form_StartingMessage.IsDisposed Then
                                                                                        Form_StartingMessage.Close()
                                                                                        RichTextBox1_SubTitles("Warning! an error occur ...", "", "")
                                                                                        Me.Text = "Windows System File Checker (SFC) - Warning! An error occur ..."
                                                                                        ' Label_SFC is set to "r" in red here, the same
                                                                                        ' marker that Timer1 uses for a timeout.
                                                                                        MainForm.Label_SFC.Text = "r"
                                                                                        MainForm.Label_SFC.ForeColor = Color.Red
                                                                                        MainForm.CheckBoxSFC.Checked = False
                                                                                        MainForm.Label_SFC.Visible = True
                                                                                        ' Counts this task as finished in the shared pending
                                                                                        ' total.
                                                                                        varPendingProcesses -= 1
                                                                                        varTaskCompleted = True
                                                                                        ' Stopping both timers keeps Timer1 from later
                                                                                        ' finishing the same task a second time.
                                                                                        Me.Timer1.Enabled = False
                                                                                        Me.Timer2.Enabled = False
                                                                                        varPreviousMessage = False
                                                                                        ' Opened modally, as at the end of Timer1, so this
                                                                                        ' handler waits until that form is closed.
                                                                                        FormTimerBar.ShowDialog()
                                                                                    End If
                                                                                Catch ex As Exception
                                                                                End Try
                                                                                PublicVariables.timestamp = "[" & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "] "
                                                                                ' The exit code is appended to the localized text
                                                                                ' and followed by ")." and a line break.
                                                                                MainForm.RichTextBox1.AppendText(PublicVariables.timestamp & " " & varMulti(71, varLanguageNumber) & CStr(exitCode) & ")." & Environment.NewLine)
                                                                                MainForm.RichTextBox1.ScrollToCaret()
                                                                            End If
                                                                        End Sub))
                                       ' Runs after the await, once the remaining output has been
                                       ' read.
                                       process.Close()
                                       If process IsNot Nothing Then process.Dispose()
                                   End Sub

    End Sub

    ' -------------------------------------------------------------------------------------------------------------------------
    Private Sub Form_SFC_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Initial Setup
        Me.AutoScaleMode = AutoScaleMode.None
        ' Setting the minimum and maximum to the same size fixes the window, and AutoScaleMode
        ' None keeps scaling from changing it.
        Me.Size = New Size(521, 86)
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size
        ProgressBar1.Size = New Size(390, 23)
        ProgressBar1.MaximumSize = ProgressBar1.Size
        ProgressBar1.MinimumSize = ProgressBar1.Size
        ProgressBar1.Anchor = AnchorStyles.Top Or AnchorStyles.Left

        ' Close_FormTimeBar is called before this task's own timers start.
        Close_FormTimeBar()

        SFC_Executed = True

        ' Timer1 checks for completion or timeout, and Timer2 advances the idle count and rotates
        ' the title text.
        Timer1.Enabled = True
        Timer2.Enabled = True

        ' The other task forms are hidden so that only this window shows while the check runs.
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

        If Form_DISM.Visible = True Then
            Form_DISM.Hide()
        End If

        If Form_RPF.Visible = True Then
            Form_RPF.Hide()
        End If

        If Form_PrintSpooler.Visible = True Then
            Form_PrintSpooler.Hide()
        End If

        If Form_WinUpdate.Visible = True Then
            Form_WinUpdate.Hide()
        End If

        Dim Xscreen As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim Yscreen As Integer = Screen.PrimaryScreen.Bounds.Height
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.Manual

        ' Centres the window on the primary screen. For a 1920x1080 screen and a 521x86 form, X =
        ' 960 - 260.5 = 699.5, which converts to 700, and Y = 540 - 43 = 497.
        Me.SetBounds(Xscreen / 2 - Me.Width / 2, Yscreen / 2 - Me.Height / 2, Me.Width, Me.Height)

        ' Disable ALT-F4 and Close Button
        DisableAltF4(Me)

        ' -------------------------------------------------------------------------------------------------------------------------
        ' Process Initializing
        ' -------------------------------------------------------------------------------------------------------------------------
        CurrentlyProcess = "SFC"
        ' The bar starts at 1 until the first percentage line arrives.
        ProgressBar1.Value = 1
        Counter = 0
        ' Clearing varClosed re-arms the single completion in Timer1 and the failure log in the
        ' Exited handler.
        varClosed = False
        PercentageBar = "0"
        lblPercentage.Text = "0%"
        RichTextBox1_MainTitles("System File Checker")
        RichTextBox1_SubTitles("*** SFC with Scannow ***", "", "")
        Me.Text = "Windows System File Checker (SFC) is starting. Please wait ..."
        ' Insert here the params for the FileName Command
        TerminalCommandArguments = "/c " & SysMainDirectory & "\sfc.exe /scannow"
        StartProcess(TerminalCommand, TerminalCommandArguments)

    End Sub

    ' -------------------------------------------------------------------------------------------------------------------------
    Private Sub Form_SFC_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        ' Opens Form_DATOSF modally after this form closes when the fourth entry of varToDo is -1.
        If varToDo(3) = -1 Then
            Form_DATOSF.ShowDialog()
        End If

    End Sub

    ' -------------------------------------------------------------------------------------------------------------------------

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        'This Timer checks if the scan or repair has reached 100%

        If Int(Val(PercentageBar)) >= 100 Then
            ' The debug trace prints the parsed percentage once it reaches 100.
            Debug.Print("El porcentaje es: " & PercentageBar)
        End If

        ' Shows the starting message modally on the first tick, which blocks this handler until
        ' that form is closed by the output handler or the timeout branch. The flag then stops it
        ' from being shown again.
        If varPreviousMessage = False And Form_StartingMessage.Visible = False Then
            Form_StartingMessage.ShowDialog()
            varPreviousMessage = True
        End If

        ' Ends the task when the parsed percentage reaches 100 or when the idle count reaches
        ' varTimeOutMinutes. Setting varClosed first also makes the Exited handler skip its
        ' failure log.
        If Int(Val(PercentageBar)) >= 100 And (varClosed = False) Or varTimeOutCounter >= varTimeOutMinutes Then

            varClosed = True

            ' The timeout branch closes any open starting message and marks the result in red with
            ' "r". Otherwise the task counts as finished and is marked in dark green with "a".
            If varTimeOutCounter >= varTimeOutMinutes Then

                If Form_StartingMessage.Visible Then
                    Form_StartingMessage.Close()
                End If

                RichTextBox1_SubTitles("Warning! Timeout ...", "", "")

                Me.Text = "Windows System File Checker (SFC) - Warning! A timeout occur ..."

                MainForm.Label_SFC.Text = "r"
                MainForm.Label_SFC.ForeColor = Color.Red

            Else

                Me.Text = "Windows System File Checker (SFC) its Ready ..."

                MainForm.Label_SFC.Text = "a"
                MainForm.Label_SFC.ForeColor = Color.DarkGreen


            End If

            MainForm.RichTextBox1.ScrollToCaret()
            timestamp = "[" & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "] "
            ' The log records the last percentage reached, which shows how far a scan that timed
            ' out got.
            RichTextBox1_SubTitles(vbCrLf & timestamp & "SFC Reach: " & PercentageBar & "%" & vbCrLf, "", "")
            ' -------------------------------------------------------------------------------------------------------------------------
            ' Task Completed
            MainForm.CheckBoxSFC.Checked = False
            MainForm.Label_SFC.Visible = True
            varPendingProcesses -= 1
            ' The overall progress is the share of selected tasks already done. With 4 selected
            ' and 2 still pending after the decrement, (4 - 2) / 4 * 100 = 50.
            MainForm.ToolStripProgressBar.Value = Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100)
            varTaskCompleted = True
            ' Both timers stop so this block cannot run twice for one scan.
            Me.Timer1.Enabled = False
            Me.Timer2.Enabled = False
            varPreviousMessage = False
            ' Opened modally, so this tick does not return until FormTimerBar is closed.
            FormTimerBar.ShowDialog()

        End If

    End Sub
    ' -------------------------------------------------------------------------------------------------------------------------

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick

        ' Because each output line resets the count to 0, the title sequence starts again from
        ' case 1 whenever the process prints something.
        varTimeOutCounter += 1

        Select Case varTimeOutCounter

            ' Each tick without output shows the next title text. Tick 15 shows its text in the
            ' same round that lets Timer1 reach the timeout.
            Case 1
                Me.Text = "Yes, it is working, please wait ..."
            Case 2
                Me.Text = "This is taking a bit, please keep waiting ..."
            Case 3
                Me.Text = "Don't lose hope, it is working ..."
            Case 4
                Me.Text = "Come back in a while, I invite you to have a coffee ..."
            Case 5
                Me.Text = "No, it's not done yet, stay calm ..."
            Case 6
                Me.Text = "SFC is doing its best ..."
            Case 7
                Me.Text = "Still repairing, please wait ..."
            Case 8
                Me.Text = "The situation is difficult ..."
            Case 9
                Me.Text = "It's getting complicated, but don't worry ..."
            Case 10
                Me.Text = "All under control, SFC is doing its job ..."
            Case 11
                Me.Text = "Taking a while, right ..."
            Case 12
                Me.Text = "It's almost ready, have patience ..."
            Case 13
                Me.Text = "No, the equipment hasn't crashed, it's still working ..."
            Case 14
                Me.Text = "Don't touch anything, still working ..."
            Case 15
                Me.Text = "This is a bit boring, but don't stress ..."
            ' Reached only after more than 15 ticks without output.
            Case Else
                Me.Text = "Possibly something is going wrong ..."

        End Select


    End Sub

End Class
