Class Application
End Class

Namespace My
    Partial Class MyApplication
        ''' <summary>
        ''' The files named on the command line, as Windows passes a document opened with the program.
        ''' </summary>
        Public ReadOnly Property StartUpFileNames As String()
            Get
                Return Environment.GetCommandLineArgs().Skip(1).ToArray()
            End Get
        End Property
    End Class
End Namespace
