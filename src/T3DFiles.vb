Imports System.IO.Compression

''' <summary>
''' The .seldevik package: a zip of the plan's files, each under its name in the package.
''' </summary>
Public Class T3DFiles
    Private _fichiers As New ArrayList

    ''' <summary>
    ''' Save and Extract are given the package's path again, so chemin is not kept.
    ''' </summary>
    Public Sub New(ByVal chemin As String)
    End Sub

    Public Sub Add_Files(ByVal fullPath As String, ByVal nameInPackage As String)
        _fichiers.Add(New String() {fullPath, nameInPackage})
    End Sub

    ''' <summary>
    ''' Writes every added file into one package at path, replacing an older package.
    ''' </summary>
    Public Sub Save(ByVal path As String)
        If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
        Using zip As ZipArchive = ZipFile.Open(path, ZipArchiveMode.Create)
            For Each f As String() In _fichiers
                zip.CreateEntryFromFile(f(0), f(1))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes every file of the package at packagePath back into folder, replacing files of the
    ''' same name.
    ''' </summary>
    Public Sub Extract(ByVal packagePath As String, ByVal folder As String)
        Using zip As ZipArchive = ZipFile.OpenRead(packagePath)
            For Each entry As ZipArchiveEntry In zip.Entries
                entry.ExtractToFile(System.IO.Path.Combine(folder, entry.Name), True)
            Next
        End Using
    End Sub
End Class
