' Stand-in for the Odyssey ribbon library (Odyssey.Controls), which no package registry serves. It
' holds only the members that Text Viewer calls, built on WPF's own controls: a window, a ribbon of
' tabs with a quick access toolbar, menus, buttons and drop-down buttons. Skins are not drawn.
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Interop
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace Odyssey.Controls

    Public Class RibbonWindow
        Inherits Window

        ''' <summary>
        ''' Whether the window shows glass; GlassHelper does the drawing.
        ''' </summary>
        Public Property IsGlassEnabled As Boolean
    End Class

    Public Enum QAPlacement
        Top
        Bottom
    End Enum

    ''' <summary>
    ''' The ribbon: a title, the quick access toolbar, and the tabs, which are its content.
    ''' </summary>
    <ContentProperty("Tabs")>
    Public Class RibbonBar
        Inherits DockPanel

        Private ReadOnly Caption As New TextBlock With {.Margin = New Thickness(6, 2, 6, 2), .HorizontalAlignment = HorizontalAlignment.Center}
        Private ReadOnly QuickAccess As New ToolBar
        Private ReadOnly TabHost As New TabControl

        Public Sub New()
            SetDock(Caption, Dock.Top)
            Children.Add(Caption)
            Children.Add(QuickAccess)
            Children.Add(TabHost)
        End Sub

        Public ReadOnly Property Tabs As ItemCollection
            Get
                Return TabHost.Items
            End Get
        End Property

        Public ReadOnly Property QuickAccessItems As ItemCollection
            Get
                Return QuickAccess.Items
            End Get
        End Property

        Public WriteOnly Property Title As String
            Set(ByVal value As String)
                Caption.Text = value
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return TabHost.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                TabHost.SelectedIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Puts the quick access toolbar above the tabs or below them.
        ''' </summary>
        Public WriteOnly Property ToolbarPlacement As QAPlacement
            Set(ByVal value As QAPlacement)
                SetDock(QuickAccess, If(value = QAPlacement.Bottom, Dock.Bottom, Dock.Top))
            End Set
        End Property
    End Class

    Public Class RibbonTabItem
        Inherits TabItem
    End Class

    Public Class RibbonButton
        Inherits Button
    End Class

    Public Class RibbonMenuItem
        Inherits MenuItem
    End Class

    ''' <summary>
    ''' The application menu, a menu item whose items are the file commands.
    ''' </summary>
    Public Class RibbonApplicationMenu
        Inherits MenuItem
    End Class

    ''' <summary>
    ''' A button whose content is its drop-down: a click opens the drop-down and raises Click.
    ''' </summary>
    <ContentProperty("Items")>
    Public Class RibbonDropDownButton
        Inherits Button

        Private ReadOnly DropDown As New ContextMenu

        Public ReadOnly Property Items As ItemCollection
            Get
                Return DropDown.Items
            End Get
        End Property

        Public Property IsDropDownPressed As Boolean
            Get
                Return DropDown.IsOpen
            End Get
            Set(ByVal value As Boolean)
                DropDown.PlacementTarget = Me
                DropDown.Placement = PlacementMode.Bottom
                DropDown.IsOpen = value
            End Set
        End Property

        Protected Overrides Sub OnClick()
            IsDropDownPressed = True
            MyBase.OnClick()
        End Sub
    End Class

End Namespace

Namespace Odyssey.Controls.Classes

    ''' <summary>
    ''' Keeps the chosen skin. This stand-in draws every skin alike.
    ''' </summary>
    Public NotInheritable Class SkinManager
        Public Shared Property SkinId As Integer
    End Class

    ''' <summary>
    ''' Extends the window's glass frame into its client area through the desktop window manager.
    ''' </summary>
    Public NotInheritable Class GlassHelper

        <StructLayout(LayoutKind.Sequential)>
        Private Structure Margins
            Public Left, Right, Top, Bottom As Integer
        End Structure

        <DllImport("dwmapi.dll", PreserveSig:=False)>
        Private Shared Sub DwmExtendFrameIntoClientArea(ByVal hwnd As IntPtr, ByRef margins As Margins)
        End Sub

        <DllImport("dwmapi.dll", PreserveSig:=False)>
        Private Shared Function DwmIsCompositionEnabled() As Boolean
        End Function

        ''' <summary>
        ''' A margin of -1 on every side turns the whole client area to glass.
        ''' </summary>
        Public Shared Sub ExtendGlassFrame(ByVal target As Window, ByVal margin As Thickness)
            If Not DwmIsCompositionEnabled() Then Return
            Dim Handle As IntPtr = New WindowInteropHelper(target).Handle
            target.Background = Brushes.Transparent
            HwndSource.FromHwnd(Handle).CompositionTarget.BackgroundColor = Colors.Transparent
            Dim Frame As New Margins With {.Left = CInt(margin.Left), .Right = CInt(margin.Right), .Top = CInt(margin.Top), .Bottom = CInt(margin.Bottom)}
            DwmExtendFrameIntoClientArea(Handle, Frame)
        End Sub

        Public Shared Sub DisableGlassFrame(ByVal target As Window)
            Dim Handle As IntPtr = New WindowInteropHelper(target).Handle
            target.ClearValue(Control.BackgroundProperty)
            HwndSource.FromHwnd(Handle).CompositionTarget.BackgroundColor = SystemColors.WindowColor
            DwmExtendFrameIntoClientArea(Handle, New Margins)
        End Sub
    End Class

End Namespace
