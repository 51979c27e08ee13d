Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices

Public Class Form_DATOSF

    ReadOnly SysMainDirectory As String = Environment.SystemDirectory
    ReadOnly TerminalCommand As String = SysMainDirectory + "\cmd.exe"
    ReadOnly TerminalCommandArguments As String = 0
    Dim varOption As String = 0
    Dim DeleteAllTempProcess As Integer = 0
    ReadOnly SysTempDirectory As String = My.Computer.FileSystem.SpecialDirectories.Temp
    ''' <summary>
    ''' Strips the system folder to get the Windows folder, e.g. "C:\WINDOWS\system32" becomes
    ''' "C:\WINDOWS".
    ''' </summary>
    ReadOnly sysFolderOS As String = SysMainDirectory.Replace("\system32", "")
    ReadOnly SysAppDirectory As String = Environment.CurrentDirectory
    Dim timestamp As String

    ' P/Invoke de la función SHEmptyRecycleBin para vaciar todos los elementos de la Recycle Bin
    Private Declare Ansi Function SHEmptyRecycleBin Lib "shell32.dll" Alias "SHEmptyRecycleBinA" (hWnd As Integer, ByVal pszRootPath As String, dwFlags As Integer) As Integer

    ' P/Invoke de la función SHUpdateRecycleBinIcon para actualizar el ícono de la Recycle Bin
    Private Declare Ansi Function SHUpdateRecycleBinIcon Lib "shell32.dll" () As Integer

    Private Const SHERB_NOCONFIRMATION As Integer = 1
    Private Const SHERB_NOPROGRESSUI As Integer = 2
    Private Const SHERB_NOSOUND As Integer = 4

    Private Sub populate(pathDirToKill As String)
        Dim folder As New DirectoryInfo(pathDirToKill)
        ' Each stage starts from an empty list. If the folder does not exist, only the root added
        ' by the caller remains, and its delete fails quietly.
        ListBox1.Items.Clear()
        If folder.Exists Then

            Dim FilesTree As New TreeNode(folder.Name)
            FilesTree.Tag = folder

            getDirectory(folder.GetDirectories("*", ListAll), FilesTree)
        End If
    End Sub

    Private Sub getDirectory(subDirs As DirectoryInfo(), nodeToAddTo As TreeNode)
        ' For each subdirectory found
        Dim aNode As TreeNode
        Dim subSubDirs As DirectoryInfo()
        Dim subDir As DirectoryInfo
        For Each subDir In subDirs
            ListBox1.Items.Add(subDir.FullName)

            ' Create a node
            aNode = New TreeNode(subDir.Name, 0, 0)

            ' Add the files to the directory node
            nodeToAddTo.Nodes.Add(aNode)
            Dim subFiles As FileInfo() = subDir.GetFiles("*", ListAll)
            Dim file As FileInfo
            For Each file In subFiles

                Dim subItemNode As TreeNode = New TreeNode(file.Name, 0, 0)
                aNode.Nodes.Add(subItemNode)
            Next file
            Me.Text = "Searching subdirectories, please wait ... "

            ' Get all sub-directories
            subSubDirs = subDir.GetDirectories("*", ListAll)
            Dim i As Integer

            ' UBound of an empty array is -1, so this loop is skipped when there are no
            ' subfolders.
            For i = 0 To UBound(subSubDirs)
                ListBox1.Items.Add(subSubDirs(i).FullName)
            Next

            If subSubDirs.Length > 0 Then
                ' Recursively get all directories
                getDirectory(subSubDirs, aNode)
            End If
        Next subDir

        Me.Text = "Indexing subdirectories, please wait ... "


        ' Sorting is switched off while the list is rebuilt, and the caller's setting is restored
        ' afterwards.
        Dim sortedOrNot As Boolean = ListBox1.Sorted
        ListBox1.Sorted = False

        ' Filtrar y eliminar duplicados de la lista
        Dim subItems As List(Of String) = ListBox1.Items.Cast(Of String)().ToList()
        ' Distinct is needed because each subfolder is added twice: once by its parent's loop and
        ' again when the recursive call walks it. Distinct keeps the first occurrence, so parents
        ' stay ahead of their children.
        Dim noRepeat As List(Of String) = subItems.Where(Function(s) Not (s.Contains("VSTelem") OrElse s.Contains("hxw") OrElse s.Contains("MetadataAsSource"))).Distinct().ToList()

        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(noRepeat.ToArray())

        ' Re-establece el estado original de Sorted
        ListBox1.Sorted = sortedOrNot
    End Sub
    Private Sub Form_DATOSF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.AutoScaleMode = AutoScaleMode.None
        Me.Size = New System.Drawing.Size(521, 86)
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size
        ProgressBar1.Size = New System.Drawing.Size(390, 23)
        ProgressBar1.MaximumSize = ProgressBar1.Size
        ProgressBar1.MinimumSize = ProgressBar1.Size
        ProgressBar1.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        Close_FormTimeBar()
        MainInterface.DisableAltF4(Me)
        DeleteAllTempProcess = 0
        ' The bar starts at 1 so it shows some progress during the opening wait.
        ProgressBar1.Value = 1
        lblPercentage.Text = "1%"
        ProgressBar1.Refresh()
        lblPercentage.Refresh()
        ' DoEvents lets the bar and label repaint before the blocking wait.
        Application.DoEvents()
        wait(2)
        'Cerramos el formulario Form_HRF
        If Form_HRF.Visible Then Form_HRF.Hide()
        If Form_OSChkDsk.Visible Then Form_OSChkDsk.Hide()
        If Form_NCR.Visible Then Form_NCR.Hide()
        If Form_SFC.Visible Then Form_SFC.Hide()
        If Form_DISM.Visible Then Form_DISM.Hide()
        If Form_RPF.Visible Then Form_RPF.Hide()
        If Form_PrintSpooler.Visible Then Form_PrintSpooler.Hide()
        If Form_WinUpdate.Visible Then Form_WinUpdate.Hide()
        Dim Width_Shape As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim Height_Shape As Integer = Screen.PrimaryScreen.Bounds.Height
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.Manual
        ' The form is centred on the full primary screen. With a 1920-pixel width and a
        ' 521-pixel form, 960 - 260.5 = 699.5 rounds to 700.
        Me.SetBounds((Width_Shape / 2) - (Me.Width / 2), (Height_Shape / 2) - (Me.Height / 2), Me.Width, Me.Height)
        varDeleteFiles = True
        varOption = "Delete All Temp Data"
        RichTextBox1_MainTitles("Delete All Temp Data")
        FN_DeleteAllTempProcess()
    End Sub


    Function FN_DeleteAllTempProcess()
        DeleteAllTempProcess += 1
        Me.Text = "Deleting user temp files and folders"
        'Show SubTitles
        RichTextBox1_SubTitles("*** Deleting user temp files and folders ***", "", "")
        wait(2)
        'Delete all folder and files in Sys_TempDirectory
        populate(SysTempDirectory & "\")
        ' The root is added after its subfolders so each subfolder is tried on its own first and
        ' the root, emptied of its own files, comes last.
        ListBox1.Items.Add(SysTempDirectory & "\")
        Dim i As Integer
        For i = 0 To ListBox1.Items.Count - 1
            ' A failure here is ignored so the delete below is still attempted.
            Try
                ' Matar el proceso específico si está en ejecución
                UnlockerKiller(CStr(ListBox1.Items(i)))
            Catch ex As Exception
                ' No hagas nada, deja la carpeta intacta
            End Try

            ' A folder that cannot be deleted is skipped. Only successful deletes reach the log
            ' lines, so the main window lists only folders that were actually removed (the root:
            ' emptied).
            Try
                ' Eliminar la carpeta (the root, the last entry, is only emptied)
                RemoveEntry(CStr(ListBox1.Items(i)), i = ListBox1.Items.Count - 1)
                Me.Text = "Deleting folder: " + ListBox1.Items(i)
                timestamp = "[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] "
                MainForm.RichTextBox1.AppendText(timestamp & ListBox1.Items(i) & Environment.NewLine)
                MainForm.RichTextBox1.ScrollToCaret()
            Catch ex As Exception

            End Try
        Next
        ' There are four stages at 25 each, so the bar reads 25, 50, 75 and 100.
        ProgressBar1.Value = 25 * (DeleteAllTempProcess)
        lblPercentage.Text = ProgressBar1.Value & "%"
        ProgressBar1.Refresh()
        lblPercentage.Refresh()
        Application.DoEvents()

        'Delete all single folder and files in sysFolderOS\prefetch\
        DeleteAllTempProcess += 1
        Me.Text = "Deleting Superfetch temp files"
        'Show SubTitles
        RichTextBox1_SubTitles("*** Deleting SuperFetch temp files ***", "", "")
        wait(2)
        populate(sysFolderOS & "\prefetch\")
        ListBox1.Items.Add(sysFolderOS & "\prefetch\")
        For i = 0 To ListBox1.Items.Count - 1
            Try
                ' Matar el proceso específico si está en ejecución
                UnlockerKiller(CStr(ListBox1.Items(i)))
            Catch ex As Exception
                ' No hagas nada, deja la carpeta intacta
            End Try

            Try
                ' Eliminar la carpeta (the root, the last entry, is only emptied)
                RemoveEntry(CStr(ListBox1.Items(i)), i = ListBox1.Items.Count - 1)
                Me.Text = "Deleting folder: " + ListBox1.Items(i)
                timestamp = "[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] "
                MainForm.RichTextBox1.AppendText(timestamp & ListBox1.Items(i) & Environment.NewLine)
                MainForm.RichTextBox1.ScrollToCaret()
            Catch ex As Exception

            End Try
        Next
        ProgressBar1.Value = 25 * (DeleteAllTempProcess)
        lblPercentage.Text = ProgressBar1.Value & "%"
        ProgressBar1.Refresh()
        lblPercentage.Refresh()
        Application.DoEvents()


        'Delete all single folder and files in sysFolderOS\temp
        DeleteAllTempProcess += 1
        Me.Text = "Deleting Windows temp files and folders"
        'Show SubTitles
        RichTextBox1_SubTitles("*** Deleting Windows temp files and folders ***", "", "")
        wait(2)
        populate(sysFolderOS & "\temp\")
        ListBox1.Items.Add(sysFolderOS & "\temp\")
        For i = 0 To ListBox1.Items.Count - 1
            Try
                ' Matar el proceso específico si está en ejecución
                UnlockerKiller(CStr(ListBox1.Items(i)))
            Catch ex As Exception
                ' No hagas nada, deja la carpeta intacta
            End Try

            Try
                ' Eliminar la carpeta (the root, the last entry, is only emptied)
                RemoveEntry(CStr(ListBox1.Items(i)), i = ListBox1.Items.Count - 1)
                Me.Text = "Deleting folder: " + ListBox1.Items(i)
                timestamp = "[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] "
                MainForm.RichTextBox1.AppendText(timestamp & ListBox1.Items(i) & Environment.NewLine)
                MainForm.RichTextBox1.ScrollToCaret()
            Catch ex As Exception

            End Try
        Next
        ProgressBar1.Value = 25 * (DeleteAllTempProcess)
        lblPercentage.Text = ProgressBar1.Value & "%"
        ProgressBar1.Refresh()
        lblPercentage.Refresh()
        Application.DoEvents()

        'Delete files in RecycleBin
        DeleteAllTempProcess += 1
        RichTextBox1_SubTitles("*** Empty RecycleBin ***", "", "")
        Me.Text = "Delete All Temp Data is Empty RecycleBin. Please wait ..."
        timestamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
        TextData = "[" & timestamp & "] "
        MainForm.RichTextBox1.AppendText(TextData & " " & varMulti(46, varLanguageNumber))
        MainForm.RichTextBox1.AppendText(Environment.NewLine)
        wait(2)
        EmptyRecycleBin()
        Me.Text = "Delete All Temp Data its Ready. Please wait ..."
        ProgressBar1.Value = 25 * (DeleteAllTempProcess)
        lblPercentage.Text = ProgressBar1.Value & "%"
        ProgressBar1.Refresh()
        lblPercentage.Refresh()
        Application.DoEvents()
        ' The counter is reset so the next run starts again from the first 25.
        DeleteAllTempProcess = 0

        MainForm.CheckBoxDeleteAllTempOSFiles.Checked = False
        MainForm.Label_DATOSF.Text = "a"
        MainForm.Label_DATOSF.ForeColor = Color.DarkGreen
        MainForm.Label_DATOSF.Visible = True

        varPendingProcesses -= 1
        ' This gives overall progress across the selected tasks. With 3 selected and 1 still
        ' pending, (3 - 1) / 3 * 100 = 66.67, which truncates to 66.
        MainForm.ToolStripProgressBar.Value = CInt(Int((SelectedProcesses - varPendingProcesses) / SelectedProcesses * 100))
        varTaskCompleted = True
        ' ShowDialog blocks until the timer form closes, so Load does not return before then.
        FormTimerBar.ShowDialog()
        Return Nothing
    End Function

    Public Sub EmptyRecycleBin()
        ' The flags combine to 7: no confirmation, no progress dialog and no sound. A null root
        ' path empties the recycle bins on all drives.
        SHEmptyRecycleBin(Me.Handle.ToInt32, Nothing, SHERB_NOCONFIRMATION Or SHERB_NOPROGRESSUI Or SHERB_NOSOUND)
        SHUpdateRecycleBinIcon()
    End Sub

End Class
