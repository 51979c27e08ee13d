''' <summary>
''' Runs the ticked tasks when Start is clicked. The box, form and varToDo arrays share indices 1 to
''' 9; slot 0 is empty so i means one task in all three. The click stops with a message when nothing
''' is ticked, when DISM or SFC is ticked though its flag says it already ran, or when the warning
''' is not answered Yes; otherwise it resets labels, progress bar and counters. Ticking boxes 3 and
''' 6 opens Form_DISM first, since 6 precedes 3 in the order. Afterwards it logs start, end and
''' elapsed time, 10:00:00 to 10:02:05 giving 00:02:05.
''' </summary>
Public Class MainForm
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ButtonStart.Text = varMulti(50, varLanguageNumber)
    End Sub

    ''' <summary>
    ''' Runs the ticked tasks after the warning is accepted. Each box is stored in varToDo under
    ''' its task's number (True as -1); the first ticked task in the order that the task windows
    ''' hand on is shown, and each one opens the next as it closes, so ShowDialog returns when all
    ''' have run.
    ''' </summary>
    Private Sub ButtonStart_Click(sender As Object, e As EventArgs) Handles ButtonStart.Click
        Dim boxes() As CheckBox = {Nothing, CheckBoxHibernationResetFile, CheckBoxNetworkCacheReset, CheckBoxDeleteAllTempOSFiles,
            CheckBoxRenewingPageFile, CheckBoxHDDCheckdisk, CheckBoxDISM, CheckBoxSFC, CheckBoxRPS, CheckBoxWinUpdate}
        Dim ticked As Integer = boxes.Count(Function(box) box IsNot Nothing AndAlso box.Checked)
        If ticked = 0 Then
            MsgBox(varMulti(41, varLanguageNumber), MsgBoxStyle.Exclamation, varMulti(40, varLanguageNumber))
            Exit Sub
        End If
        If DISM_Executed And CheckBoxDISM.Checked Then
            MsgBox(varMulti(66, varLanguageNumber), MsgBoxStyle.Exclamation, varMulti(40, varLanguageNumber))
            Exit Sub
        End If
        If SFC_Executed And CheckBoxSFC.Checked Then
            MsgBox(varMulti(67, varLanguageNumber), MsgBoxStyle.Exclamation, varMulti(40, varLanguageNumber))
            Exit Sub
        End If
        If MsgBox(varMulti(25, varLanguageNumber) & vbCrLf & vbCrLf & varMulti(26, varLanguageNumber) & vbCrLf & vbCrLf & varMulti(27, varLanguageNumber),
                  MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, varMulti(28, varLanguageNumber)) <> MsgBoxResult.Yes Then
            MsgBox(varMulti(37, varLanguageNumber) & vbCrLf & varMulti(38, varLanguageNumber), MsgBoxStyle.Information, varMulti(40, varLanguageNumber))
            Exit Sub
        End If

        For i As Integer = 1 To 9
            varToDo(i) = boxes(i).Checked
        Next
        SelectedProcesses = ticked
        varPendingProcesses = ticked
        For Each status As Label In {Label_HRF, Label_NCR, Label_DATOSF, Label_RPF, Label_OSChkDsk, Label_DISM, Label_SFC, Label_RPS, Label_WinUpdate}
            status.Visible = False
        Next
        ToolStripProgressBar.Value = 0
        varTimeStart = Date.Now

        Dim tasks() As Form = {Nothing, Form_HRF, Form_NCR, Form_DATOSF, Form_RPF, Form_OSChkDsk, Form_DISM, Form_SFC, Form_PrintSpooler, Form_WinUpdate}
        For Each i As Integer In {2, 5, 1, 4, 8, 9, 6, 7, 3}
            If varToDo(i) = -1 Then
                tasks(i).ShowDialog()
                Exit For
            End If
        Next

        varTimeEnd = Date.Now
        RichTextBox1.AppendText(Environment.NewLine & varMulti(30, varLanguageNumber) & Format(varTimeStart, "yyyy-MM-dd HH:mm:ss") & Environment.NewLine &
            varMulti(31, varLanguageNumber) & Format(varTimeEnd, "yyyy-MM-dd HH:mm:ss") & Environment.NewLine &
            varMulti(32, varLanguageNumber) & (CDate(varTimeEnd) - CDate(varTimeStart)).ToString("hh\:mm\:ss") & Environment.NewLine)
        RichTextBox1.ScrollToCaret()
        MsgBox(varMulti(33, varLanguageNumber), MsgBoxStyle.Information, varMulti(46, varLanguageNumber))
    End Sub
End Class
