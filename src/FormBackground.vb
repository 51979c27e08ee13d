''' <summary>
''' The window behind the main window: it opens the main window modally and closes when the main
''' window closes, which ends the program.
''' </summary>
Public Class FormBackground
    Inherits System.Windows.Forms.Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)
        Size = New Size(1, 1)
    End Sub

    Private Sub FormBackground_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        MainForm.ShowDialog()
        Close()
    End Sub
End Class
