Partial Public Class MainWindow
    Inherits Odyssey.Controls.RibbonWindow

End Class
