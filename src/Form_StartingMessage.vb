''' <summary>
''' A fixed-size splash message that applies the user's language resources, centres its label and
''' itself on the primary screen, blocks Alt+F4, then flashes the label via a timer until closed.
''' </summary>
Public Class Form_StartingMessage
    Private Sub ChangeLanguage(ByVal varLanguage As String)
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(Form_StartingMessage))
        For Each ctl As Control In Me.Controls
            ' Only top-level controls are visited, so resources for controls nested in containers
            ' are not reapplied.
            resources.ApplyResources(ctl, ctl.Name, New System.Globalization.CultureInfo(varLanguage))
        Next
    End Sub

    Private Sub Form_StartingMessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Autoscaling is off so the 364×106 size is not rescaled, and equal limits stop resizing.
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Size = New Size(364, 106)
        MaximumSize = Size
        MinimumSize = Size
        ' The label's resources are applied first, so they do not undo its centring below.
        ChangeLanguage(PublicVariables.varLanguageUser)
        Label1.AutoSize = False
        Label1.TextAlign = ContentAlignment.MiddleCenter
        Label1.Anchor = AnchorStyles.None
        Label1.Location = New Point((Me.ClientSize.Width - Label1.Width) \ 2, (Me.ClientSize.Height - Label1.Height) \ 2)
        MainInterface.DisableAltF4(Me)

        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        WindowState = FormWindowState.Normal
        StartPosition = FormStartPosition.Manual
        ' For example, a 1920-wide screen and 364-wide form give left 960 − 182 = 778.
        SetBounds(CInt((screenWidth / 2) - (Width / 2)), CInt((screenHeight / 2) - (Height / 2)), Width, Height)

        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' A label starting in any colour other than black becomes black on the first tick.
        If Label1.ForeColor = Color.Black Then
            Label1.ForeColor = Color.Red
        Else
            Label1.ForeColor = Color.Black
        End If
    End Sub

    Private Sub Form_StartingMessage_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Timer1.Enabled = False
    End Sub

End Class
