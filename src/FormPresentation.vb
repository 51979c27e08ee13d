' Splash form that, on load, fixes its size, reads the OS version, picks and applies the UI
' language, and shows either a licence name or "Free Home Edition" based on three decoded registry
' values. It then starts a timer that closes the form on its second tick. When the form closes, it
' opens FormBackground as a modal dialog, but only if the OS check passed. OSDetected,
' varLanguageOS, varLanguageUser and varLanguageNumber are not declared here; they are set in Load
' and read again in the Closed handler.
Imports System.Globalization
Imports System.Text.RegularExpressions

Public Class FormPresentation
    ''' <summary>
    ''' Holds whether the timer has already ticked once, so the form closes on the second tick
    ''' rather than the first.
    ''' </summary>
    Private varWaitPresentation As Boolean = False

    Private Sub ChangeLanguage(ByVal varLanguage As String)
        ' Only the form's direct controls are visited; controls nested inside containers are not
        ' localized by this loop.
        For Each ctl As Control In Me.Controls
            Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(FormPresentation))
            ' Resources are looked up by each control's name in the given culture, so a control
            ' renamed in the designer loses its translation.
            resources.ApplyResources(ctl, ctl.Name, New CultureInfo(varLanguage))
        Next
    End Sub

    Private Sub FormPresentation_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Turning scaling off and setting the minimum and maximum sizes equal to the size keeps
        ' the form at exactly 750 by 375.
        Me.AutoScaleMode = AutoScaleMode.None
        Me.Size = New Size(750, 375)
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size

        LanguagesToArray()

        ' The regex keeps only digits, dots and underscores, so "Microsoft Windows 10.0.19045"
        ' becomes "10.0.19045" before it is shortened and read by Val; any value below 10 falls
        ' into the unsupported branch.
        OSDetected = Val(LeftString(Regex.Replace(System.Runtime.InteropServices.RuntimeInformation.OSDescription, "[^0-9.0-9_]+", ""), 3))
        If Val(OSDetected) >= 10.0 Then
            varLanguageOS = System.Threading.Thread.CurrentThread.CurrentCulture.Name
            ' A "Default" language setting is replaced once from the culture's two-letter prefix
            ' and then saved, so later runs skip this mapping.
            If My.Settings.Language = "Default" Then
                Select Case LeftString(varLanguageOS, 2)
                    Case "es"
                        My.Settings.Language = "es-419"
                    Case "it"
                        My.Settings.Language = "it-IT"
                    Case "pt"
                        My.Settings.Language = "pt-BR"
                    Case "fr"
                        My.Settings.Language = "fr-FR"
                    Case "de"
                        My.Settings.Language = "de-DE"
                    Case Else
                        My.Settings.Language = "en-US"
                End Select
                My.Settings.Save()
                My.Settings.Reload()
            End If

            ' The prefix picks both the culture name and an index, with English as index 0; for
            ' example, a setting of "pt-PT" yields "pt-BR" and index 3.
            Select Case LeftString(My.Settings.Language, 2)
                Case "es"
                    varLanguageUser = LeftString(My.Settings.Language, 2) + "-419"
                    varLanguageNumber = 1
                Case "it"
                    varLanguageUser = LeftString(My.Settings.Language, 2) + "-IT"
                    varLanguageNumber = 2
                Case "pt"
                    varLanguageUser = LeftString(My.Settings.Language, 2) + "-BR"
                    varLanguageNumber = 3
                Case "fr"
                    varLanguageUser = LeftString(My.Settings.Language, 2) + "-FR"
                    varLanguageNumber = 4
                Case "de"
                    varLanguageUser = LeftString(My.Settings.Language, 2) + "-DE"
                    varLanguageNumber = 5
                Case Else
                    varLanguageUser = "en-US"
                    varLanguageNumber = 0
            End Select
        Else
            MsgBox("OS not Supported detected..." + vbNewLine + vbNewLine +
                            "Only Windows 10, Window 11 and later are supported", vbCritical, "Warning!")
            ' Closing here still fires the Closed handler, which checks OSDetected again and so
            ' does not open FormBackground.
            Me.Close()
            Exit Sub
        End If

        'Show in the screen with more space
        Me.MaximizedBounds = System.Windows.Forms.Screen.AllScreens(0).WorkingArea

        Me.CenterToScreen()

        ChangeLanguage(varLanguageUser)

        Dim w As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim h As Integer = Screen.PrimaryScreen.Bounds.Height
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.Manual
        ' Integer division with / produces a Double that VB rounds back to Integer; on a
        ' 1920-pixel-wide screen the left edge is 960 - 375 = 585.
        Me.SetBounds((w / 2) - (Me.Width / 2), (h / 2) - (Me.Height / 2), Me.Width, Me.Height)

        'Recuperando la Llave de Registro
        Dim varKeyRegEx, varKeyRegEx1, varKeyRegEx2 As String
        varKeyRegEx = Nothing
        varKeyRegEx1 = Nothing
        varKeyRegEx2 = Nothing

        Dim regists As Object
        regists = Nothing
        Dim regdirreg As Microsoft.Win32.RegistryKey
        regdirreg = Nothing
        regdirreg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        regdirreg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\GenericApp", True)
        ' If the key is missing, both values stay Nothing and the form falls through to the free
        ' edition.
        If Not regdirreg Is Nothing Then
            regists = regdirreg.GetValue("Val1")
            If regists IsNot Nothing Then
                ' The stored value is treated as bytes and read as Latin-1 text. It is decoded
                ' with varChangeY, the motherboard id is removed from the result, and that is
                ' decoded again with varChangeX.
                varKeyRegEx = DecRegKey(DecRegKey(System.Text.Encoding.Latin1.GetString(regists), varChangeY()).Replace(varMotherboardId, ""), varChangeX())
            End If
            regists = regdirreg.GetValue("Val2")
            If regists IsNot Nothing Then
                varKeyRegEx1 = DecRegKey(DecRegKey(System.Text.Encoding.Latin1.GetString(regists), varChangeY()).Replace(varMotherboardId, ""), varChangeX())
            End If
            regdirreg.Close()
        End If
        regists = Nothing

        Dim regdirreg2 As Microsoft.Win32.RegistryKey
        regdirreg2 = Nothing
        regdirreg2 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node", True)
        regdirreg2 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\RegApp", True)
        If Not regdirreg2 Is Nothing Then
            regists = regdirreg2.GetValue("ValX")
            If regists IsNot Nothing Then
                varKeyRegEx2 = DecRegKey(DecRegKey(System.Text.Encoding.Latin1.GetString(regists), varChangeY()).Replace(varMotherboardId, ""), varChangeX())
            End If
            regdirreg2.Close()
        End If
        regists = Nothing
        'Termina

        If varKeyRegEx IsNot Nothing And varKeyRegEx1 IsNot Nothing And varKeyRegEx2 IsNot Nothing Then
            If TestKey(varKeyRegEx, varKeyRegEx1, varKeyRegEx2) = True Then
                ' On a successful check, the first decoded value is shown as the licence name in
                ' green.
                lblLicenseName.Text = varKeyRegEx
                lblLicenseName.ForeColor = Color.DarkGreen
                varKeyRegEx2 = Nothing
                varKeyRegEx1 = Nothing
            Else
                lblLicenseName.ForeColor = Color.Red
                lblLicenseName.Text = "Free Home Edition"
                varKeyRegEx2 = Nothing
                varKeyRegEx1 = Nothing
            End If
        Else
            lblLicenseName.ForeColor = Color.Red
            lblLicenseName.Text = "Free Home Edition"
            varKeyRegEx2 = Nothing
            varKeyRegEx1 = Nothing
        End If

        Label4.Text = String.Format("Versión {0}", My.Application.Info.Version.ToString)
        ' The splash time is about two timer intervals, because of the two-tick toggle in
        ' Timer1_Tick.
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If varWaitPresentation = False Then
            varWaitPresentation = True
        Else
            If varWaitPresentation = True Then
                varWaitPresentation = False
                Timer1.Enabled = False
                Me.Close()
            End If
        End If
    End Sub

    Private Sub FormPresentation_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        'Se cargo Formulario Main
        If Val(OSDetected) >= 10.0 Then
            ' The Visible check prevents opening FormBackground a second time if it is already
            ' showing.
            If FormBackground.Visible = False Then
                FormBackground.ShowDialog()
            End If
        End If
    End Sub
End Class
