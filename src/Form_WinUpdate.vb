' Resets the Windows Update components by running a fixed 21-step sequence, logging timestamped
' output to the main form's rich text box and showing progress on this form. Loading the form
' resets the step counter and calls FN_WindowsUpdateProcess, which advances one step per call.
' Command steps launch a hidden cmd.exe through StartProcess and return; the process's Exited
' handler calls FN_WindowsUpdateProcess again, so each command finishes before the next begins.
' Folder-deletion steps 5 and 7 run synchronously and call the next step themselves. Step 21
' reports completion to the main form, and closing this form opens the next selected repair form.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Public Class Form_WinUpdate

    ''' <summary>
    ''' Full System32 path from the runtime, e.g. C:\Windows\system32; used by the catroot2 step and
    ''' to derive sysFolderOS.
    ''' </summary>
    Dim SysMainDirectory As String = Environment.SystemDirectory
    ''' <summary>
    ''' Holds "0", because the integer is converted to text, until Load sets it to "Windows Update";
    ''' the Exited handler only chains to the next step while it has that value.
    ''' </summary>
    Dim varOption As String = 0
    ''' <summary>
    ''' Current step number: 1 to 21 while the sequence runs, 0 before it starts and after step 21.
    ''' </summary>
    Dim WindowsUpdateProcess As Integer = 0

    ''' <summary>
    ''' Starts a console command without a window and streams its standard output and error, line by
    ''' line and timestamped, into MainForm.RichTextBox1. Returns as soon as the process has
    ''' started; completion is signalled only through the Exited handler, which drives the next
    ''' step.
    ''' </summary>
    Private Sub StartProcess(FileName As String, Arguments As String)
        ' Code page 850 decodes the command's console output; GetEncoding(850) depends on the
        ' code-pages provider registered in Form_WinUpdate_Load, so that registration must happen
        ' before the first call. For a bare name such as cmd.exe, GetDirectoryName gives an empty
        ' string, so the child runs in the current directory. Redirection requires UseShellExecute
        ' = False.
        Dim psiProcStartInfo As New ProcessStartInfo With {
            .FileName = FileName,
            .Arguments = Arguments,
            .WorkingDirectory = If(Not String.IsNullOrEmpty(FileName), IO.Path.GetDirectoryName(FileName), String.Empty),
            .RedirectStandardOutput = True,
            .RedirectStandardError = True,
            .UseShellExecute = False,
            .CreateNoWindow = True,
            .StandardOutputEncoding = System.Text.Encoding.GetEncoding(850),
            .StandardErrorEncoding = System.Text.Encoding.GetEncoding(850)
           }

        ' EnableRaisingEvents is required for Exited to fire at all; SynchronizingObject = Me
        ' marshals that event onto the form's UI thread, so the handler can update controls and
        ' call FN_WindowsUpdateProcess directly.
        Dim proc As New Process() With {
            .StartInfo = psiProcStartInfo,
            .EnableRaisingEvents = True,
            .SynchronizingObject = Me
        }
        ' BeginInvoke posts the append to the UI thread without blocking the reader. Empty lines,
        ' and the final Nothing that marks the end of the stream, are skipped.
        AddHandler proc.OutputDataReceived, Sub(sender, e)

                                               If Not String.IsNullOrEmpty(e.Data) Then
                                                   Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                        ' timestamp and TextData are not locals: every
                                                                                        ' writer overwrites them and uses the value
                                                                                        ' immediately.
                                                                                        timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                                        TextData = "[" + timestamp + "] " & e.Data
                                                                                        MainForm.RichTextBox1.AppendText(TextData + Environment.NewLine)
                                                                                        MainForm.RichTextBox1.ScrollToCaret()

                                                                                    End Sub))
                                               End If
                                           End Sub
        ' Standard error is handled the same way, so error messages appear inline in the same log
        ' with the same timestamp prefix.
        AddHandler proc.ErrorDataReceived, Sub(sender, e)
                                              If Not String.IsNullOrEmpty(e.Data) Then
                                                  Me.BeginInvoke(New MethodInvoker(Sub()
                                                                                       timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                                                                                       TextData = "[" + timestamp + "] " & e.Data
                                                                                       MainForm.RichTextBox1.AppendText(TextData + Environment.NewLine)
                                                                                       MainForm.RichTextBox1.ScrollToCaret()
                                                                                   End Sub))
                                              End If


                                          End Sub
        ' After a blank separator line it advances the sequence, but only while the Windows Update
        ' option is active and a step between 1 and 21 is in progress; once the counter is reset
        ' to 0, nothing chains.
        AddHandler proc.Exited, Async Sub(source As Object, ev As EventArgs)
                                   Await proc.WaitForExitAsync() ' the last output lines are read before Close drops them
                                   ' Close releases the process resources once all redirected
                                   ' output has been read.
                                   proc.Close()
                                   If proc IsNot Nothing Then proc.Dispose()
                                   MainForm.RichTextBox1.AppendText(vbCrLf)
                                   MainForm.RichTextBox1.ScrollToCaret()
                                   ' Example: step 4's net stop cryptsvc exits with
                                   ' WindowsUpdateProcess = 4, so this call runs step 5.
                                   If varOption = "Windows Update" And WindowsUpdateProcess > 0 And WindowsUpdateProcess < 22 Then
                                       FN_WindowsUpdateProcess()
                                   End If

                               End Sub
        ' If Start fails, there is no process and no Exited event, so the sequence stops at this
        ' step after the error is shown and logged.
        Try
            proc.Start()
            ' Asynchronous reading must begin after Start; it feeds the OutputDataReceived and
            ' ErrorDataReceived handlers above.
            proc.BeginOutputReadLine()
            proc.BeginErrorReadLine()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' The message texts come from varMulti, indexed by varLanguageNumber.
            MsgBox(varMulti(51, varLanguageNumber) & ex.Message & vbCrLf & varMulti(52, varLanguageNumber), MsgBoxStyle.Critical, varMulti(40, varLanguageNumber))
            MainForm.RichTextBox1.AppendText(varMulti(51, varLanguageNumber) & ex.Message + vbCrLf & vbCrLf)
        End Try

    End Sub
    ''' <summary>
    ''' Fills ListBox1 with the full paths of the directories below pathDirToKill, not the root
    ''' itself, which callers add afterwards. The TreeNode built here only carries the recursion and
    ''' is not attached to any control. If the directory does not exist, ListBox1 is left empty.
    ''' </summary>
    Private Sub populate(pathDirToKill As String)
        Dim cnodes As TreeNode
        Dim di As New IO.DirectoryInfo(pathDirToKill)
        ' Clearing first keeps paths from the earlier deletion step out of this run.
        ListBox1.Items.Clear()
        If di.Exists Then
            cnodes = New TreeNode(di.Name)
            cnodes.Tag = di
            getDirectory(di.GetDirectories("*", ListAll), cnodes)
        End If
    End Sub
    ''' <summary>
    ''' Recursively walks subDirs, adding each directory's path to ListBox1 and its folders and
    ''' files as child nodes under nodeToAddTo. Every child path is added twice: once by the loop
    ''' over subsubDirs and again when the recursion visits it. The list is therefore deduplicated
    ''' afterwards.
    ''' </summary>
    Private Sub getDirectory(subDirs As IO.DirectoryInfo(), nodeToAddTo As TreeNode)
        Dim aNode As TreeNode
        Dim subsubDirs As IO.DirectoryInfo()
        Dim subDir As IO.DirectoryInfo
        Dim files As IO.FileInfo()
        Dim file As IO.FileInfo
        Dim aFile As TreeNode
        Dim sortedOrNot As Boolean
        Dim subItems, noRepeat As Generic.List(Of String)
        For Each subDir In subDirs
            ListBox1.Items.Add(subDir.FullName)
            aNode = New TreeNode(subDir.Name, 0, 0)
            nodeToAddTo.Nodes.Add(aNode)

            ' File nodes only go into the tree; ListBox1 receives directory paths only.
            files = subDir.GetFiles("*", ListAll)
            For Each file In files
                aFile = New TreeNode(file.Name, 0, 0)
                aNode.Nodes.Add(aFile)
            Next
            Me.Text = "Searching subdirectories, please wait ... "
            subsubDirs = subDir.GetDirectories("*", ListAll)
            ' Example: for SoftwareDistribution\Download containing folder A, Download\A is added
            ' here and again at the top of the recursive call.
            For i As Integer = 0 To UBound(subsubDirs)
                ListBox1.Items.Add(subsubDirs(i).FullName)
            Next
            If subsubDirs.Length > 0 Then
                getDirectory(subsubDirs, aNode)
            End If
        Next
        ' This cleanup runs at the end of every recursion level, not only the outermost, so the
        ' list is filtered and deduplicated repeatedly.
        Me.Text = "Indexing subdirectories, please wait ... "
        sortedOrNot = ListBox1.Sorted
        ' Sorting is switched off while the list is rebuilt and the previous setting is restored
        ' afterwards; setting Sorted back to True re-sorts the items.
        ListBox1.Sorted = False
        subItems = ListBox1.Items.Cast(Of String).ToList()
        ' Paths containing any of these substrings are dropped, so those folders are never handed
        ' to the deletion loop; Distinct keeps the first occurrence of each path.
        noRepeat = subItems.Where(Function(s) Not s.Contains("VSTelem") AndAlso Not s.Contains("hxw") AndAlso Not s.Contains("MetadataAsSource")).Distinct().ToList()
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(noRepeat.ToArray)
        ListBox1.Sorted = sortedOrNot
    End Sub
    ''' <summary>
    ''' Prepares the fixed-size, centered progress window, hides the other repair forms and starts
    ''' the sequence at step 1.
    ''' </summary>
    Private Sub Form_WinUpdate_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Registers the code-page encodings so StartProcess can request code page 850.
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        ' With automatic scaling off and the minimum and maximum equal to the size, the window
        ' stays at exactly 521 by 86 pixels.
        Me.AutoScaleMode = AutoScaleMode.None
        MyBase.Size = New Size(521, 86)
        MaximumSize = MyBase.Size
        MinimumSize = MyBase.Size
        ProgressBar1.Size = New Size(390, 23)
        ProgressBar1.MaximumSize = ProgressBar1.Size
        ProgressBar1.MinimumSize = ProgressBar1.Size
        ProgressBar1.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        Close_FormTimeBar()
        DisableAltF4(Me)
        ' Resetting to 0 makes the first FN_WindowsUpdateProcess call advance to step 1, even if
        ' the form was shown before.
        WindowsUpdateProcess = 0
        ProgressBar1.Value = 1
        lblPercentage.Text = "1%"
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
        If Form_RPF.Visible = True Then
            Form_RPF.Hide()
        End If
        If Form_PrintSpooler.Visible = True Then
            Form_PrintSpooler.Hide()
        End If
        Dim screenwidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenheight As Integer = Screen.PrimaryScreen.Bounds.Height
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.Manual
        ' The divisions produce Doubles, which are converted back to Integer with banker's
        ' rounding. Example: on a 1920 by 1080 screen the left edge is 960 - 260.5 = 699.5,
        ' rounded to 700, and the top is 540 - 43 = 497.
        Me.SetBounds((screenwidth / 2) - (Me.Width / 2), (screenheight / 2) - (Me.Height / 2), Me.Width, Me.Height)
        varDeleteFiles = False
        ' Must be set before the sequence starts, because the Exited handler only chains steps
        ' while varOption has this value.
        varOption = "Windows Update"
        RichTextBox1_MainTitles("Windows Update")
        FN_WindowsUpdateProcess()
    End Sub
    ''' <summary>
    ''' Field initializers run in declaration order, so SysMainDirectory is already set here.
    ''' Example: C:\Windows\system32 becomes C:\Windows. The replacement is case-sensitive and
    ''' removes only the exact text \system32.
    ''' </summary>
    Dim sysFolderOS As String = SysMainDirectory.Replace("\system32", "")
    ''' <summary>
    ''' Nothing in this class changes Counter from 0, so each call to FN_WindowsUpdateProcess
    ''' advances to the next step.
    ''' </summary>
    Dim Counter As Integer = 0
    ''' <summary>
    ''' Executes exactly one step per call, chosen by WindowsUpdateProcess after it is incremented.
    ''' Steps 1 to 4 stop four services. Steps 5 to 7 empty SoftwareDistribution, stop the cipher
    ''' service again and empty catroot2. Steps 8 to 11 restart the services, 12 to 19 reset
    ''' registry entries and service start types, 20 reapplies policies and 21 finishes. The return
    ''' value is always Nothing.
    ''' </summary>
    Function FN_WindowsUpdateProcess()


        If Counter = 0 Then
            WindowsUpdateProcess += 1
        End If
        Select Case WindowsUpdateProcess


            Case 1
                ' The bar shows 5 * (step - 1), so step 1 shows 0% and step 21 shows 100%.
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Stop Background Intelligent Transfer service ***", "", "")
                Me.Text = "Background Intelligent Transfer is stopping. Please wait ..."
                ' Returns immediately; the next step starts from the Exited handler when net stop
                ' finishes.
                StartProcess("cmd.exe", "/c net stop bits")

            Case 2
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Stop Windows Update service ***", "", "")
                Me.Text = "Windows Update is stopping. Please wait ..."
                StartProcess("cmd.exe", "/c net stop wuauserv")
            Case 3
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Stop AppLocker service ***", "", "")
                Me.Text = "AppLocker is stopping. Please wait ..."
                StartProcess("cmd.exe", "/c net stop appidsvc")
            Case 4
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Stop Cipher service ***", "", "")
                Me.Text = "Cipher is stopping. Please wait ..."
                StartProcess("cmd.exe", "/c net stop cryptsvc")
            Case 5

                ' Runs synchronously on the UI thread, then calls the next step itself, because no
                ' process Exited event will do it.
                Me.Text = "Deleting Software Distribution files"
                RichTextBox1_SubTitles("*** Deleting Software Distribution files ***", "", "")
                wait(2)
                populate(sysFolderOS & "\SoftwareDistribution\")
                ' The root folder is appended after its subfolders, so it is deleted last.
                ListBox1.Items.Add(sysFolderOS & "\SoftwareDistribution\")

                ' Each path gets a recursive Directory.Delete. Once a parent is gone, later
                ' attempts on its already removed subfolders throw and are silently ignored, so
                ' only successful deletions are logged. Errors from UnlockerKiller are ignored as
                ' well.
                For X = 0 To ListBox1.Items.Count - 1
                    Try
                        UnlockerKiller(ListBox1.Items(X))
                    Catch ex As Exception
                    End Try
                    Try
                        Directory.Delete(ListBox1.Items(X), True)
                        Me.Text = "Deleting folder: " + ListBox1.Items(X)
                        timestamp = "[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] "
                        MainForm.RichTextBox1.AppendText(timestamp & ListBox1.Items(X) + Environment.NewLine)
                        MainForm.RichTextBox1.ScrollToCaret()
                    Catch ex As Exception
                    End Try

                Next
                ' Example: after step 5 the bar shows 25%, and step 6 then sets the same value
                ' from 5 * (6 - 1).
                ProgressBar1.Value = 5 * WindowsUpdateProcess
                lblPercentage.Text = ProgressBar1.Value & "%"
                FN_WindowsUpdateProcess()

            Case 6
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Stop Cipher service ***", "", "")
                Me.Text = "Cipher is stopping. Please wait ..."
                ' Repeats the step 4 command after the SoftwareDistribution deletion; its Exited
                ' event leads to step 7.
                StartProcess("cmd.exe", "/c net stop cryptsvc")
            Case 7
                ' Same deletion pattern as step 5, applied to catroot2 under System32; the bar
                ' reaches 35% before step 8.
                Me.Text = "Deleting CatRoot2 files"
                RichTextBox1_SubTitles("*** Deleting CatRoot2 files ***", "", "")
                wait(2)
                populate(SysMainDirectory & "\catroot2\")
                ListBox1.Items.Add(SysMainDirectory & "\catroot2\")
                For X = 0 To ListBox1.Items.Count - 1
                    Try
                        UnlockerKiller(ListBox1.Items(X))
                    Catch ex As Exception
                    End Try
                    Try
                        Directory.Delete(ListBox1.Items(X), True)
                        Me.Text = "Deleting folder: " + ListBox1.Items(X)
                        timestamp = "[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] "
                        MainForm.RichTextBox1.AppendText(timestamp & ListBox1.Items(X) + Environment.NewLine)
                        MainForm.RichTextBox1.ScrollToCaret()
                    Catch ex As Exception
                    End Try

                Next
                ProgressBar1.Value = 5 * WindowsUpdateProcess
                lblPercentage.Text = ProgressBar1.Value & "%"
                FN_WindowsUpdateProcess()


            Case 8
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Start Background Intelligent Transfer service ***", "", "")
                Me.Text = "Background Intelligent Transfer is starting. Please wait ..."
                ' Steps 8 to 11 start the four services stopped earlier, each waiting for the
                ' previous command to exit.
                StartProcess("cmd.exe", "/c net start bits")
            Case 9
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Start Windows Update service ***", "", "")
                Me.Text = "Windows Update is starting. Please wait ..."
                StartProcess("cmd.exe", "/c net start wuauserv")
            Case 10
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Start AppLocker service ***", "", "")
                Me.Text = "AppLocker is starting. Please wait ..."
                StartProcess("cmd.exe", "/c net start appidsvc")
            Case 11
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Start Cipher service ***", "", "")
                Me.Text = "Cipher is starting. Please wait ..."
                StartProcess("cmd.exe", "/c net start cryptsvc")

            Case 12
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Removing Windows Update policy registry key ***", "", "")
                Me.Text = "Registry key is deleting. Please wait ..."
                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                TextData = "[" + timestamp + "] "
                ' The log line text is varMulti entry 46 for the current language.
                MainForm.RichTextBox1.AppendText(TextData + " " + varMulti(46, varLanguageNumber))
                MainForm.RichTextBox1.AppendText(Environment.NewLine)
                ' reg delete with /f removes the whole policy key without prompting; 2>nul
                ' discards the error output when the key does not exist, so it never reaches the
                ' log.
                StartProcess("cmd.exe", "/c reg delete " & Chr(34) & "HKLM\SOFTWARE\Policies\Microsoft\Windows\WindowsUpdate" & Chr(34) & " /f 2>nul")

            Case 13
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Reset the startup types of the Windows Update service ***", "", "")
                Me.Text = "Windows Update service is restoring. Please wait ..."
                ' sc config requires the space after "start="; demand sets the service to manual
                ' start.
                StartProcess("cmd.exe", "/c sc config wuauserv start= demand")
            Case 14
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Reset the startup types of the Background Intelligent Transfer service ***", "", "")
                Me.Text = "Background Intelligent Transfer service is restoring. Please wait ..."
                StartProcess("cmd.exe", "/c sc config bits start= demand")

            Case 15
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Reset the startup types of the Cipher service ***", "", "")
                Me.Text = "Cipher service is restoring. Please wait ..."
                ' auto makes the cipher service start automatically at boot.
                StartProcess("cmd.exe", "/c sc config cryptsvc start= auto")

            Case 16
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Adding AppLocker policy registry key ***", "", "")
                Me.Text = "Adding AppLocker policy registry key. Please wait ..."
                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                TextData = "[" + timestamp + "] "
                MainForm.RichTextBox1.AppendText(TextData + " " + varMulti(46, varLanguageNumber))
                MainForm.RichTextBox1.AppendText(Environment.NewLine)
                ' Writes the service's Start value directly; 3 is the manual-start value, and /f
                ' overwrites an existing value without prompting.
                StartProcess("cmd.exe", "/c reg add " & Chr(34) & "HKLM\SYSTEM\CurrentControlSet\Services\AppIDsvc" & Chr(34) & " /v Start /t REG_DWORD /d 3 /f")

            Case 17
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Clear temporary Updates Expiry Time records***", "", "")
                Me.Text = "Deleting temporary update expiration time registry value. Please wait ..."
                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                TextData = "[" + timestamp + "] "
                MainForm.RichTextBox1.AppendText(TextData + " " + varMulti(46, varLanguageNumber))
                MainForm.RichTextBox1.AppendText(Environment.NewLine)
                ' Steps 17 to 19 each delete one value under the UX settings key, leaving the key
                ' and its other values in place; missing values are ignored through 2>nul.
                StartProcess("cmd.exe", "/c reg delete " & Chr(34) & "HKLM\SOFTWARE\Microsoft\WindowsUpdate\UX\Settings" & Chr(34) & " /v PauseUpdatesExpiryTime /f 2>nul")

            Case 18
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Clear temporary Feature Updates Start Time records ***", "", "")
                Me.Text = "Deleting temporary feature updates start time registry value. Please wait ..."
                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                TextData = "[" + timestamp + "] "
                MainForm.RichTextBox1.AppendText(TextData + " " + varMulti(46, varLanguageNumber))
                MainForm.RichTextBox1.AppendText(Environment.NewLine)
                StartProcess("cmd.exe", "/c reg delete " & Chr(34) & "HKLM\SOFTWARE\Microsoft\WindowsUpdate\UX\Settings" & Chr(34) & " /v PauseFeatureUpdatesStartTime /f 2>nul")

            Case 19
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Clear temporary Quality Updates Start Time records ***", "", "")
                Me.Text = "Deleting temporary quality updates start time registry value. Please wait ..."
                timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                TextData = "[" + timestamp + "] "
                MainForm.RichTextBox1.AppendText(TextData + " " + varMulti(46, varLanguageNumber))
                MainForm.RichTextBox1.AppendText(Environment.NewLine)
                StartProcess("cmd.exe", "/c reg delete " & Chr(34) & "HKLM\SOFTWARE\Microsoft\WindowsUpdate\UX\Settings" & Chr(34) & " /v PauseQualityUpdatesStartTime /f 2>nul")

            Case 20
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                RichTextBox1_SubTitles("*** Force the application and update of local system policies ***", "", "")
                Me.Text = "System policies are being forced. Please wait ..."
                ' gpupdate /force reapplies all policy settings; its exit triggers step 21.
                StartProcess("cmd.exe", "/c gpupdate /force")

            ' No process is started here, so nothing chains afterwards; the counter reset below
            ' means a later run starts again at step 1.
            Case 21
                Me.Text = "Windows Update its Ready ..."
                ProgressBar1.Value = 5 * (WindowsUpdateProcess - 1)
                lblPercentage.Text = ProgressBar1.Value & "%"
                WindowsUpdateProcess = 0
                MainForm.CheckBoxWinUpdate.Checked = False
                MainForm.Label_WinUpdate.Text = "a"
                MainForm.Label_WinUpdate.ForeColor = Color.DarkGreen
                MainForm.Label_WinUpdate.Visible = True
                varPendingProcesses -= 1
                ' Overall progress of the batch. Example: with SelectedProcesses = 4 and
                ' varPendingProcesses going from 3 to 2, the value is Int(2 / 4 * 100) = 50; Int
                ' drops any fraction.
                MainForm.ToolStripProgressBar.Value = Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100)
                varTaskCompleted = True
                ' ShowDialog is modal, so this call does not return until FormTimerBar closes.
                FormTimerBar.ShowDialog()
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' When this form closes, it opens the next pending repair form modally. Only the first set
    ''' flag among varToDo(6), varToDo(7) and varToDo(3), checked in that order, is acted on.
    ''' </summary>
    Private Sub Form_WinUpdate_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If varToDo(6) = True Then
            Form_DISM.ShowDialog()
        ElseIf varToDo(7) = True Then
            Form_SFC.ShowDialog()
        ElseIf varToDo(3) = True Then
            Form_DATOSF.ShowDialog()
        End If
    End Sub
End Class
