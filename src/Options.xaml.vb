Imports System.Windows
Imports SpeechLib

''' <summary>
''' Shows the settings that only this window sets, and writes them on OK. The main window applies
''' them once the window has closed.
''' </summary>
Public Class Options
    Public Sub New()
        InitializeComponent()
        EnableGlassCheckBox.IsChecked = My.Settings.Options_IsGlassOn
        SpellCheckCheckBox.IsChecked = My.Settings.Options_SpellCheck
        ThemeComboBox.SelectedIndex = My.Settings.Options_Theme
        StartupComboBox.SelectedIndex = My.Settings.Options_StartupMode
        ' Options_TTSV is an index into the installed voices, listed here by name.
        For Each Voice As SpObjectToken In New SpVoice().GetVoices(String.Empty, String.Empty)
            VoiceComboBox.Items.Add(Voice.GetDescription())
        Next
        VoiceComboBox.SelectedIndex = My.Settings.Options_TTSV
        TabSizeComboBox.SelectedIndex = My.Settings.Options_Tabs_SizeMode
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles OKButton.Click
        My.Settings.Options_IsGlassOn = EnableGlassCheckBox.IsChecked
        My.Settings.Options_SpellCheck = SpellCheckCheckBox.IsChecked
        My.Settings.Options_Theme = ThemeComboBox.SelectedIndex
        My.Settings.Options_StartupMode = StartupComboBox.SelectedIndex
        My.Settings.Options_TTSV = VoiceComboBox.SelectedIndex
        My.Settings.Options_Tabs_SizeMode = TabSizeComboBox.SelectedIndex
        Close()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles CancelButton.Click
        Close()
    End Sub
End Class
