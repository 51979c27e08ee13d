' Renews the Windows print spooler in three steps shown on a small fixed-size progress window:
' stop the Spooler service, clear the spool printers folder, then start the service again.
' FN_RenewingPrintSpoolerProcess is a step machine driven by the RenewingPrintSpoolerProcess
' counter. The stop and start steps launch cmd through StartProcess, whose Exited handler calls
' the step machine again to advance, while the clearing step advances by calling it directly.
' Command output is timestamped into MainForm.RichTextBox1. Load starts step 1, and closing the
' form opens the next queued form.
Imports System.IO
Imports System.Text
Imports System.Threading.Thread

Public Class Form_PrintSpooler
    Dim SysMainDirectory As String = System.Environment.SystemDirectory
    ''' <summary>
    ''' With a system directory of C:\Windows\System32 this becomes C:\Windows\System32\cmd.exe, and
    ''' each step runs through it with "/c".
    ''' </summary>
    Dim TerminalCommand As String = SysMainDirectory + "\cmd.exe"
    Dim TerminalCommandArguments As String = CStr(0)
    ''' <summary>
    ''' Current step of the run: 0 when idle, 1 to 4 while running. The Exited handler only advances
    ''' the run while this is between 1 and 4.
    ''' </summary>
    Dim RenewingPrintSpoolerProcess As Integer = 0
    ''' <summary>
    ''' Must equal "RenewingPrintSpooler" for a finished command to trigger the next step; Load sets
    ''' it.
    ''' </summary>
    Private varOption As String = CStr(0)
    ''' <summary>
    ''' The shown code never changes this from 0, so every call to FN_RenewingPrintSpoolerProcess
    ''' advances the step by one.
    ''' </summary>
    Dim Counter As Integer = 0
    ''' <summary>
    ''' Runs FileName hidden and streams its stdout and stderr, line by line, into MainForm's log.
    ''' When the process ends, it may trigger the next spooler step.
    ''' </summary>
    Private Sub StartProcess(FileName As String, Arguments As String)
        ' Establecer el directorio de trabajo, que puede ser necesario o no dependiendo del FileName y Arguments
        Dim processStartInfo As New ProcessStartInfo With {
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
        ' SynchronizingObject makes Exited run on the form's thread, so its handler can touch
        ' controls directly.
        Dim proc As New Process With {
                .StartInfo = processStartInfo,
                .EnableRaisingEvents = True,
                .SynchronizingObject = Me
       }
        ' Handlers are attached after Start, but lines are only read once BeginOutputReadLine is
        ' called below.
        proc.Start()

        ' Asociar el manejo de datos de salida estándar
        Try
            AddHandler proc.OutputDataReceived, Sub(sender As Object, e As DataReceivedEventArgs)
                                                    If Not String.IsNullOrEmpty(e.Data) Then
                                                        ' Data events arrive on a pool thread, so the append
                                                        ' is posted to the UI thread with BeginInvoke.
                                                        Me.BeginInvoke(New MethodInvoker(
                                                            Sub()
                                                                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                TextData = "[" + timestamp + "] " & e.Data
                                                                MainForm.RichTextBox1.AppendText(TextData + System.Environment.NewLine)
                                                                MainForm.RichTextBox1.ScrollToCaret()
                                                            End Sub))
                                                    End If
                                                End Sub
            ' Asociar el manejo de datos de error estándar
            AddHandler proc.ErrorDataReceived, Sub(sender As Object, e As DataReceivedEventArgs)
                                                   If Not String.IsNullOrEmpty(e.Data) Then
                                                       Me.BeginInvoke(New MethodInvoker(
                                                            Sub()
                                                                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                TextData = "[" + timestamp + "] " & e.Data
                                                                MainForm.RichTextBox1.AppendText(TextData + System.Environment.NewLine)
                                                                MainForm.RichTextBox1.ScrollToCaret()
                                                            End Sub))
                                                   End If
                                               End Sub
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' The message texts are picked from varMulti by index and the current
            ' varLanguageNumber.
            MsgBox(varMulti(51, varLanguageNumber) & ex.Message + vbNewLine + varMulti(52, varLanguageNumber), MsgBoxStyle.Critical, varMulti(40, varLanguageNumber))
            MainForm.RichTextBox1.AppendText(varMulti(51, varLanguageNumber) & ex.Message + vbNewLine + vbNewLine)
        End Try

        ' The output is read from here on, once its handlers are attached, so no line is lost.
        proc.BeginOutputReadLine()
        proc.BeginErrorReadLine()

        ' Asociar el evento Exited
        AddHandler proc.Exited, Async Sub(source As Object, ev As EventArgs)
                                    Await proc.WaitForExitAsync() ' the last output lines are read before Close drops them
                                    proc.Close()
                                    If proc IsNot Nothing Then
                                        proc.Dispose()
                                    End If
                                    MainForm.RichTextBox1.AppendText(vbNewLine)
                                    MainForm.RichTextBox1.ScrollToCaret()
                                    ' After step 4 resets the counter to 0, this check fails, so a
                                    ' finished run never restarts itself.
                                    If varOption = "RenewingPrintSpooler" And RenewingPrintSpoolerProcess > 0 And RenewingPrintSpoolerProcess < 5 Then
                                        FN_RenewingPrintSpoolerProcess()
                                    End If
                                End Sub

    End Sub

    ''' <summary>
    ''' Fills ListBox1 with the full path of every directory below pathDirToKill, and nothing if the
    ''' folder doesn't exist. The root itself is not listed here.
    ''' </summary>
    Private Sub populate(ByVal pathDirToKill As String)
        Dim dir As New DirectoryInfo(pathDirToKill)
        Dim node As TreeNode
        ListBox1.Items.Clear()

        If dir.Exists Then
            node = New TreeNode(dir.Name)
            node.Tag = dir
            ' ListAll is the search option passed to every GetDirectories and GetFiles call in the
            ' walk.
            getDirectory(dir.GetDirectories("*", ListAll), node)
        End If
    End Sub

    ''' <summary>
    ''' Walks the tree depth first. Each child path is added twice, once here and once when the
    ''' recursion reaches it, so the Distinct at the end of each level removes the repeats.
    ''' </summary>
    Private Sub getDirectory(ByVal subDirs() As DirectoryInfo, ByVal nodeToAddTo As TreeNode)
        For Each subDir As DirectoryInfo In subDirs
            ListBox1.Items.Add(subDir.FullName)
            Dim aNode As New TreeNode(subDir.Name, 0, 0)
            nodeToAddTo.Nodes.Add(aNode)
            Dim files As FileInfo() = subDir.GetFiles("*", ListAll)

            For Each file In files
                Dim fileNode As New TreeNode(file.Name, 0, 0)
                aNode.Nodes.Add(fileNode)
            Next
            Me.Text = "Searching subdirectories, please wait ... "
            Dim subsubDirs = subDir.GetDirectories("*", ListAll)
            ' UBound of an empty array is -1, so this loop is skipped when there are no
            ' subdirectories.
            For n = 0 To UBound(subsubDirs)
                ListBox1.Items.Add(subsubDirs(n).FullName)
            Next
            If subsubDirs.Length > 0 Then
                getDirectory(subsubDirs, aNode)
            End If
        Next
        'Filter all underlying directories and files to eliminate unwanted and duplicate and sorting alphabetically
        Me.Text = "Indexing subdirectories, please wait ... "
        Dim sortedOrNot As Boolean = ListBox1.Sorted
        ' Sorting is switched off so AddRange keeps the filtered order; the original setting is
        ' put back afterwards.
        ListBox1.Sorted = False
        Dim toList As List(Of String) = ListBox1.Items.Cast(Of String)().ToList()
        ' Drops any path containing one of the three marker strings, then removes duplicates while
        ' keeping the first occurrence.
        Dim noDuplicates = toList.Where(Function(s) Not s.Contains("VSTelem") AndAlso Not s.Contains("hxw") AndAlso Not s.Contains("MetadataAsSource")).Distinct().ToList()
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(noDuplicates.ToArray)
        ListBox1.Sorted = sortedOrNot
    End Sub

    Private Sub Form_PrintSpooler_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Registers the code-page provider that Encoding.GetEncoding(850) in StartProcess depends
        ' on.
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        ' No automatic scaling, so the fixed pixel sizes below are kept as given.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Size = New Size(521, 86)
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size
        ProgressBar1.Size = New Size(390, 23)
        ProgressBar1.MaximumSize = ProgressBar1.Size
        ProgressBar1.MinimumSize = ProgressBar1.Size
        ProgressBar1.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        'This code sets the maximum and minimum size of the form to its current size, effectively preventing it from changing size when maximized or minimized.
        Close_FormTimeBar()
        MainInterface.DisableAltF4(Me)
        RenewingPrintSpoolerProcess = 0
        varOption = "RenewingPrintSpooler"

        RichTextBox1_MainTitles("Renewing Print Spooler")

        If Form_DATOSF.Visible Then
            Form_DATOSF.Hide()
        End If
        If Form_HRF.Visible Then
            Form_HRF.Hide()
        End If
        If Form_OSChkDsk.Visible Then
            Form_OSChkDsk.Hide()
        End If
        If Form_NCR.Visible Then
            Form_NCR.Hide()
        End If
        If Form_RPF.Visible Then
            Form_RPF.Hide()
        End If
        If Form_SFC.Visible Then
            Form_SFC.Hide()
        End If
        If Form_DISM.Visible Then
            Form_DISM.Hide()
        End If
        If Form_WinUpdate.Visible Then
            Form_WinUpdate.Hide()
        End If

        'This code positions the form in the center of the primary screen. It calculates the desired position of the form based on the screen dimensions and the size of the form, and then uses the SetBounds method to set the form's position and size.

        ' Centrar el formulario al cargar cada formulario
        Dim varScreenWidth = Screen.PrimaryScreen.Bounds.Width
        Dim varScreenHeight = Screen.PrimaryScreen.Bounds.Height
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.Manual
        ' Centres the form on the primary screen. For a 1920x1080 screen and a 521x86 form, x =
        ' 960 - 260.5 = 699.5, which CInt rounds to even as 700, and y = 540 - 43 = 497.
        Me.SetBounds(CInt(varScreenWidth / 2 - Me.Width / 2), CInt(varScreenHeight / 2 - Me.Height / 2), Me.Width, Me.Height)

        ' Starts step 1. The remaining steps follow from process exits and direct calls.
        FN_RenewingPrintSpoolerProcess()
    End Sub

    ''' <summary>
    ''' Increments the step, then runs it. Steps 1 and 3 return at once and wait for their command's
    ''' Exited event; step 2 finishes synchronously and calls itself to begin step 3. The bar shows
    ''' 0, then 67 (33.33 x 2, rounded on assignment), then 67, then 100.
    ''' </summary>
    Public Function FN_RenewingPrintSpoolerProcess()
        If Counter = 0 Then
            RenewingPrintSpoolerProcess += 1
        End If
        Select Case RenewingPrintSpoolerProcess
            Case 1
                ProgressBar1.Value = (100 / 3) * (RenewingPrintSpoolerProcess - 1)
                lblPercentage.Text = CStr(ProgressBar1.Value) + "%"
                RichTextBox1_SubTitles("*** Stop Spooler ***", "", "")

                Me.Text = "Spooler is stopping. Please wait ..."

                ' Runs net stop spooler through cmd. Its exit triggers step 2.
                StartProcess(TerminalCommand, "/c " + SysMainDirectory + "\net stop spooler")


            Case 2
                Me.Text = "Renewing Print Spooler is emptying the print list. Please wait ..."
                RichTextBox1_SubTitles("*** Emptying the print list ***", "", "")
                wait(2)
                ' Lists every subdirectory below spool\printers, then adds the root last.
                populate(SysMainDirectory + "\spool\printers\")
                ListBox1.Items.Add(SysMainDirectory + "\spool\printers\")
                Dim itemCount As Integer = ListBox1.Items.Count - 1
                ' Each entry gets its own Try blocks, so a failure on one folder is ignored and
                ' the loop goes on to the next.
                For tmpDir As Integer = 0 To itemCount
                    Try
                        UnlockerKiller(CStr(ListBox1.Items(tmpDir)))
                    Catch ex As Exception
                    End Try
                    Try
                        ' The root, the last entry, is only emptied: the spooler keeps its print
                        ' list there.
                        RemoveEntry(CStr(ListBox1.Items(tmpDir)), tmpDir = itemCount)
                        Me.Text = "Deleting folder: " + ListBox1.Items(tmpDir)
                        timestamp = "[" + Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] "
                        MainForm.RichTextBox1.AppendText(timestamp & ListBox1.Items(tmpDir) + Environment.NewLine)
                        MainForm.RichTextBox1.ScrollToCaret()
                    Catch ex As Exception
                    End Try
                Next
                ProgressBar1.Value = (100 / 3) * RenewingPrintSpoolerProcess
                lblPercentage.Text = CStr(ProgressBar1.Value) + "%"

                FN_RenewingPrintSpoolerProcess()

            Case 3
                ProgressBar1.Value = (100 / 3) * (RenewingPrintSpoolerProcess - 1)
                lblPercentage.Text = CStr(ProgressBar1.Value) + "%"
                RichTextBox1_SubTitles(vbNewLine + "*** Starting Spooler ***", "", "")

                Me.Text = "Renewing Print Spooler is starting. Please wait ..."
                ' Its exit triggers step 4.
                StartProcess(TerminalCommand, "/c " + SysMainDirectory + "\net start spooler")


            Case 4
                Me.Text = "Renewing Print Spooler its Ready ..."
                ProgressBar1.Value = (100 / 3) * (RenewingPrintSpoolerProcess - 1)
                lblPercentage.Text = CStr(ProgressBar1.Value) + "%"
                ' Back to idle, so later exits don't advance the run.
                RenewingPrintSpoolerProcess = 0
                MainForm.CheckBoxRPS.Checked = False
                MainForm.Label_RPS.Text = "a"
                MainForm.Label_RPS.ForeColor = Color.DarkGreen
                MainForm.Label_RPS.Visible = True
                varPendingProcesses = varPendingProcesses - 1
                ' Share of selected tasks already done. With 4 selected and 1 still pending, this
                ' gives Int(3 / 4 * 100) = 75.
                MainForm.ToolStripProgressBar.Value = CInt(Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100))
                varTaskCompleted = True
                ' ShowDialog blocks here, inside the Exited handler of the start command, until
                ' that dialog closes.
                FormTimerBar.ShowDialog()
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Opens the next queued form, checking the varToDo entries in order 9, 6, 7, 3 and stopping at
    ''' the first one equal to -1.
    ''' </summary>
    Private Sub Form_PrintSpooler_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If varToDo(9) = -1 Then
            Form_WinUpdate.ShowDialog()
        Else
            If varToDo(6) = -1 Then
                Form_DISM.ShowDialog()
            Else
                If varToDo(7) = -1 Then
                    Form_SFC.ShowDialog()
                Else
                    If varToDo(3) = -1 Then
                        Form_DATOSF.ShowDialog()
                    End If
                End If
            End If
        End If
    End Sub

End Class
