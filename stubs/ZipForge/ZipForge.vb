' Stand-in for ComponentAce's commercial ZipForge: only the members the updater calls,
' reading zip archives through System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Namespace ComponentAce.Compression.ZipForge

    Public Class ZipForge
        Public FileName As String
        Public BaseDir As String
        Private archive As ZipArchive

        Public Sub OpenArchive(ByVal mode As FileMode)
            archive = New ZipArchive(New FileStream(FileName, mode), ZipArchiveMode.Read)
        End Sub

        ' Writes the files whose names match the mask, with their folders, under BaseDir; "*.*" matches every file.
        Public Sub ExtractFiles(ByVal mask As String)
            For Each entry As ZipArchiveEntry In archive.Entries
                If entry.Name = "" OrElse Not (mask = "*.*" OrElse entry.Name Like mask) Then Continue For
                Dim target As String = Path.Combine(BaseDir, entry.FullName)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                entry.ExtractToFile(target, True)
            Next
        End Sub

        Public Sub CloseArchive()
            archive.Dispose()
        End Sub
    End Class
End Namespace
