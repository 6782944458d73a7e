Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports Odyssey.Controls

Partial Public Class MainWindow
    Inherits Odyssey.Controls.RibbonWindow

    Private jumpList As JumpList
    Public WithEvents vox As New SpeechLib.SpVoice
    Public RateOfSpeech As Integer = 5

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "File/Project"
    Public Sub NewDocument(ByVal title As String)
        ' With an empty TabCell there is no current tab to deselect, so the first document skips
        ' this step.
        If TabCell.Items.Count > 0 Then
            SelectedDocument.IsSelected = False
        End If
        Dim newdoc As New FileBox(title)

        TabCell.Items.Add(newdoc)
        ResizeTabs(TabCell)
        ' SetFileType and Focus below go through SelectedDocument rather than newdoc, so they
        ' expect it to refer to the tab selected here.
        newdoc.IsSelected = True ' Select new tab item
        SelectedDocument.SetFileType("Rich Text Document") ' Set the default file format
        SelectedDocument.TBox.Focus() ' Set focus for tool
    End Sub

    ''' <summary>
    ''' Fills file's editor from disk. Only the ".rtf" extension is read as RTF; every other
    ''' extension is read as plain text. The comparison ignores case, so "NOTES.RTF" loads as RTF.
    ''' </summary>
    Public Sub LoadDocument(ByVal file As FileBox, ByVal filename As String)
        file.DocumentName = filename
        Dim inf As New System.IO.FileInfo(filename)
        ' Only the file name is shown as the title, for example "docs\a.rtf" gives "a.rtf".
        SelectedDocument.SetDocumentTitle(inf.Name) ' Set the document title
        Dim stream As FileStream = System.IO.File.OpenRead(inf.FullName)
        Try
            ' The range spans the entire document, so Load replaces everything already in the editor
            ' instead of appending.
            Dim textr As New System.Windows.Documents.TextRange(file.TBox.Document.ContentStart, file.TBox.Document.ContentEnd)
            If inf.Extension.ToLowerInvariant() = ".rtf" Then ' Open file
                textr.Load(stream, System.Windows.DataFormats.Rtf) ' Load as rtf
                file.SetFileType("Rich Text Document") ' Set format
            Else
                textr.Load(stream, System.Windows.DataFormats.Text) ' Load as text
            End If
        Finally
            ' Closed only after Load returns, since Load reads from the open stream, and also when
            ' Load throws, so the file is not left locked.
            stream.Close() ' Close stream
        End Try
        ' The format is set after the stream is closed; ".rtf" was already labelled above and is
        ' skipped here, and any other extension is stored as it stands, for example ".log".
        If inf.Extension.ToLowerInvariant() = ".txt" Then
            file.SetFileType("Plan Text Document") ' Set format
        ElseIf Not inf.Extension.ToLowerInvariant() = ".rtf" Then
            file.SetFileType(inf.Extension) ' Set format
        End If
        ' Cleared after loading, so freshly opened content starts out as unchanged.
        file.FileChanged = False ' Reset filechanged
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Writes the whole editor content to filename. The title and path are updated before the file
    ''' is opened, and only ".rtf" keeps formatting, so "a.md" is written as plain text with format
    ''' ".md".
    ''' </summary>
    Public Sub SaveDocument(ByVal filen As FileBox, ByVal filename As String)
        Dim inf As New System.IO.FileInfo(filename)
        filen.SetDocumentTitle(inf.Name) ' Set the document title
        filen.DocumentName = filename ' Set file path
        ' FileMode.Create truncates an existing file, so a shorter document leaves no old bytes
        ' behind, and a missing file is created.
        Dim Stream As FileStream = File.Open(filename, FileMode.Create)
        Dim textr As New System.Windows.Documents.TextRange(filen.TBox.Document.ContentStart, filen.TBox.Document.ContentEnd)
        If inf.Extension.ToLowerInvariant() = ".rtf" Then
            textr.Save(Stream, System.Windows.DataFormats.Rtf)
            filen.FileFormat = "Rich Text Document" ' Set format
        ElseIf inf.Extension.ToLowerInvariant() = ".txt" Then
            textr.Save(Stream, System.Windows.DataFormats.Text)
            filen.FileFormat = "Plan Text Document" ' Set format
        Else
            textr.Save(Stream, System.Windows.DataFormats.Text)
            ' The raw extension, for example ".md", becomes the format label for any type other
            ' than ".rtf" and ".txt".
            filen.FileFormat = inf.Extension ' Set format
        End If
        Stream.Close()
        filen.FileChanged = False ' Reset filechanged
        ' Both Save controls stay off while the document matches what was just written.
        SaveMenuItem.IsEnabled = False ' Disable the Save
        SaveButton.IsEnabled = False ' Disable the Save Button
    End Sub

    Private Sub CloseDocument(ByVal file As FileBox)
        TabCell.Items.Remove(file)
        ResizeTabs(TabCell)
    End Sub

    ''' <summary>
    ''' Adds to dialog.Filters in place and returns that same collection, so calling this twice on
    ''' one dialog lists every filter twice.
    ''' </summary>
    Public Function GetOpenDialogFilters(ByVal dialog As CommonOpenFileDialog) As CommonFileDialogFilterCollection
        Dim DefinedFilters As CommonFileDialogFilterCollection
        DefinedFilters = dialog.Filters
        ' Patterns in one filter are separated by semicolons; this entry is listed first so both
        ' supported types show together.
        DefinedFilters.Add(New CommonFileDialogFilter("Supported Documents", "*.rtf;*.txt"))
        DefinedFilters.Add(New CommonFileDialogFilter("Rich Text Documents", "*.rtf"))
        DefinedFilters.Add(New CommonFileDialogFilter("Plan Text Documents", "*.txt"))
        ' "*.*" keeps files with any other extension reachable; they are loaded as plain text.
        DefinedFilters.Add(New CommonFileDialogFilter("All Files", "*.*"))

        Return DefinedFilters
    End Function

    ''' <summary>
    ''' Unlike the open dialog, there is no combined entry here, so each choice names a single type.
    ''' </summary>
    Public Function GetSaveDialogFilters(ByVal dialog As CommonSaveFileDialog) As CommonFileDialogFilterCollection
        Dim DefinedFilters As CommonFileDialogFilterCollection
        DefinedFilters = dialog.Filters
        DefinedFilters.Add(New CommonFileDialogFilter("Rich Text Documents", "*.rtf"))
        DefinedFilters.Add(New CommonFileDialogFilter("Plan Text Documents", "*.txt"))
        DefinedFilters.Add(New CommonFileDialogFilter("All Files", "*.*"))

        Return DefinedFilters
    End Function
#End Region

    Private Sub ResizeTabs(ByVal Tab As System.Windows.Controls.TabControl)
        ' Mode 0 leaves the tab sizes untouched.
        If My.Settings.Options_Tabs_SizeMode = 0 Then
            Return
        End If
        ' Mode 1 shares TabCell's width, less the margins of its header row, equally among the
        ' tabs; mode 2 gives every tab one fixed width.
        For Each Item As FileBox In Tab.Items
            If My.Settings.Options_Tabs_SizeMode = 1 Then
                Item.Width = Math.Max(0, (Tab.ActualWidth - 8) / Tab.Items.Count)
            Else
                Item.Width = 150
            End If
        Next
    End Sub
End Class
