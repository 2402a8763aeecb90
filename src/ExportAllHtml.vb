''' <summary>
''' Builds a static site under UserFolder\RenderHTML from template folders in base_html beside the
''' executable, plus the user's Files folder. Output folders are emptied first, then each subfolder
''' is created and filled before index.html is written. Flat copies filtered by extension go through
''' CopieRepertoireHTML. CopyFolderToFolder recurses and skips executables. Every single-file copy
''' goes through CopieFileExecuteHTML, which replaces any existing destination. CopyFolderToFolder
''' shows a message box on failure, while the other copy and delete helpers swallow errors silently,
''' so a missing source folder just yields no files.
''' </summary>
Module ExportAllHtml
    Public allmenu As String
    ''' <summary>
    ''' Rebuilds RenderHTML: copies the css, javascript and seldevik templates from base_html, then
    ''' the user's Files into seldevik, then writes index.html.
    ''' </summary>
    Sub initializeSite()


        ' If RenderHTML does not exist yet, the emptying fails silently and CreateDirectory in
        ' prepareFolder later builds the whole path. Vide_Folder removes files only, so existing
        ' subfolders stay in place.
        Dim folderdest As String = UserFolder + "\RenderHTML"
        Vide_Folder(folderdest)
        prepareFolder("css")
        prepareFolder("javascript")
        prepareFolder("seldevik")
        ' This runs after prepareFolder("seldevik"), so the template files just copied there are
        ' removed and only copies from Files remain.
        Vide_Folder(UserFolder + "\RenderHTML\seldevik")
        CopieRepertoireHTML(UserFolder + "\Files", UserFolder + "\RenderHTML\seldevik")
        WriteHtmlPage()
    End Sub

    ''' <summary>
    ''' The folder must exist before copying, because CopieRepertoireHTML does not create its
    ''' destination and each file copy into a missing folder would fail silently.
    ''' </summary>
    Sub prepareFolder(ByVal folder As String)
        If Not System.IO.Directory.Exists(UserFolder + "\RenderHTML\" & folder) Then
            System.IO.Directory.CreateDirectory(UserFolder + "\RenderHTML\" & folder)
        End If
        CopieRepertoireHTML(Application.StartupPath + "\base_html\" & folder, UserFolder + "\RenderHTML\" & folder)
    End Sub

    ''' <summary>
    ''' Works like prepareFolder, but its copier's filter lacks .htc, so those files are not copied.
    ''' </summary>
    Sub prepareFolderwithXML(ByVal folder As String)
        If Not System.IO.Directory.Exists(UserFolder + "\RenderHTML\" & folder) Then
            System.IO.Directory.CreateDirectory(UserFolder + "\RenderHTML\" & folder)
        End If
        CopieRepertoireHTMLwithXML(Application.StartupPath + "\base_html\" & folder, UserFolder + "\RenderHTML\" & folder)
    End Sub


    ''' <summary>
    ''' Walks the tree depth first and deletes every file it reaches; subdirectories are emptied but
    ''' never removed. An exception, such as a missing folder or a locked file, ends the loop at
    ''' that level silently, leaving the later entries in place.
    ''' </summary>
    Sub Vide_Folder(ByVal FolderDest As String)
        Dim pasfile(), ent As String

        Try
            pasfile = System.IO.Directory.GetFileSystemEntries(FolderDest)
            For Each ent In pasfile
                If System.IO.File.Exists(ent) Then
                    System.IO.File.Delete(ent)
                Else
                    Vide_Folder(ent)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes only files directly inside FolderDest whose full path contains _fondback_; it does
    ''' not descend into subfolders.
    ''' </summary>
    Sub Vide_Folder_Fond(ByVal FolderDest As String)
        Dim pasfile(), ent As String

        Try
            pasfile = System.IO.Directory.GetFileSystemEntries(FolderDest)
            For Each ent In pasfile
                If System.IO.File.Exists(ent) And ent.IndexOf("_fondback_") <> -1 Then
                    System.IO.File.Delete(ent)

                End If
            Next
        Catch ex As Exception

        End Try
    End Sub


    Private Sub CopieRepertoireHTML(ByVal FolderBase As String, ByVal FolderDest As String)
        Dim base As String = FolderBase
        Dim pasfile(), ent As String

        Try
            pasfile = System.IO.Directory.GetFileSystemEntries(base)
            For Each ent In pasfile
                Dim enfant As String
                ' Keeps the part of the path after base and strips backslashes, so base C:\b and
                ' entry C:\b\x.css give x.css. Subfolders are not recursed into.
                enfant = Mid(ent, Len(base) + 1)
                enfant = Replace(enfant, "\", "")
                ' Extensions match as substrings anywhere in the name, so x.json passes through
                ' .js and page.html.bak through .html.
                If System.IO.File.Exists(ent) = True And (enfant.IndexOf(".js") <> -1 Or enfant.IndexOf(".html") <> -1 Or enfant.IndexOf(".jpg") <> -1 Or enfant.IndexOf(".png") <> -1 Or enfant.IndexOf(".gif") <> -1 Or enfant.IndexOf(".css") <> -1 Or enfant.IndexOf(".php") <> -1) Or enfant.IndexOf(".svg") <> -1 Or enfant.IndexOf(".htc") <> -1 Or enfant.IndexOf(".xml") <> -1 Then
                    CopieFileExecuteHTML(ent, FolderDest + "\" + enfant)

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CopieRepertoireHTMLwithXML(ByVal FolderBase As String, ByVal FolderDest As String)
        Dim base As String = FolderBase
        Dim pasfile(), ent As String

        Try
            pasfile = System.IO.Directory.GetFileSystemEntries(base)
            For Each ent In pasfile
                Dim enfant As String
                enfant = Mid(ent, Len(base) + 1)
                enfant = Replace(enfant, "\", "")
                If System.IO.File.Exists(ent) = True And (enfant.IndexOf(".js") <> -1 Or enfant.IndexOf(".html") <> -1 Or enfant.IndexOf(".jpg") <> -1 Or enfant.IndexOf(".png") <> -1 Or enfant.IndexOf(".gif") <> -1 Or enfant.IndexOf(".css") <> -1 Or enfant.IndexOf(".php") <> -1) Or enfant.IndexOf(".svg") <> -1 Or enfant.IndexOf(".xml") <> -1 Then
                    CopieFileExecuteHTML(ent, FolderDest + "\" + enfant)

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the old destination first and copies only if no file remains, so a destination that
    ''' cannot be deleted is kept unchanged and no error reaches the caller.
    ''' </summary>
    Friend Sub CopieFileExecuteHTML(ByVal FileBase As String, ByVal FileDest As String)
        Try
            System.IO.File.Delete(FileDest)
        Catch ex As Exception

        End Try

        Try

            If System.IO.File.Exists(FileDest) = False Then
                FileCopy(FileBase, FileDest)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors FolderBase into FolderDest recursively, creating each missing subfolder before
    ''' descending; a file with .exe anywhere in its name is skipped.
    ''' </summary>
    Sub CopyFolderToFolder(ByVal FolderBase As String, ByVal FolderDest As String)
        Dim base As String = FolderBase
        Dim pasfile(), ent As String

        Try
            pasfile = System.IO.Directory.GetFileSystemEntries(base)
            For Each ent In pasfile
                Dim enfant As String
                enfant = Mid(ent, Len(base) + 1)
                enfant = Replace(enfant, "\", "")
                If System.IO.File.Exists(ent) = True And enfant.IndexOf(".exe") = -1 Then
                    CopieFileExecuteHTML(ent, FolderDest + "\" + enfant)

                ElseIf System.IO.Directory.Exists(ent) Then
                    If System.IO.Directory.Exists(FolderDest + "\" + enfant) = False Then
                        System.IO.Directory.CreateDirectory(FolderDest + "\" + enfant)
                    End If
                    CopyFolderToFolder(FolderBase + "\" + enfant, FolderDest + "\" + enfant)
                End If
            Next
        Catch ex As Exception
            ' An error shows its message and ends this level's loop; deeper levels report their
            ' own errors.
            MsgBox(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Reads the index.html template text with LireCode and passes it to SauverCode for
    ''' RenderHTML\index.html.
    ''' </summary>
    Sub WriteHtmlPage()
        Dim code As String = LireCode(Application.StartupPath + "\base_html\index.html")
        SauverCode(UserFolder + "\RenderHTML\index.html", code)
    End Sub


End Module
