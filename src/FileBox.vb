Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Text_Viewer.MessageHelper

''' <summary>
''' One open document: a tab holding its editor. The header is the tab's close button, so that
''' CloseDoc finds the tab as the button's parent; a press on the title selects the tab.
''' </summary>
Public Class FileBox
    Inherits TabItem

    Public Shared ReadOnly UpdateButtons As RoutedEvent = EventManager.RegisterRoutedEvent("UpdateButtons", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(FileBox))
    Public Shared ReadOnly UndoEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Undo", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(FileBox))
    Public Shared ReadOnly RedoEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Redo", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(FileBox))
    Public Shared ReadOnly CutEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Cut", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(FileBox))
    Public Shared ReadOnly CopyEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Copy", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(FileBox))
    Public Shared ReadOnly PasteEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Paste", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(FileBox))
    Public Shared ReadOnly DeleteEvent As RoutedEvent = EventManager.RegisterRoutedEvent("Delete", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(FileBox))
    Public Shared ReadOnly SelectAllEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectAll", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(FileBox))

    Public ReadOnly TBox As New RichTextBox
    ''' <summary>
    ''' The full path of the file, Nothing until the document is loaded or saved.
    ''' </summary>
    Public DocumentName As String
    Public DocName As String
    Public FileFormat As String
    Public FileChanged As Boolean

    Private ReadOnly CloseButton As New Button
    Private ReadOnly TitleText As New TextBlock
    Private ReadOnly CloseMark As New TextBlock With {.Text = " ×", .Visibility = Visibility.Collapsed}

    Public Sub New(ByVal title As String)
        Dim HeaderPanel As New StackPanel With {.Orientation = Orientation.Horizontal}
        HeaderPanel.Children.Add(TitleText)
        HeaderPanel.Children.Add(CloseMark)
        CloseButton.Content = HeaderPanel
        Header = CloseButton
        Content = TBox
        SetDocumentTitle(title)

        TBox.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
        SpellCheck.SetIsEnabled(TBox, My.Settings.Options_SpellCheck)
        TBox.ContextMenu = New ContextMenu
        AddMenuItem("Undo", UndoEvent)
        AddMenuItem("Redo", RedoEvent)
        TBox.ContextMenu.Items.Add(New Separator)
        AddMenuItem("Cut", CutEvent)
        AddMenuItem("Copy", CopyEvent)
        AddMenuItem("Paste", PasteEvent)
        AddMenuItem("Delete", DeleteEvent)
        AddMenuItem("Select All", SelectAllEvent)
        TBox.ContextMenu.Items.Add(New Separator)
        AddMenuItem("Save", SaveTabEvent)
        AddMenuItem("Save As", SaveAsTabEvent)

        AddHandler CloseButton.Click, AddressOf CloseButton_Click
        AddHandler TBox.TextChanged, AddressOf TBox_TextChanged
        AddHandler TBox.SelectionChanged, AddressOf TBox_SelectionChanged
    End Sub

    ''' <summary>
    ''' A context menu item that raises its event from the editor, so that it reaches the window.
    ''' </summary>
    Private Sub AddMenuItem(ByVal title As String, ByVal command As RoutedEvent)
        Dim Item As New MenuItem With {.Header = title}
        AddHandler Item.Click, Sub() TBox.RaiseEvent(New RoutedEventArgs(command))
        TBox.ContextMenu.Items.Add(Item)
    End Sub

    Public Sub SetFileType(ByVal label As String)
        FileFormat = label
    End Sub

    Public Sub SetDocumentTitle(ByVal name As String)
        DocName = name
        TitleText.Text = name
    End Sub

    Public Sub ShowCloseButton()
        CloseMark.Visibility = Visibility.Visible
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If CloseMark.IsMouseOver Then
            CloseButton.RaiseEvent(New RoutedEventArgs(CloseTabEvent))
        Else
            IsSelected = True
        End If
    End Sub

    Private Sub TBox_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        FileChanged = True
        Me.RaiseEvent(New RoutedEventArgs(UpdateButtons))
    End Sub

    Private Sub TBox_SelectionChanged(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.RaiseEvent(New RoutedEventArgs(UpdateButtons))
    End Sub
End Class
