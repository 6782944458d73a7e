' Restores the main window's saved state, saves it again on exit, and keeps the ribbon in step
' with the selected document. On Initialized, routed events from tabs and FileBox editors are
' wired to the menu handlers, the skin is applied, saved geometry and ribbon placement are
' restored, and the recent-file and font lists are filled. On Loaded, toolbar buttons and glass
' are restored, then startup files open one per tab or a blank document is created and the startup
' mode applied. On Closing, settings are saved and each tab is closed in turn, prompting for
' unsaved ones. UpdateButtons refreshes the title, status buttons and enabled states from
' SelectedDocument.
Imports System.ComponentModel, System.IO, System.Windows, System.Threading, System.Collections.Specialized, System.Windows.Controls, System.Windows.Media, System.Windows.Documents, Microsoft.Win32, Microsoft.WindowsAPICodePack.Shell, Microsoft.WindowsAPICodePack, Microsoft.WindowsAPICodePack.Taskbar, Microsoft.WindowsAPICodePack.Dialogs, MS.WindowsAPICodePack.Internal, Odyssey.Controls, Odyssey.Controls.Classes, Text_Viewer.MessageHelper

Partial Public Class MainWindow
    Inherits RibbonWindow

#Region "Methods"


#Region "State"


    ''' <summary>
    ''' Runs before Loaded, so the routed handlers and the font and size lists already exist when
    ''' MainWindow_Loaded creates the first documents.
    ''' </summary>
    Private Sub MainWindow_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        ' Run on the window's own thread, which owns the window and the skin resources.
        addhandlers()
       
        ' A maximized window skips the saved location and size. MainWindow_Closing records them
        ' only in the Normal state, so they describe the last unmaximized close.
        If My.Settings.MainWindow_Max = True Then
            Me.WindowState = WindowState.Maximized
        Else
            Me.Left = My.Settings.MainWindow_Loc.X
            Me.Top = My.Settings.MainWindow_Loc.Y
            Me.Height = My.Settings.MainWindow_Size.Height
            Me.Width = My.Settings.MainWindow_Size.Width
        End If

        ' The check mark and the real toolbar placement are always set as a pair.
        ' MainMenuMenuItem_Click keeps the same pairing and updates the setting at once.
        If My.Settings.Options_IsRibbonBelow = True Then
            MainMenuMenuItem.IsChecked = True
            MainBar.ToolbarPlacement = QAPlacement.Bottom
        Else
            MainMenuMenuItem.IsChecked = False
            MainBar.ToolbarPlacement = QAPlacement.Top
        End If

        ' Only the check state is restored here; MainWindow_Closing writes it back to the setting.
        RibbonbarMenuItem.IsChecked = My.Settings.Options_HideRibbonbar

        ' Each recent path becomes a menu item whose Header holds the full path. recentfile_click
        ' reads the Header back to know which file to load, so the Header must stay the unmodified
        ' path.
        If My.Settings.Options_RecentFiles.Count > 0 Then

            For Each item As String In My.Settings.Options_RecentFiles
                Dim menuItem As New RibbonMenuItem
                menuItem.Header = item
                menuItem.ToolTip = item
                ResentFilesMenu.Children.Add(menuItem)
                AddHandler menuItem.Click, New RoutedEventHandler(AddressOf recentfile_click)
            Next
        End If

        ' Both font combo boxes hold the same FontFamily objects, so UpdateButtons can select the
        ' entry equal to the selection's FontFamilyProperty value.
        For Each font In Fonts.SystemFontFamilies
            CommonfontComboFast.Items.Add(font)
            fontComboFast.Items.Add(font)
        Next

        ' Adds the whole numbers 1 through 500 to both size combos (500 entries each). x is a
        ' Double so that the items compare equal to the Double returned for FontSizeProperty. A
        ' selection of size 12 matches item 12.0, but a size of 10.5 matches no item and leaves
        ' the combo empty.
        Dim x As Double = 1
        Do Until x > 500
            CommonFontSizeComboBox.Items.Add(x)
            FontSizeComboBox.Items.Add(x)
            x = x + 1
        Loop
    End Sub
    ''' <summary>
    ''' Registering on the window lets one handler serve every open document, because the tab and
    ''' FileBox events bubble up to it. Close, Save and Save As from a tab, and the editor's
    ''' clipboard and undo commands, all reach the same handlers as the ribbon buttons.
    ''' </summary>
    Private Sub addhandlers()
        Me.AddHandler(CloseTabEvent, New RoutedEventHandler(AddressOf CloseDoc))
        Me.AddHandler(SaveTabEvent, New RoutedEventHandler(AddressOf Me.SaveMenuItem_Click))
        Me.AddHandler(SaveAsTabEvent, New RoutedEventHandler(AddressOf Me.SaveAsMenuItem_Click))
        Me.AddHandler(FileBox.UpdateButtons, New RoutedEventHandler(AddressOf Me.UpdateButtons))
        Me.AddHandler(FileBox.UndoEvent, New RoutedEventHandler(AddressOf Me.UndoMenuItem_Click))
        Me.AddHandler(FileBox.RedoEvent, New RoutedEventHandler(AddressOf Me.RedoMenuItem_Click))
        Me.AddHandler(FileBox.CutEvent, New RoutedEventHandler(AddressOf Me.CutMenuItem_Click))
        Me.AddHandler(FileBox.CopyEvent, New RoutedEventHandler(AddressOf Me.CopyMenuItem_Click))
        Me.AddHandler(FileBox.PasteEvent, New RoutedEventHandler(AddressOf Me.PasteMenuItem_Click))
        Me.AddHandler(FileBox.DeleteEvent, New RoutedEventHandler(AddressOf Me.DeleteMenuItem_Click))
        Me.AddHandler(FileBox.SelectAllEvent, New RoutedEventHandler(AddressOf Me.SelectAllMenuItem_Click))
        SkinManager.SkinId = My.Settings.Options_Theme
    End Sub


    Private Sub MainWindow_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Indeterminate taskbar progress covers the whole setup. It is reset to NoProgress at the
        ' end of every path through this method.
        If CoreHelpers.RunningOnWin7 = True Then TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Indeterminate)

        ' Each of the four quick access buttons takes its visibility from the same setting as its
        ' menu check mark. The Show*MenuItem_Click handlers toggle visibility later, and
        ' MainWindow_Closing saves the checks.
        If My.Settings.QAToolbar_New = True Then
            ShowNewMenuItem.IsChecked = True
            NewButton.Visibility = Windows.Visibility.Visible
        Else
            ShowNewMenuItem.IsChecked = False
            NewButton.Visibility = Windows.Visibility.Collapsed
        End If

        If My.Settings.QAToolbar_Open = True Then
            ShowOpenMenuItem.IsChecked = True
            OpenButton.Visibility = Windows.Visibility.Visible
        Else
            ShowOpenMenuItem.IsChecked = False
            OpenButton.Visibility = Windows.Visibility.Collapsed
        End If

        If My.Settings.QAToolbar_Save = True Then
            ShowSaveMenuItem.IsChecked = True
            SaveButton.Visibility = Windows.Visibility.Visible
        Else
            ShowSaveMenuItem.IsChecked = False
            SaveButton.Visibility = Windows.Visibility.Collapsed
        End If

        If My.Settings.QAToolbar_Print = True Then
            ShowPrintMenuItem.IsChecked = True
            PrintButton.Visibility = Windows.Visibility.Visible
        Else
            ShowPrintMenuItem.IsChecked = False
            PrintButton.Visibility = Windows.Visibility.Collapsed
        End If

        ' Glass is used only on Vista or Windows 7 and only when the option is on. A Thickness of
        ' -1 extends the frame over the whole client area. On those systems with the option off,
        ' IsGlassEnabled is left as it is.
        If CoreHelpers.RunningOnVista = True Or CoreHelpers.RunningOnWin7 = True Then
            If My.Settings.Options_IsGlassOn = True Then
                Me.IsGlassEnabled = True
                GlassHelper.ExtendGlassFrame(Me, New Thickness(-1))

            End If
        Else
            Me.IsGlassEnabled = False
        End If


        ' Each startup file gets its own tab named after the file, then is loaded from its full
        ' path. LoadDocument is given SelectedDocument, so this assumes NewDocument leaves the new
        ' tab selected.
        If My.Application.StartUpFileNames.Count > 0 Then

            Dim loading As New LoadFileDialog
            loading.Show()
            If CoreHelpers.RunningOnWin7 = True Then
                TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Normal)
                ' Progress is reported as files done out of the total. For three files the values
                ' go 0/3, 1/3, 2/3 and 3/3.
                TaskbarManager.Instance.SetProgressValue(0, My.Application.StartUpFileNames.Count)
            End If
            Dim p As Integer = 0
            For Each item As String In My.Application.StartUpFileNames
                Dim fileInfo As New FileInfo(item)
                NewDocument(fileInfo.Name)
                LoadDocument(SelectedDocument, fileInfo.FullName)
                p = p + 1
                If CoreHelpers.RunningOnWin7 = True Then TaskbarManager.Instance.SetProgressValue(p, My.Application.StartUpFileNames.Count)
            Next

            ' The loading dialog stays open through all the loads and is closed once, after the
            ' last file.
            loading.CanClose = True
            loading.Close()

        Else
            ' With no startup files a blank document is always created first. Mode 1 replaces it
            ' with the open dialog, mode 2 closes it and leaves no tabs, and any other value keeps
            ' it.
            NewMenuItem_Click(Me, Nothing)
            If My.Settings.Options_StartupMode = 1 Then
                CloseMenuItem_Click(Me, Nothing)
                OpenMenuItem_Click(Me, Nothing)
            ElseIf My.Settings.Options_StartupMode = 2 Then
                CloseMenuItem_Click(Me, Nothing)
            End If
        End If

        If CoreHelpers.RunningOnWin7 = True Then TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.NoProgress)
    End Sub

    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Settings are saved before the unsaved-document loop, so geometry and toolbar choices
        ' persist even if the user then cancels closing. A minimized window matches neither
        ' branch, so its previous size and location stay stored.
        If Me.WindowState = Windows.WindowState.Maximized Then
            My.Settings.MainWindow_Max = True
        ElseIf Me.WindowState = Windows.WindowState.Normal Then
            My.Settings.MainWindow_Max = False
            ' Convert.ToInt32 rounds half to even, so an ActualWidth of 800.5 is stored as 800.
            My.Settings.MainWindow_Size = New Size(Convert.ToInt32(Me.ActualWidth), Convert.ToInt32(Me.ActualHeight))
            My.Settings.MainWindow_Loc = New Point(Convert.ToInt32(Me.Left), Convert.ToInt32(Me.Top))
        End If
        My.Settings.Options_HideRibbonbar = RibbonbarMenuItem.IsChecked

        My.Settings.QAToolbar_New = ShowNewMenuItem.IsChecked
        My.Settings.QAToolbar_Open = ShowOpenMenuItem.IsChecked
        My.Settings.QAToolbar_Save = ShowSaveMenuItem.IsChecked
        My.Settings.QAToolbar_Print = ShowPrintMenuItem.IsChecked

        My.Settings.Save()

        ' Each pass handles whichever tab is selected and repeats until TabCell is empty. It
        ' depends on CloseDocument removing that tab and leaving another one selected.
        Do While TabCell.Items.Count > 0
            If SelectedDocument.FileChanged = True Then
                Dim message As New MessageBoxDialog

                message.SetFileInfo(SelectedDocument.DocName, SelectedDocument.TBox)
                ' The current content is written as RTF to TVPre.rtf in the temp folder before the
                ' prompt is shown. FileMode.Create overwrites it for each unsaved document.
                Dim fs As Stream = File.Open(My.Computer.FileSystem.SpecialDirectories.Temp + "\TVPre.rtf", FileMode.Create)
                Dim content As New TextRange(SelectedDocument.TBox.Document.ContentStart, SelectedDocument.TBox.Document.ContentEnd)

                content.Save(fs, DataFormats.Rtf)
                fs.Close()
                message.ShowDialog()
                ' "Yes" saves, "No" discards, and any other result cancels the whole window close.
                ' In that case this tab and all remaining tabs stay open.
                If message.sel = "Yes" Then
                    ' A document that already has a path is saved there, marked unchanged, and
                    ' then closed.
                    If SelectedDocument.DocumentName <> Nothing Then
                        SaveDocument(SelectedDocument, SelectedDocument.DocumentName)
                        SelectedDocument.FileChanged = False

                        CloseDocument(SelectedDocument)
                    Else
                        ' A document without a path asks for one. Vista and Windows 7 use the
                        ' common save dialog with filters from GetSaveDialogFilters, and older
                        ' systems use SaveFileDialog with an inline filter. Cancelling either
                        ' dialog cancels the window close.
                        If CoreHelpers.RunningOnVista = True Or CoreHelpers.RunningOnWin7 = True Then
                            Dim browseFile As New CommonSaveFileDialog
                            GetSaveDialogFilters(browseFile)
                            Dim result As CommonFileDialogResult = browseFile.ShowDialog

                            If result = CommonFileDialogResult.Ok Then
                                SaveDocument(SelectedDocument, browseFile.FileName)
                            Else
                                e.Cancel = True
                                Exit Sub

                            End If
                        Else
                            Dim browseFile As New SaveFileDialog
                            browseFile.Filter = "Supported Documents(.rtf, .txt)|*.rtf;*.txt|Rich Text Documents(.rtf)|*.rtf|Plan Text Documents(.txt)|*.txt|All Files(.)|*.*"
                            Dim result As Boolean? = browseFile.ShowDialog
                            ' A Nothing result compares as Nothing rather than True, so only an
                            ' explicit OK leads to a save.
                            If result = True Then
                                SaveDocument(SelectedDocument, browseFile.FileName)
                            Else
                                e.Cancel = True
                                Exit Sub

                            End If
                        End If

                    End If

                ElseIf message.sel = "No" Then
                    CloseDocument(SelectedDocument)
                Else
                    e.Cancel = True

                    Exit Sub

                End If
            Else
                ' Documents without changes close with no prompt.
                CloseDocument(SelectedDocument)
            End If
        Loop

    End Sub
#End Region

#Region "Quess Access Toolbar"
    ''' <summary>
    ''' Button visibility follows the menu item's current check state. The check state is written to
    ''' settings only in MainWindow_Closing.
    ''' </summary>
    Private Sub ShowNewMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ShowNewMenuItem.Click
        If ShowNewMenuItem.IsChecked = True Then
            NewButton.Visibility = Windows.Visibility.Visible
        Else
            NewButton.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    Private Sub ShowOpenMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ShowOpenMenuItem.Click
        If ShowOpenMenuItem.IsChecked = True Then
            OpenButton.Visibility = Windows.Visibility.Visible
        Else
            OpenButton.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    Private Sub ShowSaveMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ShowSaveMenuItem.Click
        If ShowSaveMenuItem.IsChecked = True Then
            SaveButton.Visibility = Windows.Visibility.Visible
        Else
            SaveButton.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    Private Sub ShowPrintMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ShowPrintMenuItem.Click
        If ShowPrintMenuItem.IsChecked = True Then
            PrintButton.Visibility = Windows.Visibility.Visible
        Else
            PrintButton.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    
#End Region

    ''' <summary>
    ''' Unlike the quick access toggles, this choice is stored in its setting right away as well as
    ''' applied to the toolbar.
    ''' </summary>
    Private Sub MainMenuMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MainMenuMenuItem.Click
        If MainMenuMenuItem.IsChecked = True Then
            My.Settings.Options_IsRibbonBelow = True
            MainBar.ToolbarPlacement = QAPlacement.Bottom
        Else
            My.Settings.Options_IsRibbonBelow = False
            MainBar.ToolbarPlacement = QAPlacement.Top
        End If
    End Sub

    Private Sub recentfile_click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' e.Source is the clicked RibbonMenuItem, whose Header was set to the full path in
        ' MainWindow_Initialized. The new tab starts with an empty name before the file is loaded
        ' into it.
        Dim source As RibbonMenuItem = e.Source
        NewDocument("")
        LoadDocument(SelectedDocument, Convert.ToString(source.Header))
    End Sub

    Private Sub NewMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles NewMenuItem.Click, NewButton.Click
        NewDocument("New Document")
    End Sub

    ''' <summary>
    ''' Registered as a RoutedEventHandler for FileBox.UpdateButtons even though it takes no
    ''' parameters; VB's relaxed delegate conversion allows this.
    ''' </summary>
    Private Sub UpdateButtons()
        ' When a tab is selected, every tab shows its close button and the title reflects
        ' FileChanged. For example, a changed "Notes.rtf" gives "Notes.rtf (Unsaved) - " followed
        ' by the product name.
        If TabCell.SelectedIndex <> -1 Then
            For Each item As FileBox In TabCell.Items
                item.ShowCloseButton()
            Next

            If SelectedDocument.FileChanged = True Then
                Me.Title = SelectedDocument.DocName + " (Unsaved) - " + My.Application.Info.ProductName
            Else
                Me.Title = SelectedDocument.DocName + " - " + My.Application.Info.ProductName

            End If
            MainBar.Title = Me.Title
            NameButton.Visibility = Windows.Visibility.Visible
            NameButton.Content = "Name: " + SelectedDocument.DocName
            FormatButton.Visibility = Windows.Visibility.Visible
            FormatButton.Content = "Format: " + SelectedDocument.FileFormat
            SizeButton.Visibility = Windows.Visibility.Visible
            ' The size comes from the file on disk, not the editor buffer, so a document never
            ' saved shows 0 KB. Kilobytes are rounded half to even: 1536 bytes (1.5) shows 2 KB
            ' and 2560 bytes (2.5) shows 2 KB.
            If My.Computer.FileSystem.FileExists(SelectedDocument.DocumentName) Then
                Dim kilobytes As Double = My.Computer.FileSystem.GetFileInfo(SelectedDocument.DocumentName).Length / 1024
                SizeButton.Content = "Size: " + Convert.ToInt32(kilobytes).ToString + " KB"
            Else
                SizeButton.Content = "Size: 0 KB"
            End If

            Dim startp2 As TextPointer = SelectedDocument.TBox.CaretPosition.GetLineStartPosition(0)
            Dim endp2 As TextPointer = SelectedDocument.TBox.Document.ContentStart.GetLineStartPosition(0)
            Dim current As Integer = 1
            Dim moved As Integer

            ' Get the line number of the caret:
            Do While True
                If startp2.CompareTo(endp2) < 1 Then Exit Do
                endp2 = endp2.GetLineStartPosition(+1, moved)
                If moved = 0 Then Exit Do
                current += 1
            Loop

            ' The same walk runs from the document's first line to the start of its last line to
            ' get the total. It is repeated on every refresh, so its cost grows with the
            ' document's length.
            Dim startp As TextPointer = SelectedDocument.TBox.Document.ContentStart.DocumentEnd.GetLineStartPosition(0)
            Dim endp As TextPointer = SelectedDocument.TBox.Document.ContentEnd.DocumentStart.GetLineStartPosition(0)
            Dim total As Integer = 1
            Dim moved2 As Integer

            ' Get the total line number in the Textbox
            Do While True
                If startp.CompareTo(endp) < 1 Then Exit Do
                endp = endp.GetLineStartPosition(+1, moved2)
                If moved2 = 0 Then Exit Do
                total += 1
            Loop
            LineButton.Visibility = Windows.Visibility.Visible
            LineButton.Content = "Line: " + current.ToString + "/" + total.ToString
            CloseMenuItem.IsEnabled = True
            CloseAllMenuItem.IsEnabled = True
            ' Save is enabled only for changed documents, while Save As and Save All stay enabled
            ' whenever a tab is selected.
            If SelectedDocument.FileChanged = True Then
                SaveMenuItem.IsEnabled = True
                SaveButton.IsEnabled = True
            Else
                SaveMenuItem.IsEnabled = False
                SaveButton.IsEnabled = False
            End If

            SaveAsMenuItem.IsEnabled = True
            SaveAllMenuItem.IsEnabled = True

            ExportMenuItem.IsEnabled = True
            PrintMenuItem.IsEnabled = True
            PrintButton.IsEnabled = True

            EditTab.IsEnabled = True
            InsertTab.IsEnabled = True
            FormatTab.IsEnabled = True

            If SelectedDocument.TBox.CanUndo Then
                CommonUndoButton.IsEnabled = True
                UndoButton.IsEnabled = True
            Else
                CommonUndoButton.IsEnabled = False
                UndoButton.IsEnabled = False
            End If

            If SelectedDocument.TBox.CanRedo Then
                CommonRedoButton.IsEnabled = True
                RedoButton.IsEnabled = True
            Else
                CommonRedoButton.IsEnabled = False
                RedoButton.IsEnabled = False
            End If

            CommonCutButton.IsEnabled = True
            CommonCopyButton.IsEnabled = True

            ' Paste is enabled only when the clipboard holds text, so a clipboard holding only an
            ' image disables both paste buttons.
            If My.Computer.Clipboard.ContainsText Then
                CommonPasteButton.IsEnabled = True
                PasteButton.IsEnabled = True
            Else
                CommonPasteButton.IsEnabled = False
                PasteButton.IsEnabled = False
            End If

            DeleteButton.IsEnabled = True
            SelectAllButton.IsEnabled = True


            CommonImageButton.IsEnabled = True
            CommonDateButton.IsEnabled = True
            CommonTimeButton.IsEnabled = True

            CommonfontComboFast.IsEnabled = True
            ' GetPropertyValue returns one value only when the selection is uniform. For mixed
            ' fonts or sizes no item matches, and the combo shows no selection.
            CommonfontComboFast.SelectedItem = SelectedDocument.TBox.Selection.GetPropertyValue(TextElement.FontFamilyProperty)

            fontComboFast.SelectedItem = SelectedDocument.TBox.Selection.GetPropertyValue(TextElement.FontFamilyProperty)

            CommonFontSizeComboBox.IsEnabled = True
            CommonFontSizeComboBox.SelectedItem = SelectedDocument.TBox.Selection.GetPropertyValue(TextElement.FontSizeProperty)

            FontSizeComboBox.SelectedItem = SelectedDocument.TBox.Selection.GetPropertyValue(TextElement.FontSizeProperty)

            CommonBoldButton.IsEnabled = True
            CommonItalicButton.IsEnabled = True
            CommonUnderlineButton.IsEnabled = True
            CommonBulletListButton.IsEnabled = True
            CommonNumberListButton.IsEnabled = True

            CommonAlignLeftButton.IsEnabled = True
            CommonAlignCenterButton.IsEnabled = True
            CommonAlignRightButton.IsEnabled = True


            CommonTextToSpeechButton.IsEnabled = True

            TextToSpeechButton.IsEnabled = True
        Else

            ' Reached only when no tab is selected. SelectedDocument is cleared so later code sees
            ' Nothing instead of a closed document.
            If TabCell.SelectedIndex = -1 Then
                SelectedDocument = Nothing
                Me.Title = My.Application.Info.ProductName
                MainBar.Title = My.Application.Info.ProductName

                NameButton.Visibility = Windows.Visibility.Collapsed
                FormatButton.Visibility = Windows.Visibility.Collapsed
                SizeButton.Visibility = Windows.Visibility.Collapsed
                LineButton.Visibility = Windows.Visibility.Collapsed
                ' When no tabs remain and the ribbon is on index 1, it switches back to index 0.
                ' The edit, insert and format tabs are disabled just below.
                If TabCell.Items.Count = 0 And MainBar.SelectedTabIndex = 1 Then
                    MainBar.SelectedTabIndex = 0
                End If

                ' Every command that needs a document is disabled, and the font and size combos
                ' are cleared before being disabled.
                CloseMenuItem.IsEnabled = False
                CloseAllMenuItem.IsEnabled = False
                SaveMenuItem.IsEnabled = False
                SaveButton.IsEnabled = False
                SaveAsMenuItem.IsEnabled = False
                SaveAllMenuItem.IsEnabled = False

                ExportMenuItem.IsEnabled = False
                PrintMenuItem.IsEnabled = False
                PrintButton.IsEnabled = False

                EditTab.IsEnabled = False
                InsertTab.IsEnabled = False
                FormatTab.IsEnabled = False

                CommonUndoButton.IsEnabled = False
                CommonRedoButton.IsEnabled = False

                CommonCutButton.IsEnabled = False
                CommonCopyButton.IsEnabled = False
                CommonPasteButton.IsEnabled = False

                CommonImageButton.IsEnabled = False
                CommonDateButton.IsEnabled = False
                CommonTimeButton.IsEnabled = False

                CommonfontComboFast.SelectedItem = Nothing
                CommonfontComboFast.IsEnabled = False


                CommonFontSizeComboBox.SelectedItem = Nothing
                CommonFontSizeComboBox.IsEnabled = False

                CommonBulletListButton.IsEnabled = False
                CommonNumberListButton.IsEnabled = False

                CommonBoldButton.IsEnabled = False
                CommonItalicButton.IsEnabled = False
                CommonUnderlineButton.IsEnabled = False

                CommonAlignLeftButton.IsEnabled = False
                CommonAlignCenterButton.IsEnabled = False
                CommonAlignRightButton.IsEnabled = False
                CommonTextToSpeechButton.IsEnabled = False
                TextToSpeechButton.IsEnabled = False
            End If
        End If
    End Sub

#End Region

End Class
