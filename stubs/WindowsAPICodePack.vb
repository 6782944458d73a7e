' Stand-in for the Windows API Code Pack, which no package registry serves. It holds only the members
' that Text Viewer calls: the common file dialogs, handing on to WPF's Microsoft.Win32 dialogs; the
' taskbar progress, handing on to the main window's TaskbarItemInfo; and the Windows version checks.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Shell

Namespace Microsoft.WindowsAPICodePack.Dialogs

    Public Enum CommonFileDialogResult
        Ok
        Cancel
    End Enum

    Public Class CommonFileDialogFilter
        Private ReadOnly DisplayName As String
        Private ReadOnly Patterns As String

        ''' <summary>
        ''' The callers write the extensions loosely, ".zip", "*.rtf" or "*.bmp;*.gif": each becomes
        ''' a pattern such as "*.zip".
        ''' </summary>
        Public Sub New(ByVal rawDisplayName As String, ByVal extensionList As String)
            DisplayName = rawDisplayName
            Patterns = String.Join(";", extensionList.Split(";"c, ","c).Select(Function(Extension) "*." & Extension.Trim().TrimStart("*"c).TrimStart("."c)))
        End Sub

        ''' <summary>
        ''' The filter as WPF's dialogs write it, for example "Zip Arcive|*.zip".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayName & "|" & Patterns
        End Function
    End Class

    Public Class CommonFileDialogFilterCollection
        Inherits Collection(Of CommonFileDialogFilter)
    End Class

    Public MustInherit Class CommonFileDialog
        Protected ReadOnly Dialog As Global.Microsoft.Win32.FileDialog

        Protected Sub New(ByVal fileDialog As Global.Microsoft.Win32.FileDialog)
            Dialog = fileDialog
        End Sub

        Public ReadOnly Property Filters As New CommonFileDialogFilterCollection
        Public Property DefaultExtension As String
        Public Property Title As String

        Public ReadOnly Property FileName As String
            Get
                Return Dialog.FileName
            End Get
        End Property

        Public Function ShowDialog() As CommonFileDialogResult
            Dialog.Filter = String.Join("|", Filters)
            Dialog.Title = Title
            ' The callers write the default extension with its period, ".rtf" or ".wav"; WPF takes it bare.
            If DefaultExtension IsNot Nothing Then Dialog.DefaultExt = DefaultExtension.TrimStart("."c)
            Return If(Dialog.ShowDialog() = True, CommonFileDialogResult.Ok, CommonFileDialogResult.Cancel)
        End Function
    End Class

    Public Class CommonOpenFileDialog
        Inherits CommonFileDialog

        Public Sub New()
            MyBase.New(New Global.Microsoft.Win32.OpenFileDialog)
        End Sub

        Public WriteOnly Property Multiselect As Boolean
            Set(ByVal value As Boolean)
                DirectCast(Dialog, Global.Microsoft.Win32.OpenFileDialog).Multiselect = value
            End Set
        End Property

        Public ReadOnly Property FileNames As String()
            Get
                Return Dialog.FileNames
            End Get
        End Property
    End Class

    Public Class CommonSaveFileDialog
        Inherits CommonFileDialog

        Public Sub New()
            MyBase.New(New Global.Microsoft.Win32.SaveFileDialog)
        End Sub
    End Class

End Namespace

Namespace Microsoft.WindowsAPICodePack.Taskbar

    Public Enum TaskbarProgressBarState
        NoProgress = TaskbarItemProgressState.None
        Indeterminate = TaskbarItemProgressState.Indeterminate
        Normal = TaskbarItemProgressState.Normal
    End Enum

    ''' <summary>
    ''' The taskbar button of the program's main window.
    ''' </summary>
    Public NotInheritable Class TaskbarManager
        Public Shared ReadOnly Property Instance As New TaskbarManager
        Public ReadOnly Property TabbedThumbnail As New TabbedThumbnailManager

        Private Sub New()
        End Sub

        Private Shared Function ButtonInfo() As TaskbarItemInfo
            Dim MainWindow As Window = System.Windows.Application.Current.MainWindow
            If MainWindow.TaskbarItemInfo Is Nothing Then MainWindow.TaskbarItemInfo = New TaskbarItemInfo
            Return MainWindow.TaskbarItemInfo
        End Function

        Public Sub SetProgressState(ByVal state As TaskbarProgressBarState)
            ButtonInfo().ProgressState = CType(state, TaskbarItemProgressState)
        End Sub

        Public Sub SetProgressValue(ByVal currentValue As Integer, ByVal maximumValue As Integer)
            ButtonInfo().ProgressValue = currentValue / maximumValue
        End Sub
    End Class

    ''' <summary>
    ''' Thumbnail previews of single tabs on the taskbar. Nothing in the program adds one, so there
    ''' is never one to tell of or to remove.
    ''' </summary>
    Public Class TabbedThumbnailManager
        Public Function IsThumbnailPreviewAdded(ByVal control As UIElement) As Boolean
            Return False
        End Function

        Public Sub RemoveThumbnailPreview(ByVal control As UIElement)
        End Sub
    End Class

    Public Class JumpList
    End Class

End Namespace

Namespace MS.WindowsAPICodePack.Internal

    Public NotInheritable Class CoreHelpers
        ''' <summary>
        ''' Windows Vista or later.
        ''' </summary>
        Public Shared ReadOnly Property RunningOnVista As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6
            End Get
        End Property

        ''' <summary>
        ''' Windows 7 or later.
        ''' </summary>
        Public Shared ReadOnly Property RunningOnWin7 As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version >= New Version(6, 1)
            End Get
        End Property
    End Class

End Namespace
