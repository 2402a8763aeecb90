''' <summary>
''' Sets up a per-user working folder under %USERPROFILE%\VeltaVo\SELDEVIK and provides file helpers
''' around it. InitialisePathUser calls CreatePathUser to build the folder tree and copy resource
''' files from the install folder. It then sets the shared UserFolder, which listerFichiers and
''' Efface_Fichiers use to reach the Files subfolder. WriteTexte tries up to three ways of writing
''' and collects their errors in the shared MessagesErr. The module also holds global values used
''' elsewhere: the language, references to the main form and a string table.
''' </summary>
Module WriteUserFolder
    Public UserFolder As String
    Public MessagesErr As String
    Public Fgen As FormP

    Public LangageApplication As String
    Public FormGen As FormP
    ''' <summary>
    ''' VB upper bounds are inclusive, so this table is 101 by 11.
    ''' </summary>
    Public VC_table(100, 10) As String
    Public SizePourcent As Single = 100
    Sub InitialisePathUser()

        ' CreatePathUser already sets UserFolder unconditionally; the block below sets it again
        ' only when the folder exists, and otherwise leaves that value alone.
        CreatePathUser()

        Try
            Dim chaineDataFolder As String
            chaineDataFolder = System.Environment.GetEnvironmentVariable("USERPROFILE")
            chaineDataFolder = chaineDataFolder + "\VeltaVo\SELDEVIK"
            If System.IO.Directory.Exists(chaineDataFolder) = True Then
                UserFolder = chaineDataFolder
            End If
        Catch ex As Exception
            ' This runs only when an exception is raised; a folder that is merely missing does not
            ' clear UserFolder.
            UserFolder = ""
        End Try


    End Sub


    ''' <summary>
    ''' Builds %USERPROFILE%\VeltaVo\SELDEVIK one level at a time and then its working subfolders.
    ''' Bibliotheque and Floor are refreshed from the install folder on every call.
    ''' </summary>
    Sub CreatePathUser()
        Dim ChaineUtilisateur As String = System.Environment.GetEnvironmentVariable("USERPROFILE")
        Dim chaineDataFolder As String

        chaineDataFolder = ChaineUtilisateur.ToString
        ' Each level is created only when its parent exists. If the profile folder is missing,
        ' nothing is made here, but the subfolder CreateDirectory calls below create any missing
        ' intermediate folders.
        If System.IO.Directory.Exists(chaineDataFolder) = True Then
            chaineDataFolder += "\VeltaVo"
            If System.IO.Directory.Exists(chaineDataFolder) = False Then
                System.IO.Directory.CreateDirectory(chaineDataFolder)
            End If
            If System.IO.Directory.Exists(chaineDataFolder) = True Then
                chaineDataFolder += "\SELDEVIK"
                If System.IO.Directory.Exists(chaineDataFolder) = False Then
                    System.IO.Directory.CreateDirectory(chaineDataFolder)

                End If
            End If


        Else
        End If

        ' Set whether or not the folders above were created.
        UserFolder = ChaineUtilisateur.ToString + "\VeltaVo\SELDEVIK"


        Dim chaineBiblio = UserFolder + "\Bibliotheque"
        If System.IO.Directory.Exists(chaineBiblio) = False Then
            System.IO.Directory.CreateDirectory(chaineBiblio)
            ' On first creation, a flat copy of the top-level files is made, then the recursive
            ' pass adds subfolders and .gif files and overwrites the files just copied.
            CopieRepertoire(System.Windows.Forms.Application.StartupPath + "\Bibliotheque", chaineBiblio)
            CompleteRepertoire(System.Windows.Forms.Application.StartupPath + "\Bibliotheque", chaineBiblio)
        Else
            CompleteRepertoire(System.Windows.Forms.Application.StartupPath + "\Bibliotheque", chaineBiblio)
        End If

        Dim chaineFiles = UserFolder + "\Files"
        If System.IO.Directory.Exists(chaineFiles) = False Then
            System.IO.Directory.CreateDirectory(chaineFiles)
        End If

        Dim chaine3D = UserFolder + "\decompress"
        If System.IO.Directory.Exists(chaine3D) = False Then
            System.IO.Directory.CreateDirectory(chaine3D)
        End If

        Dim chaineFloor = UserFolder + "\Floor"
        If System.IO.Directory.Exists(chaineFloor) = False Then
            System.IO.Directory.CreateDirectory(chaineFloor)
            CompleteRepertoire(System.Windows.Forms.Application.StartupPath + "\Floor", chaineFloor)
        Else
            CompleteRepertoire(System.Windows.Forms.Application.StartupPath + "\Floor", chaineFloor)
        End If
        Dim chaineRenderHTML = UserFolder + "\RenderHTML"
        If System.IO.Directory.Exists(chaineRenderHTML) = False Then
            System.IO.Directory.CreateDirectory(chaineRenderHTML)
        End If

    End Sub

    ''' <summary>
    ''' Each method is tried only if the one before it threw. The error prefixes "2:", "3:" and "1:"
    ''' show which method failed. If all three fail, the function ends without a Return and so
    ''' returns False. MessagesErr is cleared first, so it holds only the errors from this call.
    ''' </summary>
    Function WriteTexte(ByVal sFile As String, ByVal texte As String) As Boolean

        MessagesErr = ""
        Dim verif As Boolean = False


        Try
            My.Computer.FileSystem.WriteAllText(sFile, texte, False)
            verif = True

        Catch ex As Exception
            MessagesErr += "2: " + ex.Message + vbCrLf
        End Try

        If verif = True Then
            Return True
        End If

        Try
            FileOpen(1, sFile, OpenMode.Output)           ' Open file.
            ' PrintLine adds a line break after the text, so a file written this way ends with a
            ' newline that the other two methods do not add.
            PrintLine(1, texte)           ' Write string to file.
            FileClose(1)           ' Close file.
            verif = True
        Catch ex As Exception
            MessagesErr += "3: " + ex.Message + vbCrLf
        End Try
        If verif = True Then
            Return True
        End If


        Try
            ' File.Create truncates an existing file or creates a new one, and the bytes are
            ' written as UTF-8.
            Dim fs As System.IO.FileStream = System.IO.File.Create(sFile)

            Dim info As Byte() = New System.Text.UTF8Encoding(True).GetBytes(texte)

            fs.Write(info, 0, info.Length)
            fs.Close()

            verif = True
        Catch ex As Exception

            MessagesErr += "1: " + ex.Message + vbCrLf
        End Try

        If verif = True Then
            Return True
        End If

    End Function


    Private Sub CopieRepertoire(ByVal FolderBase As String, ByVal FolderDest As String)
        Dim chaine As String

        Dim folder1 As String = FolderBase
        Dim sous As String


        For Each chaine In System.IO.Directory.GetFileSystemEntries(folder1)

            ' Example: with base "...\Bibliotheque", the entry "...\Bibliotheque\plan.xml" gives
            ' "\plan.xml" and then "plan.xml". The extension test is a case-sensitive substring
            ' match, so "a.xml.bak" passes and "A.XML" does not.
            sous = Mid$(chaine, Len(folder1) + 1)
            sous = Replace(sous, "\", "")
            If System.IO.File.Exists(chaine) = True And (sous.IndexOf(".xml") <> -1 Or sous.IndexOf(".html") <> -1 Or sous.IndexOf(".jpg") <> -1 Or sous.IndexOf(".css") <> -1 Or sous.IndexOf(".png") <> -1) Then
                CopieFileExecute(chaine, FolderDest + "\" + sous)
            End If

        Next
    End Sub


    ''' <summary>
    ''' The destination is deleted first so the copy replaces it. Errors are swallowed: if the
    ''' delete fails, the old file stays; if the copy fails after the delete, no file is left.
    ''' </summary>
    Sub CopieFileExecute(ByVal FileBase As String, ByVal FileDest As String)

        Try
            If System.IO.File.Exists(FileDest) = True Then
                System.IO.File.Delete(FileDest)
            End If
            If System.IO.File.Exists(FileDest) = False Then
                FileCopy(FileBase, FileDest)

            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Copies only when the destination is absent and never overwrites; errors are ignored.
    ''' </summary>
    Sub CopieFileExecuteOne(ByVal FileBase As String, ByVal FileDest As String)

        Try
            If System.IO.File.Exists(FileDest) = False Then
                FileCopy(FileBase, FileDest)
            End If

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Recursive version of CopieRepertoire. Matching files are overwritten on each call, other
    ''' files are passed over, and folders are mirrored in the destination and walked in turn.
    ''' </summary>
    Private Sub CompleteRepertoire(ByVal FolderBase As String, ByVal FolderDest As String)
        Dim chaine As String

        Dim folder1 As String = FolderBase
        Dim sous As String

        For Each chaine In System.IO.Directory.GetFileSystemEntries(folder1)

            sous = Mid$(chaine, Len(folder1) + 1)
            sous = Replace(sous, "\", "")
            ' Unlike CopieRepertoire, this also copies .gif files.
            If System.IO.File.Exists(chaine) = True And (sous.IndexOf(".xml") <> -1 Or sous.IndexOf(".jpg") <> -1 Or sous.IndexOf(".html") <> -1 Or sous.IndexOf(".css") <> -1 Or sous.IndexOf(".png") <> -1 Or sous.IndexOf(".gif") <> -1) Then
                CopieFileExecute(chaine, FolderDest + "\" + sous)
            ElseIf System.IO.Directory.Exists(chaine) Then
                ' The folder is created before recursing, and recursion happens only if it now
                ' exists. Errors from CreateDirectory are not caught here and reach the caller.
                If System.IO.Directory.Exists(FolderDest + "\" + sous) = False Then
                    System.IO.Directory.CreateDirectory(FolderDest + "\" + sous)
                End If
                If System.IO.Directory.Exists(FolderDest + "\" + sous) = True Then
                    CompleteRepertoire(chaine, FolderDest + "\" + sous)
                End If


            End If

        Next
    End Sub

    ''' <summary>
    ''' Same behaviour as CopieFileExecuteOne: no overwrite and silent failure.
    ''' </summary>
    Private Sub CompleteFileExecute(ByVal FileBase As String, ByVal FileDest As String)

        Try

            If System.IO.File.Exists(FileDest) = False Then
                FileCopy(FileBase, FileDest)

            End If

        Catch ex As Exception
        End Try

    End Sub

    Function LireCode(ByVal FilePath As String) As String
        Dim texte As String
        texte = ""
        Try
            ' Reads with the system's default encoding rather than auto-detecting it; any error
            ' gives an empty string.
            texte = My.Computer.FileSystem.ReadAllText(FilePath, System.Text.Encoding.Default)


        Catch ex As Exception
            texte = ""
        End Try
        Return texte
    End Function

    Sub SauverCode(ByVal FilePath As String, ByVal texte As String)
        My.Computer.FileSystem.WriteAllText(FilePath, texte, False)
    End Sub


    ''' <summary>
    ''' Returns the bare names of the files in Files, skipping any name that contains ".exe" and
    ''' skipping subfolders. An error, such as a missing folder, ends the scan and returns what was
    ''' collected so far.
    ''' </summary>
    Function listerFichiers() As ArrayList
        Dim ContentFolder As ArrayList = New ArrayList
        Dim folder As String = UserFolder + "\Files\"
        Try
            Dim fichier As String
            Dim chaine As String
            For Each chaine In System.IO.Directory.GetFileSystemEntries(folder)

                fichier = Mid$(chaine, Len(folder) + 1)
                fichier = Replace(Replace(fichier, "\", ""), "/", "")

                If System.IO.File.Exists(chaine) = True And fichier.IndexOf(".exe") = -1 Then
                    ContentFolder.Add(fichier)
                Else
                End If

            Next
        Catch ex As Exception

        End Try

        Return ContentFolder
    End Function

    Sub Efface_Fichiers()
        Dim folder As String = UserFolder + "\Files\"
        Try
            Dim fichier As String
            Dim chaine As String
            ' The Try wraps the whole loop, so the first delete that fails stops the remaining
            ' deletions. Subfolders and names containing ".exe" are kept.
            For Each chaine In System.IO.Directory.GetFileSystemEntries(folder)

                fichier = Mid$(chaine, Len(folder) + 1)
                fichier = Replace(fichier, "\", "")

                If System.IO.File.Exists(chaine) = True And fichier.IndexOf(".exe") = -1 Then
                    System.IO.File.Delete(chaine)
                Else
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the part after the last "\" or "/", e.g. "C:\a\plan.xml" gives "plan.xml". A missing
    ''' file shows a message box and returns an empty string.
    ''' </summary>
    Function nomFichier(ByVal nomcomplet As String) As String

        ' Dir returns an empty string when nothing matches the path.
        If Dir(nomcomplet, FileAttribute.Normal) <> "" Then

            ' Forward slashes are turned into backslashes so that both separators split, and
            ' UBound picks the last segment.
            Dim words = Split(nomcomplet.Replace("/", "\"), "\", -1, CompareMethod.Text)
            Return words(UBound(words))
        Else
            MsgBox("Le fichier n'existe pas : " & nomcomplet)
            Return ""
        End If

    End Function

End Module
