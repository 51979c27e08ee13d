''' <summary>
''' Helpers that the task windows share: the log of the main window, the hand-on between tasks,
''' pauses and the release of locked folders.
''' </summary>
Module MainInterface
    ''' <summary>
    ''' Alt+F4 does nothing on the form; Close called from code still closes it.
    ''' </summary>
    Public Sub DisableAltF4(form As Form)
        form.KeyPreview = True
        AddHandler form.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                     If e.Alt AndAlso e.KeyCode = Keys.F4 Then e.Handled = True
                                 End Sub
    End Sub

    ''' <summary>
    ''' Appends text to the main window's log in the given style and scrolls to it.
    ''' </summary>
    Private Sub AppendStyled(text As String, size As Single)
        With MainForm.RichTextBox1
            Dim start As Integer = .TextLength
            .AppendText(text & Environment.NewLine)
            .Select(start, text.Length)
            .SelectionFont = New Font(.Font.FontFamily, size, FontStyle.Bold)
            .Select(.TextLength, 0)
            .ScrollToCaret()
        End With
    End Sub

    ''' <summary>
    ''' A task's heading, larger than the log text and set apart by a blank line.
    ''' </summary>
    Public Sub RichTextBox1_MainTitles(title As String)
        AppendStyled(Environment.NewLine & title, MainForm.RichTextBox1.Font.Size + 3)
    End Sub

    ''' <summary>
    ''' One step line of a task, made of the three parts in order.
    ''' </summary>
    Public Sub RichTextBox1_SubTitles(a As String, b As String, c As String)
        AppendStyled(a & b & c, MainForm.RichTextBox1.Font.Size)
    End Sub

    ''' <summary>
    ''' Called first in every task's Load: FormTimerBar may still be open, or its timer ticking,
    ''' from the task before, with varTaskCompleted still True, and it would close the new task.
    ''' </summary>
    Public Sub Close_FormTimeBar()
        varTaskCompleted = False
        FormTimerBar.Timer1.Enabled = False
        If FormTimerBar.Visible Then FormTimerBar.Close()
    End Sub

    ''' <summary>
    ''' Pauses for the given seconds while the windows keep painting.
    ''' </summary>
    Public Sub wait(seconds As Integer)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While watch.ElapsedMilliseconds < seconds * 1000L
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Lists every entry of a folder, hidden and system ones included, and passes over a folder
    ''' that denies listing, so that the cleanups still empty the folders that can be listed.
    ''' </summary>
    Public ReadOnly ListAll As New IO.EnumerationOptions With {.IgnoreInaccessible = True, .AttributesToSkip = 0}

    ''' <summary>
    ''' Removes a listed folder with all it holds. A cleanup's root is only emptied of its own
    ''' files, as programs need it to be there; its subfolders are entries of their own.
    ''' </summary>
    Public Sub RemoveEntry(path As String, isRoot As Boolean)
        If isRoot Then
            Array.ForEach(IO.Directory.GetFiles(path), AddressOf IO.File.Delete)
        Else
            IO.Directory.Delete(path, True)
        End If
    End Sub

    ''' <summary>
    ''' Ends the processes, other than this program, that hold files under the folder open, so
    ''' that the folder can be deleted. A process that can't be ended leaves its file locked.
    ''' </summary>
    Public Sub UnlockerKiller(path As String)
        If Not IO.Directory.Exists(path) Then Return
        For Each file As String In IO.Directory.EnumerateFiles(path, "*", New IO.EnumerationOptions With {.RecurseSubdirectories = True})
            For Each locker As Process In FileUtil.WhoIsLocking(file)
                If locker.Id = Environment.ProcessId Then Continue For
                Try
                    locker.Kill()
                    locker.WaitForExit(5000)
                Catch ex As Exception
                    Throw New LockedFileException(file, ex)
                End Try
            Next
        Next
    End Sub
End Module
