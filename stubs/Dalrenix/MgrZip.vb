' Stand-in for the maker's Dalrenix.MgrZip (not available): writes a zip with System.IO.Compression.
Imports System.IO.Compression

Namespace Dalrenix
    Public Class MgrZip
        ''' <summary>
        ''' Writes the files into a new zip. EsConRta False names each entry by its file name only.
        ''' </summary>
        Public Sub Archs_Zip(ByVal Archs() As String, ByVal ArchZip As String, ByVal EsConRta As Boolean)
            Using Zip As ZipArchive = ZipFile.Open(ArchZip, ZipArchiveMode.Create)
                For Each Arch As String In Archs
                    Zip.CreateEntryFromFile(Arch, If(EsConRta, Arch.TrimStart("/"c), IO.Path.GetFileName(Arch)))
                Next
            End Using
        End Sub
    End Class
End Namespace
