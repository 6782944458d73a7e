' Ribbon and application-menu handlers of the main editor window, each acting on SelectedDocument
' (the FileBox tab chosen in TabCell) and its rich text box TBox. TabCell_SelectionChanged keeps
' SelectedDocument in step with the tab strip and sets it to Nothing when no tab is selected. That
' is why the font handlers first check that TabCell still contains it. Insert handlers put images,
' links, the date or the time into TBox, and formatting handlers run the standard WPF editing
' commands against it. The Options handler reapplies glass, spell check, theme and close buttons
' to every open tab, and CloseDoc decides whether a tab needs saving before handing it to
' CloseDocument.
Imports System.IO
Imports System.Xml.XPath
Imports Microsoft.Win32
Imports System.Windows.Threading
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Imaging
Imports System.Windows.Automation
Imports System.Windows
Imports System.Windows.Input
Imports System
Imports Odyssey.Controls.Classes
Imports System.Windows.Ink
Imports System.Windows.Interop
Imports SpeechLib
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Windows.Markup
Imports System.Windows.Documents
Imports Microsoft.WindowsAPICodePack
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports Microsoft.WindowsAPICodePack.Controls.WindowsPresentationFoundation
Imports Microsoft.WindowsAPICodePack.ApplicationServices
Imports MS.WindowsAPICodePack.Internal
Imports Odyssey.Ribbon
Imports Odyssey.Controls
Imports Odyssey
Imports Odyssey.Views
Partial Public Class MainWindow
    Inherits Odyssey.Controls.RibbonWindow

#Region "Application Menu"

#Region "File Menu Click Events"

#End Region

#Region "Pinned Documents"


#End Region

#End Region

#Region "Insert"

    ''' <summary>
    ''' Inserts every image chosen in a multi-select dialog into the selected document. On Vista or
    ''' Windows 7 the Windows API Code Pack dialog is used, and on Windows 7 only the taskbar button
    ''' shows progress as files are added. On older systems the classic OpenFileDialog is used with
    ''' the same five filters and no progress.
    ''' </summary>
    Private Sub ImageFromFileMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles ImageFromFileButton.Click, CommonImageFromFileButton.Click

        If (CoreHelpers.RunningOnVista() Or CoreHelpers.RunningOnWin7) Then

            Dim NewOpenFileDialog As CommonOpenFileDialog = New CommonOpenFileDialog
            NewOpenFileDialog.Multiselect = True
            NewOpenFileDialog.Title = "Insert Image"
            Dim Filters As CommonFileDialogFilterCollection = NewOpenFileDialog.Filters
            ' The first filter lists all five extensions, so it is the combined default; the
            ' others narrow the list to one format each.
            Dim AllImages As CommonFileDialogFilter = New CommonFileDialogFilter("Supported Images", "*.bmp;*.gif;*.jpeg;*.jpg;*.png")
            Dim bmpImages As CommonFileDialogFilter = New CommonFileDialogFilter("Bitmap Images", "*.bmp")
            Dim gifImages As CommonFileDialogFilter = New CommonFileDialogFilter("Gif Images", "*.gif")
            Dim jpegImages As CommonFileDialogFilter = New CommonFileDialogFilter("Jepg Images", "*.jpeg;*.jpg")
            Dim pngImages As CommonFileDialogFilter = New CommonFileDialogFilter("Png Images", "*.png")
            Filters.Add(AllImages)
            Filters.Add(bmpImages)
            Filters.Add(gifImages)
            Filters.Add(jpegImages)
            Filters.Add(pngImages)

            If NewOpenFileDialog.ShowDialog() = CommonFileDialogResult.Ok Then

                If CoreHelpers.RunningOnWin7 Then
                    ' Progress starts at 0 of the number of chosen files, e.g. 0 of 3, and is
                    ' raised once per inserted image below.
                    TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Normal)
                    TaskbarManager.Instance.SetProgressValue(0, NewOpenFileDialog.FileNames.Count)
                End If

                ' Count of images inserted so far, used only as the taskbar progress value.
                Dim x As Integer = 0


                For Each FileName In NewOpenFileDialog.FileNames


                    ' Focus goes to the text box on each pass; the pre-Vista branch below does not
                    ' do this.
                    SelectedDocument.TBox.Focus()
                    Dim imgsrc As String = FileName
                    ' Only the caret's paragraph is used: the image is appended after that
                    ' paragraph's last inline, not at the caret offset. Several files therefore
                    ' land at the end of the same paragraph, in the order the dialog returns them.
                    Dim range As TextPointer = SelectedDocument.TBox.CaretPosition
                    Dim imag As Image = New Image()
                    Dim bi3 As BitmapImage = New BitmapImage()
                    bi3.BeginInit()
                    ' The file path becomes an absolute Uri. BeginInit and EndInit bracket the
                    ' property change so the bitmap is initialised once from that source.
                    bi3.UriSource = New Uri(imgsrc)
                    bi3.EndInit()
                    imag.Source = bi3
                    ' The Image is sized to the bitmap's own width and height in
                    ' device-independent units, so it appears at its natural size rather than
                    ' stretched to fit the paragraph.
                    imag.Height = bi3.Height
                    imag.Width = bi3.Width
                    Dim iui As InlineUIContainer = New InlineUIContainer(imag)
                    range.Paragraph.Inlines.Add(iui)
                    x = x + 1

                    If CoreHelpers.RunningOnWin7 Then
                        TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Normal)
                        ' After the third of three files this reads 3 of 3, a full bar.
                        TaskbarManager.Instance.SetProgressValue(x, NewOpenFileDialog.FileNames.Count)
                    End If


                Next


                If CoreHelpers.RunningOnWin7 Then
                    ' NoProgress removes the bar from the taskbar button once every file is in.
                    TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.NoProgress)
                End If

            End If
        Else
            ' Pre-Vista path: the same insertion steps, with the filter built as a pipe-separated
            ' string of description and pattern pairs.
            Dim NewOpenFileDialog As New OpenFileDialog()
            NewOpenFileDialog.Multiselect = True
            NewOpenFileDialog.Filter = "Supported Images(.bmp, .gif, .jpeg, .jpg, .png)|*.bmp;*.gif;*.jpeg;*.jpg;*.png|Bitmap Images(.bmp)|*.bmp|Gif Images(.gif)|*.gif|Jpeg Images(.jpeg,.jpg)|*.jpeg;*.jpg|Png Images(.png)|*.png"
            ' ShowDialog returns a nullable Boolean; cancelling or closing the dialog gives False,
            ' and nothing is inserted.
            If NewOpenFileDialog.ShowDialog() Then
                For Each FileName In NewOpenFileDialog.FileNames
                    Dim imgsrc As String = FileName
                    Dim range As TextPointer = SelectedDocument.TBox.CaretPosition
                    Dim imag As Image = New Image()
                    Dim bi3 As BitmapImage = New BitmapImage()
                    bi3.BeginInit()
                    bi3.UriSource = New Uri(imgsrc)
                    bi3.EndInit()
                    imag.Source = bi3
                    imag.Height = bi3.Height
                    imag.Width = bi3.Width
                    Dim iui As InlineUIContainer = New InlineUIContainer(imag)
                    range.Paragraph.Inlines.Add(iui)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends the clipboard image, if there is one, to the end of the caret's paragraph at its
    ''' natural size. Otherwise it warns the user and leaves the document unchanged.
    ''' </summary>
    Private Sub ImageFromClipboardMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles ImageFromClipboardButton.Click, CommonImageFromClipboardButton.Click

        If Clipboard.ContainsImage = True Then
            Dim range As TextPointer = SelectedDocument.TBox.CaretPosition
            Dim imag As New Image()
            ' GetImage returns a BitmapSource rather than a file-backed BitmapImage, so no Uri or
            ' BeginInit step is needed here.
            Dim bi3 As System.Windows.Media.Imaging.BitmapSource = Clipboard.GetImage

            imag.Source = bi3
            imag.Height = bi3.Height
            imag.Width = bi3.Width

            Dim iui As New InlineUIContainer(imag)
            range.Paragraph.Inlines.Add(iui)
        Else
            MessageBox.Show("There are no images in the clipboard", "No Images", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    Private Sub LinkMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles LinkButton.Click
        ' Sets the Selector.IsSelected attached property on the link combo box when the link
        ' button is clicked.
        Selector.SetIsSelected(LinkComboBox, True)
    End Sub
    ''' <summary>
    ''' When Enter is pressed in the link combo box, turns the current selection into a hyperlink.
    ''' The combo box is then reset whatever the outcome.
    ''' </summary>
    Private Sub LinkComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles LinkComboBox.KeyDown
        If e.Key = Key.Enter Then

            Try
                ' The hyperlink range spans the selection.
                Dim Link As New Hyperlink(SelectedDocument.TBox.Selection.Start, SelectedDocument.TBox.Selection.End)
                ' New Uri throws on text that is not a valid absolute URI, for example a bare word
                ' with no scheme; the catch reports it with a message box.
                Dim Location As Uri = New Uri(LinkComboBox.Text)
                Link.NavigateUri = Location
            Catch ex As Exception
                MessageBox.Show("URL Error", "Error")
            End Try
            ' Clearing the text, shrinking back to MinWidth and releasing the drop-down button run
            ' on success and failure alike, so the box is ready for the next link.
            LinkComboBox.Text = Nothing
            LinkComboBox.Width = LinkComboBox.MinWidth
            LinkButton.IsDropDownPressed = False
        End If
    End Sub
    Private Sub DateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles DateButton.Click, CommonDateButton.Click
        ' Replaces the selection with the local date as month/day/year, with no zero padding on
        ' month or day, whatever the system culture.
        SelectedDocument.TBox.Selection.Text = My.Computer.Clock.LocalTime.Month.ToString + "/" + My.Computer.Clock.LocalTime.Day.ToString + "/" + My.Computer.Clock.LocalTime.Year.ToString

    End Sub
    ''' <summary>
    ''' Replaces the selection with the local time on a 12-hour clock with an AM or PM suffix.
    ''' </summary>
    Private Sub TimeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles CommonTimeButton.Click, TimeButton.Click
        Dim Hour As Integer = My.Computer.Clock.LocalTime.Hour
        Dim Minute As Integer = My.Computer.Clock.LocalTime.Minute
        Dim Type As String = " AM"

        ' Hours 13 to 23 drop by 12 and become PM, e.g. 13 gives 1 PM. Hour 12 stays 12 PM, hour 0
        ' becomes 12 AM, and hours 1 to 11 stay AM unchanged.
        If Hour > 12 Then
            Hour = Hour - 12
            Type = " PM"
        ElseIf Hour = 12 Then
            Type = " PM"
        ElseIf Hour = 0 Then
            Hour = 12
        End If

        ' Minutes below 10 get a leading zero, so 13:05 reads "1:05 PM" rather than "1:5 PM"; the
        ' hour itself is never padded.
        If Minute < 10 Then
            SelectedDocument.TBox.Selection.Text = Hour.ToString + ":0" + Minute.ToString + Type
        Else
            SelectedDocument.TBox.Selection.Text = Hour.ToString + ":" + Minute.ToString + Type
        End If

    End Sub

#End Region

#Region "Home"

#Region "Font"
    ''' <summary>
    ''' Applies the newly chosen font family to the selection. The Contains test fails when
    ''' SelectedDocument is Nothing or no longer a tab, and exactly one added item is required. The
    ''' item itself is passed as the value, so the combo's items must be values that
    ''' FontFamilyProperty accepts.
    ''' </summary>
    Private Sub fontComboFast_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) _
        Handles fontComboFast.SelectionChanged, CommonfontComboFast.SelectionChanged
        If TabCell.Items.Contains(SelectedDocument) = True And e.AddedItems.Count = 1 Then
            SelectedDocument.TBox.Selection.ApplyPropertyValue(TextElement.FontFamilyProperty, e.AddedItems.Item(0))
        End If

    End Sub
    ''' <summary>
    ''' Works like the font-family handler but for size, except that any non-empty AddedItems is
    ''' accepted and only its first item is applied.
    ''' </summary>
    Private Sub FontSizeComboBox_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) _
        Handles FontSizeComboBox.SelectionChanged, CommonFontSizeComboBox.SelectionChanged

        If TabCell.Items.Contains(SelectedDocument) = True And e.AddedItems.Count > 0 Then
            SelectedDocument.TBox.Selection.ApplyPropertyValue(TextElement.FontSizeProperty, e.AddedItems.Item(0))
        End If
    End Sub
    ''' <summary>
    ''' Has no Handles clause here. The sender must be a ComboBox or the CType conversion throws,
    ''' and a missing selection yields Nothing, which the guard below skips.
    ''' </summary>
    Private Sub FontColorMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Each colour combo's items show their colour as their foreground, which the selected text
        ' takes.
        Dim ColorItem As ComboBoxItem = CType(sender, ComboBox).SelectedItem
        If TabCell.Items.Contains(SelectedDocument) = True And ColorItem IsNot Nothing Then
            SelectedDocument.TBox.Selection.ApplyPropertyValue(TextElement.ForegroundProperty, ColorItem.Foreground)
        End If
    End Sub

    Private Sub BoldMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles BoldButton.Click, CommonBoldButton.Click
        SelectedDocument.TBox.Focus()
        ' ToggleBold flips bold across the selection, or for the next typed text when the
        ' selection is empty. Focus comes first so the command works on the text box the user
        ' sees.
        EditingCommands.ToggleBold.Execute(Nothing, SelectedDocument.TBox)
    End Sub
    Private Sub ItalicMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles ItalicButton.Click, CommonItalicButton.Click
        SelectedDocument.TBox.Focus()
        EditingCommands.ToggleItalic.Execute(Nothing, SelectedDocument.TBox)
    End Sub
    Private Sub UnderlineMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles UnderlineButton.Click, CommonUnderlineButton.Click
        SelectedDocument.TBox.Focus()
        EditingCommands.ToggleUnderline.Execute(Nothing, SelectedDocument.TBox)
    End Sub

#End Region

#Region "Paragraph"

    Private Sub BulletListMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles BulletListButton.Click, CommonBulletListButton.Click
        SelectedDocument.TBox.Focus()
        ' Bullets and numbering toggle list formatting on every paragraph the selection touches,
        ' in the same focus-then-execute order as the character toggles.
        EditingCommands.ToggleBullets.Execute(Nothing, SelectedDocument.TBox)
    End Sub
    Private Sub NumberListMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles NumberListButton.Click, CommonNumberListButton.Click
        SelectedDocument.TBox.Focus()
        EditingCommands.ToggleNumbering.Execute(Nothing, SelectedDocument.TBox)
    End Sub

    Private Sub AlignLeftMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles AlignLeftButton.Click, CommonAlignLeftButton.Click
        ' Alignment commands act on every paragraph the selection touches. Focus is returned to
        ' the text box afterwards so typing continues there.
        EditingCommands.AlignLeft.Execute(Nothing, SelectedDocument.TBox)
        SelectedDocument.TBox.Focus()
    End Sub
    Private Sub AlignCenterMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles AlignCenterButton.Click, CommonAlignCenterButton.Click
        EditingCommands.AlignCenter.Execute(Nothing, SelectedDocument.TBox)
        SelectedDocument.TBox.Focus()
    End Sub
    Private Sub AlignRightMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles AlignRightButton.Click, CommonAlignRightButton.Click
        EditingCommands.AlignRight.Execute(Nothing, SelectedDocument.TBox)
        SelectedDocument.TBox.Focus()
    End Sub
    ''' <summary>
    ''' Only the main ribbon button handles justify; unlike the other alignments, it has no
    ''' common-toolbar twin.
    ''' </summary>
    Private Sub AlignJustifyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles AlignJustifyButton.Click
        EditingCommands.AlignJustify.Execute(Nothing, SelectedDocument.TBox)
        SelectedDocument.TBox.Focus()
    End Sub

#Region "alignToolsSPBtn"
    ''' <summary>
    ''' One button both starts and pauses reading aloud. While vox is speaking it pauses; otherwise
    ''' it picks the voice stored in settings and reads the selected text.
    ''' </summary>
    Private Sub TextToSpeechButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles TextToSpeechButton.Click, CommonTextToSpeechButton.Click
        If vox.Status.RunningState = SpeechRunState.SRSEIsSpeaking Then
            vox.Pause()
        Else
            Try
                ' Options_TTSV is used as an index into the voice list returned by GetVoices. An
                ' index out of range throws and lands in the catch, so nothing is spoken.
                vox.Voice = vox.GetVoices(String.Empty, String.Empty).Item(My.Settings.Options_TTSV)
                ' Resume releases a voice left paused by an earlier press, so the new text is
                ' actually heard.
                vox.Resume()
                ' The async flag makes Speak return at once, so the window stays responsive while
                ' the text is read and the next press can pause it.
                vox.Speak(SelectedDocument.TBox.Selection.Text, SpeechVoiceSpeakFlags.SVSFlagsAsync)
            Catch ex As Exception
                MessageBox.Show("TTS Error")
            End Try
        End If
    End Sub

#End Region

#End Region

#End Region


#Region "Options"

    ''' <summary>
    ''' Shows the options dialog modally, then applies its results to the window and to every open
    ''' tab. The settings are read after ShowDialog returns, however the dialog was closed.
    ''' </summary>
    Private Sub OptionsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles OptionsButton.Click
        Dim OptionsWindow As New Options 'Create the window

        OptionsWindow.ShowDialog()

        If CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then

            ' The glass choice is read from the dialog's checkbox rather than from My.Settings,
            ' and is acted on only for Vista or Windows 7.
            If OptionsWindow.EnableGlassCheckBox.IsChecked = True Then

                IsGlassEnabled = True

                ' Thickness(-1) is passed for all four sides. Each tab's background is then made
                ' transparent so the frame shows through the document area.
                GlassHelper.ExtendGlassFrame(Me, New Thickness(-1))

                For Each TabFileContain As FileBox In TabCell.Items
                    TabFileContain.Background = Brushes.Transparent
                Next

            Else
                IsGlassEnabled = False
                GlassHelper.DisableGlassFrame(Me)

            End If
        End If

        For Each TabFileContain As FileBox In TabCell.Items
            ' Spell checking is switched on or off per text box to match the saved setting, so
            ' tabs opened earlier follow a change too.
            If My.Settings.Options_SpellCheck = True Then
                SpellCheck.SetIsEnabled(TabFileContain.TBox, True)
            Else
                SpellCheck.SetIsEnabled(TabFileContain.TBox, False)
            End If
        Next

        ' The theme comes from the saved setting and is handed to the skin manager through SkinId,
        ' before the close buttons are refreshed below.
        SkinManager.SkinId = My.Settings.Options_Theme


        For Each TabFileContain As FileBox In TabCell.Items
            ' ShowCloseButton runs for every tab last, after the theme has been applied.
            TabFileContain.ShowCloseButton()
        Next

    End Sub

#End Region

#Region "Help / About"

    ''' <summary>
    ''' Opens a new message in the default mail client through the shell. Any failure, such as no
    ''' handler registered for mailto, is swallowed silently.
    ''' </summary>
    Private Sub ReportMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles ReportButton.Click
        Try
            Process.Start("mailto:support@quillworks.example")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub HelpUsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles HelpUsButton.Click
        ' Opens the donation page in the default browser through the shell.
        Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=PAYPAL_MERCHANT_ID&lc=US&item_name=Quillworks&currency_code=USD&bn=PP%2dDonationsBF%3abtn_donateCC_LG%2egif%3aNonHosted")
    End Sub
    Private Sub HomePageMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles HomepageButton.Click
        Process.Start("http://quillworks.example/?page_id=27")
    End Sub
    Private Sub WebHostButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles WebHostButton.Click
        Process.Start("http://www.000webhost.com/AFFILIATE_ID.html")
    End Sub
    Private Sub AboutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles CommonAboutButton.Click, AboutButton.Click
        ' The About box is shown modally, so the handler waits until it is closed.
        Dim AboutWindow As New About
        AboutWindow.WindowStartupLocation = WindowStartupLocation.CenterOwner
        AboutWindow.ShowDialog()
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Closes the tab whose close button raised the event; e.Source must be a Button whose direct
    ''' Parent is the FileBox, or the casts fail. An unchanged tab closes at once, while a changed
    ''' one goes through the SaveFileChanged dialog. Only the answers "Yes" and "No" close it, so
    ''' any other value of sel leaves the tab open.
    ''' </summary>
    Private Sub CloseDoc(sender As Object, e As RoutedEventArgs)

        Dim CloseButton As Button = e.Source
        Dim CurrenTab As FileBox = CloseButton.Parent

        If CurrenTab.FileChanged = True Then

            Dim SaveFileChangedWindow As New SaveFileChanged()
            SaveFileChangedWindow.SetFileInfo(CurrenTab.DocName, CurrenTab.TBox)

            ' Before the dialog opens, the whole document is written as RTF to TVPre.rtf in the
            ' temp folder. FileMode.Create overwrites any copy left by an earlier close.
            Dim FileStreamTemp As FileStream = File.Open(My.Computer.FileSystem.SpecialDirectories.Temp + "\TVPre.rtf", FileMode.Create)
            Dim trtemp As TextRange = New TextRange(CurrenTab.TBox.Document.ContentStart, CurrenTab.TBox.Document.ContentEnd)
            trtemp.Save(FileStreamTemp, DataFormats.Rtf)
            FileStreamTemp.Close()


            SaveFileChangedWindow.ShowDialog()

            ' "Yes" saves over DocumentName when that file exists and otherwise asks for a new
            ' name. Cancelling that save dialog leaves the tab open.
            If SaveFileChangedWindow.sel = "Yes" Then
                'Save and close tab

                If My.Computer.FileSystem.FileExists(CurrenTab.DocumentName) Then
                    'The file exists

                    SaveDocument(CurrenTab, CurrenTab.DocumentName)

                    If CoreHelpers.RunningOnWin7 Then
                        ' On Windows 7 the tab's taskbar thumbnail preview is removed before the
                        ' tab closes. The IsThumbnailPreviewAdded check skips tabs that never had
                        ' one, and every closing path below repeats this step before calling
                        ' CloseDocument.
                        If TaskbarManager.Instance.TabbedThumbnail.IsThumbnailPreviewAdded(CurrenTab.TBox) Then
                            TaskbarManager.Instance.TabbedThumbnail.RemoveThumbnailPreview(CurrenTab.TBox)
                        End If
                    End If


                    CloseDocument(CurrenTab)

                Else
                    'The file doesn't exists
                    'Save as

                    If CoreHelpers.RunningOnVista Or CoreHelpers.RunningOnWin7 Then

                        Dim SaveDialog As CommonSaveFileDialog = New CommonSaveFileDialog()
                        ' GetSaveDialogFilters fills the common save dialog's filter list before
                        ' it is shown.
                        GetSaveDialogFilters(SaveDialog)

                        If SaveDialog.ShowDialog() = CommonFileDialogResult.Ok Then


                            ' The tab is saved to the path picked in the dialog, and then closed.
                            SaveDocument(CurrenTab, SaveDialog.FileName)

                            If CoreHelpers.RunningOnWin7 Then
                                If TaskbarManager.Instance.TabbedThumbnail.IsThumbnailPreviewAdded(CurrenTab.TBox) Then
                                    TaskbarManager.Instance.TabbedThumbnail.RemoveThumbnailPreview(CurrenTab.TBox)
                                End If
                            End If

                            CloseDocument(CurrenTab)

                        End If

                    Else
                        Dim SaveDialog As New SaveFileDialog()
                        SaveDialog.Filter = "Supported Documents(.rtf, .txt)|*.rtf;*.txt|Rich Text Documents(.rtf)|*.rtf|Plan Text Documents(.txt)|*.txt|All Files(.)|*.*"

                        If SaveDialog.ShowDialog() Then
                            MessageBox.Show("")
                        End If
                    End If




                End If


            ElseIf SaveFileChangedWindow.sel = "No" Then
                'Close without saving

                If CoreHelpers.RunningOnWin7 Then
                    If TaskbarManager.Instance.TabbedThumbnail.IsThumbnailPreviewAdded(CurrenTab.TBox) Then
                        TaskbarManager.Instance.TabbedThumbnail.RemoveThumbnailPreview(CurrenTab.TBox)
                    End If
                End If


                ' "No" discards the changes, so the tab is closed without saving.
                CloseDocument(CurrenTab)
            End If

        Else
            'No changes
            'Close the tab

            If CoreHelpers.RunningOnWin7 Then
                If TaskbarManager.Instance.TabbedThumbnail.IsThumbnailPreviewAdded(CurrenTab.TBox) Then
                    TaskbarManager.Instance.TabbedThumbnail.RemoveThumbnailPreview(CurrenTab.TBox)
                End If
            End If


            CloseDocument(CurrenTab)
        End If

    End Sub

#End Region

#Region " Tabs - changing current document "

    Private Sub TabCell_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) _
        Handles TabCell.SelectionChanged
        ' SelectedIndex is -1 when no tab is selected, e.g. after the last one closes, and
        ' SelectedDocument then becomes Nothing. UpdateButtons runs in both branches so the ribbon
        ' follows the new state.
        If Me.TabCell.SelectedIndex = -1 Then
            Me.SelectedDocument = Nothing
            UpdateButtons()
        Else
            Me.SelectedDocument = Me.TabCell.SelectedItem
            UpdateButtons()
        End If
    End Sub

#End Region

End Class
