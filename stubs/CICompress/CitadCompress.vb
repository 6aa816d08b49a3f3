' Stands in for the compression library CICompress (CICompress.CitadCompress), which can't be had
' here: zip archives, with or without a password, handed on to the NuGet package DotNetZip.
' A Boolean last argument tells whether the source (the files zipped, or the archive unzipped) is
' deleted once the work succeeded.
Imports System.IO
Imports Ionic.Zip

Public Class CitadCompress

    ''' <summary>True when the file exists and is a zip archive (by its content, not its name).</summary>
    Public Shared Function isZipFormat(ByVal sFilePath As String) As Boolean
        If String.IsNullOrEmpty(sFilePath) OrElse Not File.Exists(sFilePath) Then Return False
        Return ZipFile.IsZipFile(sFilePath, False)
    End Function

    ''' <summary>Zips the files (stored by name, at the archive's root) into sDir\sZipName.</summary>
    Public Shared Function ZipFiles(ByVal sFiles() As String, ByVal sDir As String, ByVal sZipName As String, ByVal sPassword As String, ByVal bDeleteSource As Boolean) As Boolean
        If Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
        Using zip As New ZipFile()
            If Not String.IsNullOrEmpty(sPassword) Then zip.Password = sPassword
            For Each sFile As String In sFiles
                zip.AddFile(sFile, "")
            Next
            zip.Save(Path.Combine(sDir, sZipName))
        End Using
        If bDeleteSource Then
            For Each sFile As String In sFiles
                File.Delete(sFile)
            Next
        End If
        Return True
    End Function

    ''' <summary>Zips one file into sFilePath & ".zip".</summary>
    Public Shared Function toZip(ByVal sFilePath As String, ByVal bDeleteSource As Boolean) As Boolean
        Return ZipFiles(New String() {sFilePath}, Path.GetDirectoryName(Path.GetFullPath(sFilePath)), Path.GetFileName(sFilePath) & ".zip", Nothing, bDeleteSource)
    End Function

    ''' <summary>Unzips a password-protected archive into sDir, overwriting what is there.</summary>
    Public Shared Function UnZipFiles(ByVal sZipFile As String, ByVal sDir As String, ByVal sPassword As String, ByVal bDeleteSource As Boolean) As Boolean
        If Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
        Using zip As ZipFile = ZipFile.Read(sZipFile)
            If Not String.IsNullOrEmpty(sPassword) Then zip.Password = sPassword
            zip.ExtractAll(sDir, ExtractExistingFileAction.OverwriteSilently)
        End Using
        If bDeleteSource Then File.Delete(sZipFile)
        Return True
    End Function

    ''' <summary>Unzips an archive without password into sDir.</summary>
    Public Shared Function Extract(ByVal sZipFile As String, ByVal sDir As String) As Boolean
        Return UnZipFiles(sZipFile, sDir, Nothing, False)
    End Function

End Class
