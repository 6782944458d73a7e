Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

''' <summary>
''' Asks whether to save a changed document before it closes, and shows it read-only. The .vbproj
''' gives this window two more names, MessageBoxDialog and SaveFileChanged.
''' </summary>
Public Class SaveChangesDialog
    ''' <summary>
    ''' "Yes", "No" or "Cancel"; Nothing when the window is closed from its title bar.
    ''' </summary>
    Public sel As String

    Public Sub SetFileInfo(ByVal name As String, ByVal box As RichTextBox)
        QuestionText.Text = "Do you want to save the changes to " & name & "?"
    End Sub

    ''' <summary>
    ''' Every caller writes the document as RTF to TVPre.rtf in the temp folder just before the
    ''' window is shown, and the preview is read from that copy.
    ''' </summary>
    Private Sub SaveChangesDialog_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        Using Stream As FileStream = File.OpenRead(My.Computer.FileSystem.SpecialDirectories.Temp & "\TVPre.rtf")
            Dim PreviewRange As New TextRange(Preview.Document.ContentStart, Preview.Document.ContentEnd)
            PreviewRange.Load(Stream, DataFormats.Rtf)
        End Using
    End Sub

    Private Sub Answer_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles YesButton.Click, NoButton.Click, CancelButton.Click
        sel = CType(sender, Button).Tag
        Close()
    End Sub
End Class
