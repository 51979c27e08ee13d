' Resets hibernation in two steps by running a hidden cmd.exe, first with "powercfg /h off" and
' then, after that exits, with "powercfg /h on". Each line of both commands' output is stamped
' with the time and added to the main form's log box. Load starts the first step, and StartProcess
' wires the output and exit handlers. Each exit calls FN_HiberfilResetProcess, which reads the
' shared HiberfilResetProcess counter to pick the next step. After the second command it marks the
' task done on the main form and updates overall progress, and closing this form opens the next
' selected maintenance form.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Public Class Form_HRF


    Dim SysMainDirectory As String = Environment.SystemDirectory
    ''' <summary>
    ''' Builds the full shell path from the system directory, so cmd.exe is launched from there
    ''' rather than found by search.
    ''' </summary>
    Dim TerminalCommand As String = SysMainDirectory & "\cmd.exe"
    ''' <summary>
    ''' Assigning the number 0 to a String field stores "0" by implicit conversion; Load and step
    ''' two overwrite it before any process starts.
    ''' </summary>
    Dim TerminalCommandArguments As String = 0
    ''' <summary>
    ''' Step counter: 1 while hibernation is being disabled, 2 while it is being enabled, and 0 once
    ''' finished; the exit handler advances only while it is between 1 and 3.
    ''' </summary>
    Dim HiberfilResetProcess As Integer = 0
    ''' <summary>
    ''' Must equal the exact text set in Load, or the exit handler never advances the sequence.
    ''' </summary>
    Dim varOption As String = 0

    ''' <summary>
    ''' Launches a program with no window and with redirected streams decoded as code page 850; that
    ''' encoding needs the provider registered in Load, so this is called only after it.
    ''' </summary>
    Private Sub StartProcess(ByVal FileName As String, ByVal Arguments As String)

        Dim startInfo As New ProcessStartInfo() With {
        .FileName = FileName,
        .Arguments = Arguments,
        .WorkingDirectory = Path.GetDirectoryName(FileName),
        .RedirectStandardOutput = True,
        .RedirectStandardError = True,
        .UseShellExecute = False,
        .CreateNoWindow = True,
        .StandardOutputEncoding = Encoding.GetEncoding(850),
        .StandardErrorEncoding = Encoding.GetEncoding(850)
    }

        ' EnableRaisingEvents is required for Exited to fire at all, and SynchronizingObject = Me
        ' raises Exited on the form's UI thread, so its handler can touch controls and call
        ' FN_HiberfilResetProcess directly.
        Dim process As New Process() With {
        .StartInfo = startInfo,
        .EnableRaisingEvents = True,
        .SynchronizingObject = Me
    }

        process.Start()

        ' Manejar la salida estándar asincrónicamente
        Try
            AddHandler process.OutputDataReceived, Sub(sender, e)
                                                       ' Skips empty lines and the Nothing that marks the
                                                       ' end of the stream, so no bare timestamps are
                                                       ' logged.
                                                       If Not String.IsNullOrEmpty(e.Data) Then
                                                           ' Queues the append onto the UI thread without
                                                           ' blocking the thread that reads the output.
                                                           Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                                                TextData = "[" & timestamp & "] " & e.Data
                                                                                                MainForm.RichTextBox1.AppendText(TextData & Environment.NewLine)
                                                                                                MainForm.RichTextBox1.ScrollToCaret()

                                                                                            End Sub))
                                                       End If
                                                   End Sub


            ' Manejar la salida de error asincrónicamente
            AddHandler process.ErrorDataReceived, Sub(sender, e)
                                                      If Not String.IsNullOrEmpty(e.Data) Then
                                                          Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                               timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                                               TextData = "[" & timestamp & "] " & e.Data
                                                                                               MainForm.RichTextBox1.AppendText(TextData & Environment.NewLine)
                                                                                               MainForm.RichTextBox1.ScrollToCaret()

                                                                                           End Sub))
                                                      End If
                                                  End Sub

        Catch ex As Exception
            ' A failure while wiring the handlers is reported to the console, a message box and
            ' the log; the reads below still start afterwards.
            Console.WriteLine(ex.Message)
            MsgBox(varMulti(51, varLanguageNumber) & ex.Message & vbCrLf & varMulti(52, varLanguageNumber), vbCritical, varMulti(40, varLanguageNumber))
            MainForm.RichTextBox1.AppendText(varMulti(51, varLanguageNumber) & ex.Message & vbCrLf & vbCrLf)
        End Try

        ' The output is read from here on, once its handlers are attached, so no line is lost.
        process.BeginOutputReadLine()
        process.BeginErrorReadLine()
        ' Manejar la finalización del proceso
        AddHandler process.Exited, Async Sub(source, ev)
                                       Await process.WaitForExitAsync() ' the last output lines are read before Close drops them
                                       process.Close()
                                       If process IsNot Nothing Then
                                           process.Dispose()
                                       End If
                                       ' A blank line separates each command's output block in the
                                       ' log.
                                       MainForm.RichTextBox1.AppendText(vbCrLf)
                                       MainForm.RichTextBox1.ScrollToCaret()
                                       ' After the disable step the counter is 1, so FN moves it
                                       ' to 2 and starts the enable step; after that step it goes
                                       ' from 2 to 3 and the sequence ends.
                                       If varOption = "Hibernation Reset File" And HiberfilResetProcess > 0 And HiberfilResetProcess < 4 Then
                                           FN_HiberfilResetProcess()
                                       End If
                                   End Sub
    End Sub

    Private Sub Form_HRF_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Must come before StartProcess, whose GetEncoding(850) calls depend on this provider.
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)

        AutoScaleMode = AutoScaleMode.None
        Size = New Size(521, 86)
        ' Setting MaximumSize and MinimumSize to the same value fixes the form at 521 by 86.
        MaximumSize = Size
        MinimumSize = Size

        ProgressBar1.Size = New Size(390, 23)

        Close_FormTimeBar()

        DisableAltF4(Me)

        varOption = "Hibernation Reset File"

        HiberfilResetProcess = 1

        ' Hides the other task forms so only this one is visible while it runs.
        If Form_DATOSF.Visible = True Then
            Form_DATOSF.Hide()
        End If

        If Form_OSChkDsk.Visible Then
            Form_OSChkDsk.Hide()
        End If

        If Form_NCR.Visible Then
            Form_NCR.Hide()
        End If

        If Form_SFC.Visible Then
            Form_SFC.Hide()
        End If

        If Form_DISM.Visible Then
            Form_DISM.Hide()
        End If

        If Form_RPF.Visible Then
            Form_RPF.Hide()
        End If

        If Form_PrintSpooler.Visible Then
            Form_PrintSpooler.Hide()
        End If

        If Form_WinUpdate.Visible Then
            Form_WinUpdate.Hide()
        End If


        Dim DesktopWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim DesktopHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        WindowState = System.Windows.Forms.FormWindowState.Normal
        StartPosition = System.Windows.Forms.FormStartPosition.Manual


        ' Centers the form on the primary screen, e.g. on 1920×1080: x = 960 − 260.5 = 699.5,
        ' rounded to 700, and y = 540 − 43 = 497.
        SetBounds((DesktopWidth / 2) - (Me.Width / 2), (DesktopHeight / 2) - (Me.Height / 2), Me.Width, Me.Height)

        '=============================================================
        '--- Fin Form Center  
        '=============================================================
        RichTextBox1_MainTitles("Hibernation Reset File")
        RichTextBox1_SubTitles("*** Disable Hibernation ***", "", "")


        ' /c makes cmd exit once powercfg finishes, which raises Exited and drives the next step.
        TerminalCommandArguments = "/c powercfg /h off"

        timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
        TextData = "[" & timestamp & "] "
        MainForm.RichTextBox1.AppendText(TextData & " " & varMulti(46, varLanguageNumber))
        MainForm.RichTextBox1.AppendText(Environment.NewLine)
        MainForm.RichTextBox1.Select()

        Me.Text = "Hibernation Reset File is disabling hibernation. Please wait ..."

        StartProcess(TerminalCommand, TerminalCommandArguments)

    End Sub


    ''' <summary>
    ''' Advances the step counter and acts on the new value. At 2 it shows half progress and runs
    ''' the enable command. At 3 it completes the task, updates the main form, and shows the timer
    ''' dialog.
    ''' </summary>
    Function FN_HiberfilResetProcess()
        HiberfilResetProcess += 1

        Select Case HiberfilResetProcess
            Case 1

            Case 2
                ' Counter 2 gives 50 × (2 − 1) = 50%.
                ProgressBar1.Value = 50 * (HiberfilResetProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"

                Me.Text = "Hibernation Reset File is enabling hibernation. Please wait ..."

                RichTextBox1_SubTitles("*** Enable Hibernation ***", "", "")

                TerminalCommandArguments = "/c  powercfg /h on"

                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                TextData = "[" & timestamp & "] "
                MainForm.RichTextBox1.AppendText(TextData & " " & varMulti(46, varLanguageNumber))
                MainForm.RichTextBox1.AppendText(Environment.NewLine)

                StartProcess(TerminalCommand, TerminalCommandArguments)
            Case 3
                Me.Text = "Hibernation Reset File its Ready ..."
                ' Counter 3 gives 50 × (3 − 1) = 100%.
                ProgressBar1.Value = 50 * (HiberfilResetProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"

                ' Resetting to 0 makes the exit handler's 1–3 check fail, so nothing runs again.
                HiberfilResetProcess = 0

                MainForm.CheckBoxHibernationResetFile.Checked = False
                MainForm.Label_HRF.Text = "a"
                MainForm.Label_HRF.ForeColor = Color.DarkGreen
                MainForm.Label_HRF.Visible = True

                varPendingProcesses -= 1
                ' Overall progress is the finished share of the selected tasks, e.g. 4 selected
                ' with 2 still pending gives Int((4 − 2) / 4 × 100) = 50.
                MainForm.ToolStripProgressBar.Value = Int(((SelectedProcesses - varPendingProcesses) / SelectedProcesses) * 100)

                varTaskCompleted = True
                ' ShowDialog is modal, so this call returns only after the timer form closes.
                FormTimerBar.ShowDialog()
        End Select
        Return Nothing

    End Function

    Private Sub Form_HRF_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Opens the next selected task as a modal dialog, checked in this order: entries 4, 8, 9,
        ' 6, 7 and 3 of varToDo. A value of -1 is what a Visual Basic True converts to, and only
        ' the first entry found set is opened.
        If varToDo(4) = -1 Then
            '=======================================================================================
            '--- If selected Renewing PageFile.
            '=======================================================================================
            Form_RPF.ShowDialog()

        Else
            If varToDo(8) = -1 Then
                '========================================================================
                '--- If selected Print Spooler.
                '========================================================================
                Form_PrintSpooler.ShowDialog()

            Else
                If varToDo(9) = -1 Then
                    '========================================================================
                    '--- If selected Windows Update.
                    '========================================================================
                    Form_WinUpdate.ShowDialog()
                Else
                    If varToDo(6) = -1 Then
                        '========================================================================
                        '--- If selected DISM.
                        '========================================================================
                        Form_DISM.ShowDialog()
                    Else
                        If varToDo(7) = -1 Then
                            '========================================================================
                            '--- If selected SFC.
                            '========================================================================
                            Form_SFC.ShowDialog()
                        Else
                            If varToDo(3) = -1 Then
                                '========================================================================
                                '--- If selected Delete All Temp Data.
                                '========================================================================
                                Form_DATOSF.ShowDialog()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
