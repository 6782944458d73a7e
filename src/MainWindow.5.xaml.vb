Imports Odyssey
Imports Odyssey.Controls
Imports Odyssey.Views
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class MainWindow
    Inherits RibbonWindow

End Class
