<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Adds one task row: its check box and, beside it, its status label, which shows a tick
    ''' ("a") or a cross ("r") in the Marlett symbol font once the task has run.
    ''' </summary>
    Private Sub AddTaskRow(box As CheckBox, status As Label, text As String, row As Integer)
        box.Text = text
        box.Location = New Point(16, 16 + row * 32)
        box.Size = New Size(220, 24)
        status.Font = New Font("Marlett", 12.0!)
        status.Location = New Point(240, 16 + row * 32)
        status.Size = New Size(24, 24)
        status.Visible = False
        Controls.Add(box)
        Controls.Add(status)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        CheckBoxNetworkCacheReset = New CheckBox
        CheckBoxHDDCheckdisk = New CheckBox
        CheckBoxHibernationResetFile = New CheckBox
        CheckBoxRenewingPageFile = New CheckBox
        CheckBoxRPS = New CheckBox
        CheckBoxWinUpdate = New CheckBox
        CheckBoxDISM = New CheckBox
        CheckBoxSFC = New CheckBox
        CheckBoxDeleteAllTempOSFiles = New CheckBox
        Label_NCR = New Label
        Label_OSChkDsk = New Label
        Label_HRF = New Label
        Label_RPF = New Label
        Label_RPS = New Label
        Label_WinUpdate = New Label
        Label_DISM = New Label
        Label_SFC = New Label
        Label_DATOSF = New Label
        ButtonStart = New Button
        RichTextBox1 = New RichTextBox
        StatusStrip1 = New StatusStrip
        ToolStripProgressBar = New ToolStripProgressBar
        StatusStrip1.SuspendLayout()
        SuspendLayout()
        AddTaskRow(CheckBoxNetworkCacheReset, Label_NCR, "Network Cache Reset", 0)
        AddTaskRow(CheckBoxHDDCheckdisk, Label_OSChkDsk, "HDD CheckDisk", 1)
        AddTaskRow(CheckBoxHibernationResetFile, Label_HRF, "Hibernation Reset File", 2)
        AddTaskRow(CheckBoxRenewingPageFile, Label_RPF, "Renewing PageFile", 3)
        AddTaskRow(CheckBoxRPS, Label_RPS, "Renewing Print Spooler", 4)
        AddTaskRow(CheckBoxWinUpdate, Label_WinUpdate, "Windows Update", 5)
        AddTaskRow(CheckBoxDISM, Label_DISM, "DISM", 6)
        AddTaskRow(CheckBoxSFC, Label_SFC, "SFC", 7)
        AddTaskRow(CheckBoxDeleteAllTempOSFiles, Label_DATOSF, "Delete All Temp Data", 8)
        ' 
        ' ButtonStart
        ' 
        ButtonStart.Location = New Point(16, 312)
        ButtonStart.Name = "ButtonStart"
        ButtonStart.Size = New Size(248, 32)
        ' 
        ' RichTextBox1
        ' 
        RichTextBox1.Location = New Point(280, 16)
        RichTextBox1.Name = "RichTextBox1"
        RichTextBox1.ReadOnly = True
        RichTextBox1.Size = New Size(490, 328)
        ' 
        ' StatusStrip1
        ' 
        StatusStrip1.Items.Add(ToolStripProgressBar)
        StatusStrip1.Name = "StatusStrip1"
        ToolStripProgressBar.Name = "ToolStripProgressBar"
        ToolStripProgressBar.Size = New Size(300, 16)
        ' 
        ' MainForm
        ' 
        ClientSize = New Size(786, 384)
        Controls.Add(ButtonStart)
        Controls.Add(RichTextBox1)
        Controls.Add(StatusStrip1)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        Name = "MainForm"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Windows maintenance"
        StatusStrip1.ResumeLayout(False)
        StatusStrip1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents CheckBoxNetworkCacheReset As CheckBox
    Friend WithEvents CheckBoxHDDCheckdisk As CheckBox
    Friend WithEvents CheckBoxHibernationResetFile As CheckBox
    Friend WithEvents CheckBoxRenewingPageFile As CheckBox
    Friend WithEvents CheckBoxRPS As CheckBox
    Friend WithEvents CheckBoxWinUpdate As CheckBox
    Friend WithEvents CheckBoxDISM As CheckBox
    Friend WithEvents CheckBoxSFC As CheckBox
    Friend WithEvents CheckBoxDeleteAllTempOSFiles As CheckBox
    Friend WithEvents Label_NCR As Label
    Friend WithEvents Label_OSChkDsk As Label
    Friend WithEvents Label_HRF As Label
    Friend WithEvents Label_RPF As Label
    Friend WithEvents Label_RPS As Label
    Friend WithEvents Label_WinUpdate As Label
    Friend WithEvents Label_DISM As Label
    Friend WithEvents Label_SFC As Label
    Friend WithEvents Label_DATOSF As Label
    Friend WithEvents ButtonStart As Button
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripProgressBar As ToolStripProgressBar
End Class
