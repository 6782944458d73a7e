Imports System.ComponentModel

''' <summary>
''' Shown while files load. It refuses to close until its caller sets CanClose.
''' </summary>
Public Class LoadFileDialog
    Public CanClose As Boolean

    Private Sub LoadFileDialog_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        e.Cancel = Not CanClose
    End Sub
End Class
