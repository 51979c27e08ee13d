''' <summary>
''' Polls on a timer until the shared varTaskCompleted flag is set. It then clears the first varToDo
''' slot marked -1, hides and closes that task's form, and closes itself.
''' </summary>
Public Class FormTimerBar
    ''' <summary>
    ''' The first tick only arms this flag, so completion is checked no earlier than the second
    ''' tick.
    ''' </summary>
    Private varWait As Boolean = False
    Private Sub FormTimerBar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.TransparencyKey = Color.LightBlue 'to enabled transparency mode in your form
        BackColor = Color.LightBlue 'to set the Transparency key to the same color as the BackColor
        Timer1.Enabled = True
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Not varWait Then
            varWait = True
        ElseIf varWait And varTaskCompleted Then
            varWait = False
            ' Slots are tested in the order 2, 5, 1, 4, 8, 9, 6, 7, 3, and only the first slot
            ' equal to -1 is handled. For example, if slots 1 and 6 are both -1, only Form_HRF
            ' closes before this form does. If no slot matches, ticks alternate between arming and
            ' testing.
            If varToDo(2) = -1 Then 'ncr
                varToDo(2) = vbNullString
                Form_NCR.Hide()
                Form_NCR.Close()
                Me.Close()
            ElseIf varToDo(5) = -1 Then 'OSChkDsk
                varToDo(5) = vbNullString
                Form_OSChkDsk.Hide()
                Form_OSChkDsk.Close()
                Me.Close()
            ElseIf varToDo(1) = -1 Then 'HRF
                varToDo(1) = vbNullString
                Form_HRF.Hide()
                Form_HRF.Close()
                Me.Close()
            ElseIf varToDo(4) = -1 Then 'RPF
                varToDo(4) = vbNullString
                Form_RPF.Hide()
                Form_RPF.Close()
                Me.Close()
            ElseIf varToDo(8) = -1 Then 'Print Spooler
                varToDo(8) = vbNullString
                Form_PrintSpooler.Hide()
                Form_PrintSpooler.Close()
                Me.Close()
            ElseIf varToDo(9) = -1 Then 'Windows Update
                varToDo(9) = vbNullString
                Form_WinUpdate.Hide()
                Form_WinUpdate.Close()
                Me.Close()
            ElseIf varToDo(6) = -1 Then 'DISM
                varToDo(6) = vbNullString
                Form_DISM.Hide()
                Form_DISM.Close()
                Me.Close()
            ElseIf varToDo(7) = -1 Then 'SFC
                varToDo(7) = vbNullString
                Form_SFC.Hide()
                Form_SFC.Close()
                Me.Close()
            ElseIf varToDo(3) = -1 Then 'DATOSF
                varToDo(3) = vbNullString
                Form_DATOSF.Hide()
                Form_DATOSF.Close()
                Me.Close()
            End If
        End If
    End Sub

End Class
