<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPresentation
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
        components = New ComponentModel.Container
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FormPresentation))
        Label1 = New Label
        Timer1 = New Timer(components)
        Label2 = New Label
        Label3 = New Label
        lblLicenseName = New Label
        Label4 = New Label
        SuspendLayout()
        ' 
        ' Label1
        ' 
        resources.ApplyResources(Label1, "Label1")
        Label1.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(204))
        Label1.Name = "Label1"
        ' 
        ' Timer1
        ' 
        Timer1.Interval = 1500
        ' 
        ' Label2
        ' 
        resources.ApplyResources(Label2, "Label2")
        Label2.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(204))
        Label2.Name = "Label2"
        ' 
        ' Label3
        ' 
        resources.ApplyResources(Label3, "Label3")
        Label3.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(204))
        Label3.Name = "Label3"
        ' 
        ' lblLicenseName
        ' 
        resources.ApplyResources(lblLicenseName, "lblLicenseName")
        lblLicenseName.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(204))
        lblLicenseName.ForeColor = Color.Red
        lblLicenseName.Name = "lblLicenseName"
        ' 
        ' Label4
        ' 
        resources.ApplyResources(Label4, "Label4")
        Label4.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(204))
        Label4.Name = "Label4"
        ' 
        ' FormPresentation
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(Label4)
        Controls.Add(lblLicenseName)
        Controls.Add(Label3)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Cursor = Cursors.AppStarting
        DoubleBuffered = True
        FormBorderStyle = FormBorderStyle.None
        Name = "FormPresentation"
        ShowInTaskbar = False
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblLicenseName As Label
    Friend WithEvents Label4 As Label
End Class
