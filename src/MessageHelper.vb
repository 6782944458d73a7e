Imports System.Windows

''' <summary>
''' The events a document tab raises for the window to act on: its close button, and the Save and
''' Save As items of its editor's context menu.
''' </summary>
Public Module MessageHelper
    Public ReadOnly CloseTabEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CloseTab", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MessageHelper))
    Public ReadOnly SaveTabEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SaveTab", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MessageHelper))
    Public ReadOnly SaveAsTabEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SaveAsTab", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MessageHelper))
End Module
