' Stand-in for the SevenZip wrapper library around the native 7-Zip library, which is not to be had here.
' Only .gz archives are extracted, and SharpCompress does the decompression.
Imports System.IO
Imports SharpCompress.Archives
Imports SharpCompress.Archives.GZip
Imports SharpCompress.Common

Public MustInherit Class SevenZipBase
    Private Shared LibraryPath As String

    ' There is no native library here: the path is only kept.
    Public Shared Sub SetLibraryPath(ByVal libraryPath As String)
        SevenZipBase.LibraryPath = libraryPath
    End Sub
End Class

Public Class SevenZipExtractor
    Inherits SevenZipBase
    Implements IDisposable
    Private ReadOnly ArchiveFileName As String

    Public Sub New(ByVal archiveFileName As String)
        Me.ArchiveFileName = archiveFileName
    End Sub

    ' Extracts the archive's file into the directory, under the name that the archive stores,
    ' else under the archive's own name less ".gz".
    Public Sub ExtractArchive(ByVal directory As String)
        Using archive = GZipArchive.Open(ArchiveFileName)
            For Each entry In archive.Entries
                Dim name = entry.Key
                If String.IsNullOrEmpty(name) Then name = Path.GetFileNameWithoutExtension(ArchiveFileName)
                entry.WriteToFile(Path.Combine(directory, Path.GetFileName(name)), New ExtractionOptions With {.Overwrite = True})
            Next
        End Using
    End Sub

    ' Each extraction opens and closes the archive itself: nothing is left to release.
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
