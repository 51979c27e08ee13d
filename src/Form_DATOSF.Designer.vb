<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_DATOSF
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
        Label1 = New Label()
        ProgressBar1 = New ProgressBar()
        lblPercentage = New Label()
        RichTextBox1 = New RichTextBox()
        ListBox1 = New ListBox()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Segoe UI", 8F)
        Label1.Location = New Point(288, 44)
        Label1.Name = "Label1"
        Label1.Size = New Size(242, 13)
        Label1.TabIndex = 37
        Label1.Text = "El RichTextBox1 está detras de la ProgressBar1"
        Label1.Visible = False
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Location = New Point(101, 16)
        ProgressBar1.Margin = New Padding(3, 4, 3, 4)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(446, 31)
        ProgressBar1.TabIndex = 36
        ' 
        ' lblPercentage
        ' 
        lblPercentage.BackColor = Color.Transparent
        lblPercentage.Font = New Font("Verdana", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblPercentage.Location = New Point(15, 16)
        lblPercentage.Margin = New Padding(5, 0, 5, 0)
        lblPercentage.Name = "lblPercentage"
        lblPercentage.Size = New Size(78, 25)
        lblPercentage.TabIndex = 35
        lblPercentage.Text = "%"
        lblPercentage.TextAlign = ContentAlignment.MiddleCenter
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
        RichTextBox1.TabIndex = 34
        RichTextBox1.Text = ""
        RichTextBox1.Visible = False
        ' 
        ' ListBox1
        ' 
        ListBox1.FormattingEnabled = True
        ListBox1.Location = New Point(101, 0)
        ListBox1.Margin = New Padding(3, 4, 3, 4)
        ListBox1.Name = "ListBox1"
        ListBox1.Size = New Size(150, 24)
        ListBox1.TabIndex = 38
        ListBox1.Visible = False
        ' 
        ' Form_DATOSF
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(577, 63)
        ControlBox = False
        Controls.Add(ListBox1)
        Controls.Add(Label1)
        Controls.Add(ProgressBar1)
        Controls.Add(lblPercentage)
        Controls.Add(RichTextBox1)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Margin = New Padding(3, 4, 3, 4)
        MaximizeBox = False
        MinimizeBox = False
        Name = "Form_DATOSF"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Delete all Temp OS Files"
        TopMost = True
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents lblPercentage As Label
    Protected WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents ListBox1 As ListBox
End Class
