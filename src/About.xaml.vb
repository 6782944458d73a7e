Imports System.Windows

Public Class About
    Public Sub New()
        InitializeComponent()
        ' The main window is set as owner so that the CenterOwner start position used by the About
        ' button centres this dialog over it.
        Owner = Application.Current.MainWindow
        ProductText.Text = My.Application.Info.ProductName
        VersionText.Text = "Version " & My.Application.Info.Version.ToString()
        CopyrightText.Text = My.Application.Info.Copyright
        DescriptionText.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles OKButton.Click
        Close()
    End Sub
End Class
