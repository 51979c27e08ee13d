''' <summary>
''' The splash screen, as the program's start shows it: the licence label, the version, the
''' language and the hand-on to the main window.
''' </summary>
Public Class SplashTests
    ''' <summary>
    ''' Deleting with False raises no error when a key is absent, so this also works on a machine
    ''' that never held licence values.
    ''' </summary>
    Private Shared Sub RemoveLicenceValues()
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\GenericApp", False)
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\WOW6432Node\RegApp", False)
    End Sub

    ''' <summary>
    ''' Controls belong to the window thread, so both properties are read there through Invoke and
    ''' returned as one tuple that Assert.Equal compares whole.
    ''' </summary>
    Private Shared Function LicenceLabel(program As Driver) As (Text As String, Color As Color)
        Dim splash As FormPresentation = program.OpenForm(Of FormPresentation)()
        Return splash.Invoke(Function() (splash.lblLicenseName.Text, splash.lblLicenseName.ForeColor))
    End Function

    <Fact>
    Public Sub StartShowsFreeHomeEditionAndHandsOnToTheMainWindow()
        RemoveLicenceValues()
        Using program As New Driver()
            Assert.Equal(("Free Home Edition", Color.Red), LicenceLabel(program))
            Dim splash As FormPresentation = program.Splash
            Dim version As String = GetType(FormPresentation).Assembly.GetName().Version.ToString()
            Assert.EndsWith(version, splash.Invoke(Function() splash.Label4.Text))
            ' Controls.OfType counts only the form's direct children: nine boxes, the nine tasks
            ' that Start can run.
            Assert.Equal(9, program.OnUi(Function(m) m.Controls.OfType(Of CheckBox)().Count()))
            Assert.Equal(program.OnUi(Function(m) varMulti(50, varLanguageNumber)), program.OnUi(Function(m) m.ButtonStart.Text))
        End Using
    End Sub

    <Fact>
    Public Sub MadeUpLicenceValuesAreRefused()
        Dim made As Byte() = Text.Encoding.Latin1.GetBytes("made-up licence value")
        Try
            Using key = Registry.CurrentUser.CreateSubKey("SOFTWARE\GenericApp")
                key.SetValue("Val1", Text.Encoding.Latin1.GetBytes("Some Name"), RegistryValueKind.Binary)
                key.SetValue("Val2", made, RegistryValueKind.Binary)
            End Using
            Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\WOW6432Node\RegApp")
                key.SetValue("ValX", made, RegistryValueKind.Binary)
            End Using
            Using program As New Driver()
                Assert.Equal(("Free Home Edition", Color.Red), LicenceLabel(program))
                ' Main waits up to 30 seconds for the main window and throws otherwise, so refused
                ' values must still let the program go on.
                program.Main()
            End Using
        Finally
            RemoveLicenceValues()
        End Try
    End Sub

    <Fact>
    Public Sub DefaultLanguageIsMappedSavedAndKept()
        Dim settings = Pro_Tech_for_windows.My.MySettings.Default
        ' With Default the program takes the language from the thread culture, which the Driver
        ' sets: fr-FR yields the French caption and is saved.
        settings.Language = "Default"
        settings.Save()
        Using program As New Driver("fr-FR")
            Assert.Equal("Démarrer", program.OnUi(Function(m) m.ButtonStart.Text))
        End Using
        settings.Reload()
        Assert.Equal("fr-FR", settings.Language)

        ' The saved fr-FR now wins over the de-DE culture, so the caption stays French and the
        ' setting unchanged.
        Using program As New Driver("de-DE")
            Assert.Equal("Démarrer", program.OnUi(Function(m) m.ButtonStart.Text))
        End Using
        settings.Reload()
        Assert.Equal("fr-FR", settings.Language)

        settings.Language = "Default"
        settings.Save()
        ' ja-JP falls back to the English caption, and en-US is what gets saved.
        Using program As New Driver("ja-JP")
            Assert.Equal("Start", program.OnUi(Function(m) m.ButtonStart.Text))
        End Using
        settings.Reload()
        Assert.Equal("en-US", settings.Language)
    End Sub
End Class
