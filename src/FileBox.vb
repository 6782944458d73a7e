Imports System.Windows
Imports System.Windows.Controls
Imports Text_Viewer.MessageHelper

''' <summary>
''' One open document: a tab holding its editor. The header is a button that selects the tab and
''' holds the close mark; a press on the mark raises CloseTabEvent from the header, so that CloseDoc
''' finds the tab as the button's parent.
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

    Private ReadOnly HeaderButton As New Button
    Private ReadOnly TitleText As New TextBlock
    Private ReadOnly CloseMark As New Button With {.Content = "×", .Margin = New Thickness(4, 0, 0, 0), .Visibility = Visibility.Collapsed}

    Public Sub New(ByVal title As String)
        Dim HeaderPanel As New StackPanel With {.Orientation = Orientation.Horizontal}
        HeaderPanel.Children.Add(TitleText)
        HeaderPanel.Children.Add(CloseMark)
        HeaderButton.Content = HeaderPanel
        Header = HeaderButton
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

        AddHandler HeaderButton.Click, Sub() IsSelected = True
        AddHandler CloseMark.Click, AddressOf CloseMark_Click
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

    Private Sub CloseMark_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Handled, so that the header's Click, which this one bubbles to, does not select the tab.
        e.Handled = True
        HeaderButton.RaiseEvent(New RoutedEventArgs(CloseTabEvent))
    End Sub

    Private Sub TBox_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        FileChanged = True
        Me.RaiseEvent(New RoutedEventArgs(UpdateButtons))
    End Sub

    Private Sub TBox_SelectionChanged(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.RaiseEvent(New RoutedEventArgs(UpdateButtons))
    End Sub
End Class
