<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_NCR
    Inherits System.Windows.Forms.Form

    'Form esinvalida a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        RichTextBox1 = New RichTextBox()
        lblPercentage = New Label()
        ProgressBar1 = New ProgressBar()
        Label1 = New Label()
        SuspendLayout()
        ' 
        ' RichTextBox1
        ' 
        RichTextBox1.BackColor = Color.White
        RichTextBox1.Font = New Font("Segoe UI", 9F)
        RichTextBox1.Location = New Point(103, 19)
        RichTextBox1.Margin = New Padding(3, 4, 3, 4)
        RichTextBox1.Name = "RichTextBox1"
        RichTextBox1.ReadOnly = True
        RichTextBox1.Size = New Size(399, 20)
        RichTextBox1.TabIndex = 1
        RichTextBox1.Text = ""
        RichTextBox1.Visible = False
        ' 
        ' lblPercentage
        ' 
        lblPercentage.BackColor = Color.Transparent
        lblPercentage.Font = New Font("Verdana", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblPercentage.Location = New Point(15, 16)
        lblPercentage.Margin = New Padding(5, 0, 5, 0)
        lblPercentage.Name = "lblPercentage"
        lblPercentage.Size = New Size(78, 25)
        lblPercentage.TabIndex = 30
        lblPercentage.Text = "%"
        lblPercentage.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Location = New Point(101, 16)
        ProgressBar1.Margin = New Padding(3, 4, 3, 4)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(446, 31)
        ProgressBar1.TabIndex = 31
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Segoe UI", 8F)
        Label1.Location = New Point(288, 44)
        Label1.Name = "Label1"
        Label1.Size = New Size(242, 13)
        Label1.TabIndex = 33
        Label1.Text = "El RichTextBox1 está detras de la ProgressBar1"
        Label1.Visible = False
        ' 
        ' Form_NCR
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = SystemColors.Control
        ClientSize = New Size(577, 63)
        ControlBox = False
        Controls.Add(Label1)
        Controls.Add(ProgressBar1)
        Controls.Add(lblPercentage)
        Controls.Add(RichTextBox1)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Margin = New Padding(3, 4, 3, 4)
        MaximizeBox = False
        MinimizeBox = False
        Name = "Form_NCR"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Network Cache Reset"
        TopMost = True
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents lblPercentage As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    Protected WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents Label1 As Label
End Class
