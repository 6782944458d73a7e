' Runs the File and Edit commands of a tabbed rich text editor window, always acting on the tab
' held in SelectedDocument. Open, save and close branch on the OS: on Vista or Windows 7 they use
' the API Code Pack common dialogs, with filters from GetOpenDialogFilters or
' GetSaveDialogFilters; otherwise they use the WPF Win32 dialogs with a fixed filter string. File
' work goes through NewDocument, LoadDocument, SaveDocument and CloseDocument. Exports write the
' document's text either as an RTF copy zipped by a bundled 7z.exe or as speech rendered to a WAV
' file through SAPI. Each edit command hands the action to the selected tab's text box.
Imports MS.WindowsAPICodePack
Imports MS.WindowsAPICodePack.Internal
Imports SpeechLib
Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Automation.Provider
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports Microsoft.Win32
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports Odyssey.Controls
Imports Odyssey.HelperClasses
Imports Microsoft.WindowsAPICodePack.Dialogs

Partial Public Class MainWindow
    Inherits RibbonWindow

    ''' <summary>
    ''' Every handler here reads or changes this tab. The open path calls NewDocument and then
    ''' passes SelectedDocument to LoadDocument, so it relies on NewDocument making the new tab the
    ''' selected one.
    ''' </summary>
    Private SelectedDocument As FileBox

#Region "File Menu"


    ''' <summary>
    ''' Opens one or more files, giving each its own tab, and shows a LoadFileDialog while they
    ''' load. On Windows 7 it also shows progress on the taskbar button.
    ''' </summary>
    Private Sub OpenMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles OpenMenuItem.Click, OpenButton.Click
        If CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then
            Dim ofd As New CommonOpenFileDialog
            ofd.Multiselect = True
            GetOpenDialogFilters(ofd)
            ofd.DefaultExtension = ".rtf"
            If ofd.ShowDialog() = CommonFileDialogResult.OK Then
                Dim LFD As New LoadFileDialog
                ' The main window is disabled while the loading window is up and enabled again at
                ' the end, so the user cannot act on half-loaded tabs. This happens only on this
                ' branch; the fallback branch leaves the window enabled.
                Me.IsEnabled = False
                LFD.Show()
                If CoreHelpers.RunningOnWin7 Then
                    TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Normal)
                    ' The progress maximum is the number of chosen files. With 3 files the bar
                    ' starts at 0/3 and steps to 1/3, 2/3 and 3/3 as each file finishes.
                    TaskbarManager.Instance.SetProgressValue(0, ofd.FileNames.Count)
                End If
                Dim i As Integer = 0
                For Each file In ofd.FileNames
                    Dim nfi As New FileInfo(file)
                    ' The new tab is named with the short file name, for example "notes.rtf",
                    ' while LoadDocument gets the full path.
                    NewDocument(nfi.Name)
                    LoadDocument(SelectedDocument, nfi.FullName)
                    ' Cleared after loading, so a freshly opened tab counts as unmodified and
                    ' closing it raises no save prompt.
                    SelectedDocument.FileChanged = False
                    ' A name is added to the recent files setting only if it is not already there
                    ' and the list holds fewer than 13 entries. Once 13 are stored, newly opened
                    ' files are not added. The fallback branch has no such cap.
                    If My.Settings.Options_RecentFiles.Contains(SelectedDocument.DocumentName) = False And My.Settings.Options_RecentFiles.Count < 13 Then
                        My.Settings.Options_RecentFiles.Add(SelectedDocument.DocumentName)
                    End If
                    If CoreHelpers.RunningOnWin7 Then
                        i += 1
                        TaskbarManager.Instance.SetProgressValue(i, ofd.FileNames.Count)
                    End If
                Next
                If CoreHelpers.RunningOnWin7 Then
                    TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.NoProgress)
                End If
                Me.IsEnabled = True
                ' The loading window is dismissed only after every chosen file has been loaded.
                LFD.CanClose = True
                LFD.Close()
            End If
        Else
            ' Used on older systems. This branch shows no taskbar progress and does not disable
            ' the main window.
            Dim dlg As New OpenFileDialog
            dlg.Multiselect = True
            dlg.Filter = "Supported Documents(.rtf,.txt)|*.rtf;*.txt|Rich Text Documents(.rtf)|*.rtf|Plan Text Documents(.txt)|*.txt|All Files(.)|*.*"
            Dim dr As Nullable(Of Boolean)
            dr = dlg.ShowDialog()
            ' ShowDialog returns a nullable Boolean. A Nothing or False result fails this test, so
            ' cancelling opens nothing.
            If dr = True Then
                Dim LFD As New LoadFileDialog
                LFD.Show()
                For Each file In dlg.FileNames
                    Dim nfi As New FileInfo(file)
                    NewDocument(nfi.Name)
                    LoadDocument(SelectedDocument, nfi.FullName)
                    SelectedDocument.FileChanged = False
                    If My.Settings.Options_RecentFiles.Contains(SelectedDocument.DocumentName) = False Then
                        My.Settings.Options_RecentFiles.Add(SelectedDocument.DocumentName)
                    End If
                Next
                LFD.CanClose = True
                LFD.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the selected tab, asking first if it has unsaved changes. Answering "Yes" saves
    ''' before closing, "No" closes without saving, and any other answer leaves the tab open.
    ''' </summary>
    Private Sub CloseMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles CloseMenuItem.Click
        If SelectedDocument.FileChanged = True Then
            Dim sb As New SaveChangesDialog
            sb.SetFileInfo(SelectedDocument.DocName, SelectedDocument.TBox)
            ' Before the prompt appears, the current content is written as RTF to TVPre.rtf in the
            ' user's temp folder. FileMode.Create replaces any snapshot left by an earlier prompt.
            Dim bfs As FileStream = File.Open(My.Computer.FileSystem.SpecialDirectories.Temp & "\TVPre.rtf", FileMode.Create)
            Dim tw As New TextRange(SelectedDocument.TBox.Document.ContentStart, SelectedDocument.TBox.Document.ContentEnd)
            tw.Save(bfs, DataFormats.Rtf)
            bfs.Close()
            sb.ShowDialog()
            If sb.sel = "Yes" Then
                ' The test is whether the file still exists, not whether a name is set. A document
                ' whose file has since been deleted therefore goes through the save dialog
                ' instead.
                If My.Computer.FileSystem.FileExists(SelectedDocument.DocumentName) Then
                    SaveDocument(SelectedDocument, SelectedDocument.DocumentName)
                    CloseDocument(SelectedDocument)
                Else
                    If CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then
                        Dim sfd As New CommonSaveFileDialog
                        GetSaveDialogFilters(sfd)
                        ' If this save dialog is cancelled, nothing is saved and the tab stays
                        ' open.
                        If sfd.ShowDialog() = CommonFileDialogResult.OK Then
                            SaveDocument(SelectedDocument, sfd.FileName)
                            CloseDocument(SelectedDocument)
                        End If
                    Else
                        Dim sfd As New Microsoft.Win32.SaveFileDialog
                        sfd.Filter = "Supported Documents(.rtf, .txt)|*.rtf;*.txt|Rich Text Documents(.rtf)|*.rtf|Plan Text Documents(.txt)|*.txt|All Files(.)|*.*"
                        Dim isd As Boolean? = sfd.ShowDialog()
                        If isd Then
                            SaveDocument(SelectedDocument, sfd.FileName)
                            CloseDocument(SelectedDocument)
                        End If
                    End If
                End If
            ElseIf sb.sel = "No" Then
                CloseDocument(SelectedDocument)
            End If
        Else
            CloseDocument(SelectedDocument)
        End If
    End Sub

    ''' <summary>
    ''' Closes the selected tab over and over until TabCell has no items, prompting for each tab
    ''' with unsaved changes. The loop only ends when the count reaches zero, so it relies on
    ''' CloseDocument removing the tab and selecting another.
    ''' </summary>
    Private Sub CloseAllMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles CloseAllMenuItem.Click
        Do While TabCell.Items.Count > 0
            If SelectedDocument.FileChanged = True Then
                Dim sb As New SaveChangesDialog
                sb.SetFileInfo(SelectedDocument.DocName, SelectedDocument.TBox)
                ' Same RTF snapshot to TVPre.rtf as in a single close, taken before each prompt.
                Dim bfs As FileStream = File.Open(My.Computer.FileSystem.SpecialDirectories.Temp & "\TVPre.rtf", FileMode.Create)
                Dim tw As New TextRange(SelectedDocument.TBox.Document.ContentStart, SelectedDocument.TBox.Document.ContentEnd)
                tw.Save(bfs, DataFormats.Rtf)
                bfs.Close()
                sb.ShowDialog()
                If sb.sel = "Yes" Then
                    If My.Computer.FileSystem.FileExists(SelectedDocument.DocumentName) Then
                        SaveDocument(SelectedDocument, SelectedDocument.DocumentName)
                        CloseDocument(SelectedDocument)
                    ElseIf CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then
                        Dim sfd As New CommonSaveFileDialog
                        GetSaveDialogFilters(sfd)
                        If sfd.ShowDialog() = CommonFileDialogResult.OK Then
                            SaveDocument(SelectedDocument, sfd.FileName)
                            CloseDocument(SelectedDocument)
                        End If
                    Else
                        Dim sfd As New Microsoft.Win32.SaveFileDialog
                        sfd.Filter = "Supported Documents(.rtf, .txt)|*.rtf;*.txt|Rich Text Documents(.rtf)|*.rtf|Plan Text Documents(.txt)|*.txt|All Files(.)|*.*"
                        If sfd.ShowDialog() = True Then
                            SaveDocument(SelectedDocument, sfd.FileName)
                            CloseDocument(SelectedDocument)
                        End If
                    End If
                ElseIf sb.sel = "No" Then
                    CloseDocument(SelectedDocument)
                Else
                    ' Any answer other than "Yes" or "No" stops the whole operation and leaves the
                    ' remaining tabs open.
                    Return
                End If
            Else
                CloseDocument(SelectedDocument)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Saves the selected tab. A tab that has never been given a path goes through a save dialog
    ''' first.
    ''' </summary>
    Private Sub SaveMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles SaveMenuItem.Click, SaveButton.Click
        ' In Visual Basic, comparing a String to Nothing with = treats Nothing as an empty string.
        ' So both an unset name and "" take the save-as path here.
        If SelectedDocument.DocumentName = Nothing Then
            If CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then
                Dim sfd As New CommonSaveFileDialog()
                GetSaveDialogFilters(sfd)
                ' Appended when the typed name has no extension, so "report" is saved as
                ' "report.rtf".
                sfd.DefaultExtension = ".rtf"
                If sfd.ShowDialog() = CommonFileDialogResult.OK Then
                    SaveDocument(SelectedDocument, sfd.FileName)
                    ' The chosen path is stored and the changed flag cleared, so a later Save
                    ' writes straight to this path without asking.
                    SelectedDocument.DocumentName = sfd.FileName
                    SelectedDocument.FileChanged = False
                End If
            Else
                Dim sfd As New Microsoft.Win32.SaveFileDialog()
                sfd.Filter = "Supported Documents(.rtf, .txt)|*.rtf;*.txt|Rich Text Documents(.rtf)|*.rtf|Plan Text Documents(.txt)|*.txt|All Files(.)|*.*"
                Dim ifd As Boolean?
                ifd = sfd.ShowDialog()
                If ifd Then
                    SaveDocument(SelectedDocument, sfd.FileName)
                    SelectedDocument.DocumentName = sfd.FileName
                    SelectedDocument.FileChanged = False
                End If
            End If
        Else
            ' For a tab that already has a name, it saves only if that file still exists on disk.
            ' Otherwise nothing happens.
            If My.Computer.FileSystem.FileExists(SelectedDocument.DocumentName) Then
                SaveDocument(SelectedDocument, SelectedDocument.DocumentName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always asks for a path, even if the tab already has one. On success the tab takes the new
    ''' path and is marked unchanged.
    ''' </summary>
    Private Sub SaveAsMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles SaveAsMenuItem.Click
        If CoreHelpers.RunningOnWin7 Or CoreHelpers.RunningOnVista Then
            Dim sfd As New CommonSaveFileDialog()
            GetSaveDialogFilters(sfd)
            sfd.DefaultExtension = ".rtf"
            If sfd.ShowDialog() = CommonFileDialogResult.OK Then
                SaveDocument(SelectedDocument, sfd.FileName)
                SelectedDocument.DocumentName = sfd.FileName
                SelectedDocument.FileChanged = False
            End If
        Else
            Dim sfd As New Microsoft.Win32.SaveFileDialog()
            sfd.Filter = "Supported Documents(.rtf, .txt)|*.rtf;*.txt|Rich Text Documents(.rtf)|*.rtf|Plan Text Documents(.txt)|*.txt|All Files(.)|*.*"
            Dim ifd As Boolean?
            ifd = sfd.ShowDialog()
            If ifd Then
                SaveDocument(SelectedDocument, sfd.FileName)
                SelectedDocument.DocumentName = sfd.FileName
                SelectedDocument.FileChanged = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks every open tab. Each tab is written to its existing file, or the user is asked for a
    ''' path if that file is not there.
    ''' </summary>
    Private Sub SaveAllMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles SaveAllMenuItem.Click
        For Each sdocument As FileBox In TabCell.Items
            If My.Computer.FileSystem.FileExists(sdocument.DocumentName) Then
                SaveDocument(sdocument, sdocument.DocumentName)
            Else
                If CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then
                    Dim sfd As New CommonSaveFileDialog()
                    GetSaveDialogFilters(sfd)
                    If sfd.ShowDialog() = CommonFileDialogResult.OK Then
                        SaveDocument(sdocument, sfd.FileName)
                    End If
                Else
                    ' This fallback dialog has no filter set, so it offers no file types.
                    Dim sfd As New Microsoft.Win32.SaveFileDialog()
                    Dim ifd As Boolean?
                    ifd = sfd.ShowDialog()
                    If ifd Then
                        SaveDocument(sdocument, sfd.FileName)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Zips the selected document. The text is saved as RTF into Tools\temp beside the application,
    ''' 7z.exe is run to archive that folder, and the temporary copy is deleted afterwards.
    ''' </summary>
    Private Sub ExportArciveMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ExportArciveMenuItem.Click
        If CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then
            Dim sfd As New CommonSaveFileDialog
            Dim filter As CommonFileDialogFilterCollection = sfd.Filters
            Dim zfilter As New CommonFileDialogFilter("Zip Arcive", ".zip")
            filter.Add(zfilter)
            If sfd.ShowDialog() = CommonFileDialogResult.OK Then
                Dim path As String
                ' A tab with no DocName is stored in the archive as "New Document.rtf".
                If SelectedDocument.DocName = Nothing Then
                    path = "New Document.rtf"
                Else
                    path = SelectedDocument.DocName
                End If
                ' The temp folder is created on first use, because File.Open below cannot create
                ' missing directories.
                If My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\Tools\temp\") = False Then
                    My.Computer.FileSystem.CreateDirectory(My.Application.Info.DirectoryPath & "\Tools\temp\")
                End If
                Dim tbfi As New FileInfo(My.Application.Info.DirectoryPath & "\Tools\temp\" & path)
                ' The copy is named after the document inside the temp folder, so its file name is
                ' what appears inside the archive.
                Dim ts As FileStream = System.IO.File.Open(tbfi.FullName, FileMode.OpenOrCreate)
                Dim tb As New TextRange(SelectedDocument.TBox.Document.ContentStart, SelectedDocument.TBox.Document.ContentEnd)
                tb.Save(ts, DataFormats.Rtf)
                ts.Close()
                ' 7z.exe is expected in the Tools folder under the application directory.
                Dim zpsi As New ProcessStartInfo(My.Application.Info.DirectoryPath & "\Tools\7z.exe")
                zpsi.CreateNoWindow = True
                zpsi.WorkingDirectory = My.Application.Info.DirectoryPath
                ' Saving to C:\out\a.zip gives: a "C:\out\a.zip" .\Tools\temp\*. The quotes keep
                ' paths with spaces intact. 7z runs in the application folder, so the relative source
                ' path names the folder of the copy. Every file in that folder goes into the
                ' archive.
                zpsi.Arguments = "a """ & sfd.FileName & """ .\Tools\temp\*"
                zpsi.WindowStyle = ProcessWindowStyle.Hidden
                Dim zenc As Process = Process.Start(zpsi)
                ' The copy is deleted only after 7z exits, so the archiver never finds the file
                ' missing while it works.
                zenc.WaitForExit()
                My.Computer.FileSystem.DeleteFile(tbfi.FullName)
            End If
        Else
            ' Same steps as the branch above, using the Win32 save dialog with a zip-only filter.
            Dim sfd As New Microsoft.Win32.SaveFileDialog
            sfd.Filter = "Zip Arcive|*.zip"
            Dim bsfd As Boolean?
            bsfd = sfd.ShowDialog()
            If bsfd Then
                Dim path As String
                If SelectedDocument.DocName = Nothing Then
                    path = "New Document.rtf"
                Else
                    path = SelectedDocument.DocName
                End If
                If My.Computer.FileSystem.DirectoryExists(My.Application.Info.DirectoryPath & "\Tools\temp\") = False Then
                    My.Computer.FileSystem.CreateDirectory(My.Application.Info.DirectoryPath & "\Tools\temp\")
                End If
                Dim tbfi As New FileInfo(My.Application.Info.DirectoryPath & "\Tools\temp\" & path)
                Dim ts As FileStream = System.IO.File.Open(tbfi.FullName, FileMode.OpenOrCreate)
                Dim tb As New TextRange(SelectedDocument.TBox.Document.ContentStart, SelectedDocument.TBox.Document.ContentEnd)
                tb.Save(ts, DataFormats.Rtf)
                ts.Close()
                Dim zpsi As New ProcessStartInfo(My.Application.Info.DirectoryPath & "\Tools\7z.exe")
                zpsi.CreateNoWindow = True
                zpsi.WorkingDirectory = My.Application.Info.DirectoryPath
                zpsi.Arguments = "a """ & sfd.FileName & """ .\Tools\temp\*"
                zpsi.WindowStyle = ProcessWindowStyle.Hidden
                Dim zenc As Process = Process.Start(zpsi)
                zenc.WaitForExit()
                My.Computer.FileSystem.DeleteFile(tbfi.FullName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole document aloud into a WAV file with the SAPI voice chosen in settings, then
    ''' reports when it is done.
    ''' </summary>
    Private Sub ExportSoundMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ExportSoundMenuItem.Click
        If CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then
            Dim sfd As New CommonSaveFileDialog
            sfd.DefaultExtension = ".wav"
            Dim filter As CommonFileDialogFilterCollection = sfd.Filters
            Dim wavefilter As New CommonFileDialogFilter("Wave Sound", ".wav")
            filter.Add(wavefilter)
            If sfd.ShowDialog() = CommonFileDialogResult.OK Then
                Dim ffs As New SpFileStream()
                ' The audio format must be set before Open. The WAV is written as 22 kHz, 16-bit
                ' mono.
                ffs.Format.Type = SpeechAudioFormatType.SAFT22kHz16BitMono
                ' Creates or overwrites the chosen file for writing. False turns off SAPI event
                ' capture on the stream.
                ffs.Open(sfd.FileName, SpeechStreamFileMode.SSFMCreateForWrite, False)
                Dim TTS As New SpVoice()
                ' Options_TTSV is used as an index into all installed voices, which is what
                ' GetVoices returns when both filter strings are empty.
                TTS.Voice = vox.GetVoices("", "").Item(My.Settings.Options_TTSV)
                TTS.AudioOutputStream = ffs
                ' Selecting everything and reading Selection.Text gives the document's plain text.
                ' As a side effect, the whole document is left selected.
                SelectedDocument.TBox.SelectAll()
                ' Speaking is asynchronous. WaitUntilDone with -1 waits with no timeout, so the
                ' file stream is closed only after all the audio has been written.
                TTS.Speak(SelectedDocument.TBox.Selection.Text, SpeechVoiceSpeakFlags.SVSFlagsAsync)
                TTS.WaitUntilDone(-1)
                ffs.Close()
                ' Detached after closing, so the voice is not left pointing at a closed stream.
                TTS.AudioOutputStream = Nothing
                MessageBox.Show("Export Complete")
            End If
        Else
            Dim sfd As New Microsoft.Win32.SaveFileDialog
            sfd.Filter = "Wave Sound|*.wav"
            Dim bsfd As Boolean?
            bsfd = sfd.ShowDialog()
            If bsfd Then
                Dim ffs As New SpFileStream()
                ffs.Format.Type = SpeechAudioFormatType.SAFT22kHz16BitMono
                ffs.Open(sfd.FileName, SpeechStreamFileMode.SSFMCreateForWrite, False)
                ' This branch speaks through vox itself rather than a new SpVoice. It sets the
                ' output stream first and then the voice.
                vox.AudioOutputStream = ffs
                vox.Voice = vox.GetVoices("", "").Item(My.Settings.Options_TTSV)
                SelectedDocument.TBox.SelectAll()
                vox.Speak(SelectedDocument.TBox.Selection.Text, SpeechVoiceSpeakFlags.SVSFlagsAsync)
                vox.WaitUntilDone(-1)
                ffs.Close()
                ' Resetting vox's output stream sends later speech through it back to the default
                ' audio output instead of the closed file.
                vox.AudioOutputStream = Nothing
                MessageBox.Show("Export Complete")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints the text box as a visual, as it appears on screen, rather than reflowing the document
    ''' into pages. "test" is the job description shown in the print queue.
    ''' </summary>
    Private Sub PrintMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles PrintMenuItem.Click, PrintButton.Click
        Dim pd As New PrintDialog
        If pd.ShowDialog = True Then
            pd.PrintVisual(SelectedDocument.TBox, "test")
        End If
    End Sub

    ''' <summary>
    ''' Goes through the window's normal closing sequence.
    ''' </summary>
    Private Sub ExitMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles ExitMenuItem.Click
        Me.Close()
    End Sub

#End Region

#Region "Edit Menu"

    ''' <summary>
    ''' Keyboard focus goes back to the editor after the ribbon or menu click, so the user can keep
    ''' typing where the command took effect.
    ''' </summary>
    Private Sub UndoMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles CommonUndoButton.Click, UndoButton.Click
        SelectedDocument.TBox.Focus()
        SelectedDocument.TBox.Undo()
    End Sub

    Private Sub RedoMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles CommonRedoButton.Click, RedoButton.Click
        SelectedDocument.TBox.Focus()
        SelectedDocument.TBox.Redo()
    End Sub

    Private Sub CutMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles CommonCutButton.Click, CutButton.Click
        SelectedDocument.TBox.Focus()
        SelectedDocument.TBox.Cut()
    End Sub

    Private Sub CopyMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles CommonCopyButton.Click, CopyButton.Click
        SelectedDocument.TBox.Focus()
        SelectedDocument.TBox.Copy()
    End Sub

    Private Sub PasteMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles CommonPasteButton.Click, PasteButton.Click
        SelectedDocument.TBox.Focus()
        SelectedDocument.TBox.Paste()
    End Sub

    ''' <summary>
    ''' Runs the WPF Delete editing command against the text box, removing the selection or, if
    ''' nothing is selected, the next character. It does not move focus.
    ''' </summary>
    Private Sub DeleteMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles DeleteButton.Click
        EditingCommands.Delete.Execute(Nothing, SelectedDocument.TBox)
    End Sub

    ''' <summary>
    ''' Focus is set first so the new selection shows in the editor straight away.
    ''' </summary>
    Private Sub SelectAllMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles SelectAllButton.Click
        SelectedDocument.TBox.Focus()
        SelectedDocument.TBox.SelectAll()
    End Sub

#End Region

End Class
