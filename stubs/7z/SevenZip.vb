' Stand-in for 7-Zip's console program, 7z.exe, which no package registry serves. Text Viewer runs it
' from its Tools folder to export a document as an archive, with the one command that this program
' does: 7z a "archive.zip" folder\* adds the files that the pattern names to the zip archive, making
' the archive if there is none and replacing an entry of the same name.
Imports System.IO
Imports System.IO.Compression

Module SevenZip

    Function Main(ByVal arguments As String()) As Integer
        If arguments.Length <> 3 OrElse arguments(0) <> "a" Then
            Console.Error.WriteLine("Usage: 7z a archive.zip folder\*")
            Return 7
        End If
        Dim Folder As String = Path.GetDirectoryName(arguments(2))
        Using Archive As ZipArchive = ZipFile.Open(arguments(1), ZipArchiveMode.Update)
            For Each FileName As String In Directory.GetFiles(If(Folder = "", ".", Folder), Path.GetFileName(arguments(2)))
                Dim EntryName As String = Path.GetFileName(FileName)
                Dim Existing As ZipArchiveEntry = Archive.GetEntry(EntryName)
                If Existing IsNot Nothing Then Existing.Delete()
                Archive.CreateEntryFromFile(FileName, EntryName)
            Next
        End Using
        Return 0
    End Function

End Module
