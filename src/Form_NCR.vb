' Runs a fixed series of network reset commands, one hidden cmd.exe process at a time, and logs
' their timestamped output to the main form's rich text box. Load starts the DNS flush. Each
' process's Exited handler calls FN_FlushDNSProcess, which advances the shared FlushDNSProcess
' counter and starts the next netsh command, so a step starts only after the one before it has
' exited. The same counter drives the progress bar, and after the last step it updates the main
' form's task state. Closing the form opens the next selected task form.
Imports System.IO
Imports System.Text

Public Class Form_NCR

    ' Variables
    Private SysMainDirectory As String = System.Environment.SystemDirectory
    Private TerminalCommand As String = SysMainDirectory & "\cmd.exe"
    ''' <summary>
    ''' Assigning 0 to a String stores the text "0" through implicit conversion.
    ''' </summary>
    Private TerminalCommandArguments As String = 0
    ''' <summary>
    ''' Step counter shared by Load, the Exited handler and FN_FlushDNSProcess: 1 while the DNS
    ''' flush runs, 2 to 6 during the netsh steps, and 0 once the sequence is done.
    ''' </summary>
    Private FlushDNSProcess As Integer = 0
    Private varOption As String = 0

    ''' <summary>
    ''' Starts FileName with redirected output and without a window, then returns at once. The work
    ''' that follows happens in event handlers, and the Exited handler continues the sequence.
    ''' </summary>
    Private Sub StartProcess(FileName As String, Arguments As String)
        ' For cmd.exe the working directory is the folder that contains the system directory,
        ' because GetDirectoryName strips the last segment of SysMainDirectory. Any other program
        ' runs from its own folder.
        Dim psi As New ProcessStartInfo With {
            .FileName = FileName,
            .Arguments = Arguments,
            .WorkingDirectory = IO.Path.GetDirectoryName(If(FileName.Equals(TerminalCommand, StringComparison.OrdinalIgnoreCase), SysMainDirectory, FileName)),
            .RedirectStandardOutput = True,
            .RedirectStandardError = True,
            .UseShellExecute = False,
            .CreateNoWindow = True
        }

        ' The netsh commands run "chcp 65001" first, which switches the console to UTF-8, so their
        ' output is decoded as UTF-8. Other output is read as OEM code page 850.
        If Arguments.IndexOf("netsh.exe", StringComparison.OrdinalIgnoreCase) >= 0 Then
            psi.StandardOutputEncoding = System.Text.Encoding.UTF8
            psi.StandardErrorEncoding = System.Text.Encoding.UTF8
        Else
            ' GetEncoding(850) works only after the code page provider is registered, which Load
            ' does before its first StartProcess call.
            psi.StandardOutputEncoding = System.Text.Encoding.GetEncoding(850)
            psi.StandardErrorEncoding = System.Text.Encoding.GetEncoding(850)
        End If

        ' EnableRaisingEvents is required for Exited to fire. SynchronizingObject makes Exited run
        ' on this form's UI thread.
        Dim proc As New Process() With {
        .StartInfo = psi,
        .EnableRaisingEvents = True,
        .SynchronizingObject = Me
    }

        ' Salida estándar
        AddHandler proc.OutputDataReceived, Sub(sender, e)
                                                ' Empty lines and the null that ends the stream
                                                ' are not logged.
                                                If Not String.IsNullOrEmpty(e.Data) Then
                                                    ' OutputDataReceived fires on a worker thread, so
                                                    ' the RichTextBox update is posted to the UI thread
                                                    ' through BeginInvoke.
                                                    BeginInvoke(New MethodInvoker(
                                                    Sub()
                                                        timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                        TextData = "[" & timestamp & "] " & e.Data
                                                        MainForm.RichTextBox1.AppendText(TextData & Environment.NewLine)
                                                        MainForm.RichTextBox1.ScrollToCaret()
                                                    End Sub))
                                                End If
                                            End Sub

        ' Errores
        AddHandler proc.ErrorDataReceived, Sub(sender, e)
                                               If Not String.IsNullOrEmpty(e.Data) Then
                                                   BeginInvoke(New MethodInvoker(
                                                   Sub()
                                                       timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                       TextData = "[" & timestamp & "] " & e.Data
                                                       MainForm.RichTextBox1.AppendText(TextData & Environment.NewLine)
                                                       MainForm.RichTextBox1.ScrollToCaret()
                                                   End Sub))
                                               End If
                                           End Sub

        ' Reached only after a successful Start, since a process that fails to start raises no
        ' Exited and the sequence stops at that step.
        AddHandler proc.Exited, Async Sub(source, ev)
                                    Await proc.WaitForExitAsync() ' the last output lines are read before Close drops them
                                    proc.Close()
                                    proc.Dispose()
                                    ' A blank line separates the output of one command from the
                                    ' next.
                                    MainForm.RichTextBox1.AppendText(vbCrLf)
                                    MainForm.RichTextBox1.ScrollToCaret()

                                    ' The next step is chained only while the counter is between 1
                                    ' and 6. Step 7 resets it to 0, which ends the chain.
                                    If varOption = "Network Cache Reset" And FlushDNSProcess > 0 And FlushDNSProcess < 7 Then
                                        FN_FlushDNSProcess()
                                    End If
                                End Sub

        Try
            proc.Start()
            proc.BeginOutputReadLine()
            proc.BeginErrorReadLine()
        Catch ex As System.Exception
            Console.WriteLine(ex.Message)
            ' Message texts come from varMulti, looked up by the current varLanguageNumber.
            MsgBox(varMulti(51, varLanguageNumber) & ex.Message & vbCrLf & varMulti(52, varLanguageNumber), MsgBoxStyle.Critical, varMulti(40, varLanguageNumber))
            MainForm.RichTextBox1.AppendText(varMulti(51, varLanguageNumber) & ex.Message & vbCrLf & vbCrLf)
        End Try
    End Sub

    Private Sub Form_NCR_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Must run before StartProcess so that code page 850 is available for decoding.
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        ' With scaling off and minimum and maximum equal to the size, the window stays exactly
        ' 521×86 at any DPI.
        AutoScaleMode = AutoScaleMode.None
        Size = New Size(521, 86)
        MaximumSize = Size
        MinimumSize = Size
        ProgressBar1.Size = New Size(390, 23)
        ProgressBar1.MaximumSize = ProgressBar1.Size
        ProgressBar1.MinimumSize = ProgressBar1.Size
        ProgressBar1.Anchor = AnchorStyles.Top Or AnchorStyles.Left

        Close_FormTimeBar()
        DisableAltF4(Me)

        ' The DNS flush counts as step 1, so the first Exited call advances the counter to step 2.
        FlushDNSProcess = 1

        If Form_DATOSF.Visible = True Then Form_DATOSF.Hide()
        If Form_HRF.Visible = True Then Form_HRF.Hide()
        If Form_OSChkDsk.Visible = True Then Form_OSChkDsk.Hide()
        If Form_SFC.Visible = True Then Form_SFC.Hide()
        If Form_DISM.Visible = True Then Form_DISM.Hide()
        If Form_RPF.Visible = True Then Form_RPF.Hide()
        If Form_PrintSpooler.Visible = True Then Form_PrintSpooler.Hide()
        If Form_WinUpdate.Visible = True Then Form_WinUpdate.Hide()

        Dim ScreenResolutionWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim ScreenResolutionHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        WindowState = FormWindowState.Normal
        StartPosition = FormStartPosition.Manual
        ' Centres the form on the primary screen. On a 1920×1080 screen: 960 − 260.5 = 699.5,
        ' which converts to 700, and 540 − 43 = 497.
        SetBounds((ScreenResolutionWidth / 2) - (Width / 2), (ScreenResolutionHeight / 2) - (Height / 2), Width, Height)

        varOption = "Network Cache Reset"
        RichTextBox1_MainTitles("Network Cache Reset")
        RichTextBox1_SubTitles("*** Flush DNS ***", "", "")
        TerminalCommandArguments = "\" & "ipconfig.exe /flushdns"
        Text = "Network Cache Reset is flushing DNS. Please wait ..."
        ' Runs cmd /c with the full path to ipconfig.exe in the system directory.
        StartProcess(TerminalCommand, "/c " & SysMainDirectory & "\" & "ipconfig.exe /flushdns")
    End Sub

    ''' <summary>
    ''' Increments the counter and then runs the matching step. Each of steps 2 to 6 sets the
    ''' progress bar to (step − 1)/6 and starts one command whose exit calls this function again.
    ''' Always returns Nothing.
    ''' </summary>
    Function FN_FlushDNSProcess()

        FlushDNSProcess += 1

        Select Case FlushDNSProcess

            Case 1
                MainForm.RichTextBox1.AppendText(varMulti(46, varLanguageNumber))
                MainForm.RichTextBox1.ScrollToCaret()

            Case 2
                ' The Double is converted to the Integer Value with rounding: step 2 gives 16.67 →
                ' 17, step 3 gives 33, step 4 gives 50, step 5 gives 67.
                ProgressBar1.Value = 16.666666666666668 * (FlushDNSProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Windows Firewall Reset ***", "", "")
                Text = "Network Cache Reset is reseting Windows Firewall. Please wait ..."
                ' "chcp 65001 >nul" switches the console to UTF-8 and hides its message.
                ' StartProcess sees "netsh.exe" in the arguments and decodes the output as UTF-8.
                StartProcess(TerminalCommand, "/c chcp 65001 >nul && netsh.exe advfirewall reset")

            Case 3
                ProgressBar1.Value = 16.666666666666668 * (FlushDNSProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Branchcache Reset ***", "", "")
                Text = "Network Cache Reset is reseting Branchcache. Please wait ..."
                StartProcess(TerminalCommand, "/c chcp 65001 >nul && netsh.exe branchcache reset")

            Case 4
                ProgressBar1.Value = 16.666666666666668 * (FlushDNSProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** IPv4 Reset ***", "", "")
                Text = "Network Cache Reset is reseting IPv4. Please wait ..."
                StartProcess(TerminalCommand, "/c chcp 65001 >nul && netsh.exe int ip reset")

            Case 5
                ProgressBar1.Value = 16.666666666666668 * (FlushDNSProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** IPv6 Reset ***", "", "")
                Text = "Network Cache Reset is reseting IPv6. Please wait ..."
                StartProcess(TerminalCommand, "/c chcp 65001 >nul && netsh.exe int ipv6 reset")

            Case 6
                ProgressBar1.Value = 16.666666666666668 * (FlushDNSProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Winsock Reset ***", "", "")
                Text = "Network Cache Reset is reseting Winsock. Please wait ..."
                StartProcess(TerminalCommand, "/c chcp 65001 >nul && netsh.exe winsock reset")

            Case 7
                Text = "Network Cache Reset its Ready ..."
                ' 16.666666666666668 × 6 is just above 100 and rounds to exactly 100, the bar's
                ' top value.
                ProgressBar1.Value = 16.666666666666668 * (FlushDNSProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                ' Resetting to 0 keeps any later Exited event from chaining another step.
                FlushDNSProcess = 0
                MainForm.CheckBoxNetworkCacheReset.Checked = False
                MainForm.Label_NCR.Text = "a"
                MainForm.Label_NCR.ForeColor = Color.DarkGreen
                MainForm.Label_NCR.Visible = True
                varPendingProcesses -= 1
                ' Overall progress across the selected tasks. For example, with 4 selected tasks
                ' and 1 left after the decrement, Int(3/4 × 100) = 75.
                MainForm.ToolStripProgressBar.Value = Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100)
                varTaskCompleted = True
                ' Shown modally, so this call blocks until FormTimerBar closes.
                FormTimerBar.ShowDialog()

        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens only the first selected task form, checked in the order of varToDo indexes 5, 1, 4, 8,
    ''' 9, 6, 7, 3. ShowDialog keeps the chain modal.
    ''' </summary>
    Private Sub Form_NCR_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        If varToDo(5) = True Then
            Form_OSChkDsk.ShowDialog()
        Else
            If varToDo(1) = True Then
                Form_HRF.ShowDialog()
            Else
                If varToDo(4) = True Then
                    Form_RPF.ShowDialog()
                Else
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
                End If
            End If
        End If

    End Sub

End Class
