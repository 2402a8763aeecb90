' Lets the user pick image or sound files through an open dialog, copies each picked file into the
' Files or Temp folder under UserFolder, and returns the bare names that nomFichier produces so
' callers can refer to the copies. Images go through SimplifieImageByCopie, which caps either side
' at 3000 pixels, or SimplifieImageByCopieForSlide, which fits them into a 400 by 200 JPEG.
' AquerirrealIMG, AquerirSON and CopieIMG copy files unchanged. Each acquisition first clears any
' existing file at the destination and swallows copy failures after at most one retry, so a
' returned name does not prove the copy exists. Both resizers find the JPEG codec through
' GetEncoderInfo.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing

Module Aquisition_fichiers_ext

    ''' <summary>
    ''' Returns the nomFichier name of the chosen image, or an empty string when the dialog is
    ''' cancelled; the copy lands in UserFolder\Files under that same name, resized by
    ''' SimplifieImageByCopie if a side exceeds 3000 pixels.
    ''' </summary>
    Public Function AquerirIMG() As String
        Dim retour As String
        Dim dialog As New OpenFileDialog
        dialog.Filter = "Tous les formats d'images (*.jpg;*.jpeg;*.gif;*.png)|*.jpg;*.jpeg;*.gif;*.png|GIFs (*.gif)|*.gif|JPEGs (*.jpg)|*.jpg;*.jpeg|PNG (*.png)|*.png"
        ' Cleared so that a cancelled dialog leaves FileName empty, which is the only test used
        ' below to detect cancellation, since the ShowDialog result is ignored.
        dialog.FileName = ""
        dialog.Multiselect = False
        dialog.Title = "Inserer une image ...."
        dialog.ShowDialog()
        retour = ""
        If dialog.FileName <> "" Then
            retour = nomFichier(dialog.FileName)
            Dim de As String = UserFolder + "\Files\" + nomFichier(dialog.FileName)
            ' Any existing file of the same name is removed through both the Visual Basic Kill and
            ' File.Delete, each failure ignored, so the copy below does not meet an old file.
            Try
                Kill(de)
            Catch ex As Exception

            End Try
            Try
                File.Delete(de)
            Catch ex As Exception

            End Try
            ' A failed conversion is tried exactly once more; a second failure is silently dropped
            ' and the name is still returned.
            Try
                SimplifieImageByCopie(dialog.FileName, de)
            Catch ex As Exception
                Try
                    SimplifieImageByCopie(dialog.FileName, de)
                Catch ex0 As Exception

                End Try
            End Try
        End If
        dialog.Dispose()
        Return retour
    End Function

    ''' <summary>
    ''' Same flow as AquerirIMG, but the image is copied byte for byte with FileCopy, so its size
    ''' and format are kept whatever its dimensions.
    ''' </summary>
    Public Function AquerirrealIMG() As String
        Dim retour As String
        Dim dialog As New OpenFileDialog
        dialog.Filter = "Tous les formats d'images (*.jpg;*.jpeg;*.gif;*.png)|*.jpg;*.jpeg;*.gif;*.png|GIFs (*.gif)|*.gif|JPEGs (*.jpg)|*.jpg;*.jpeg|PNG (*.png)|*.png"
        dialog.FileName = ""
        dialog.Multiselect = False
        dialog.Title = "Inserer une image ...."
        dialog.ShowDialog()
        retour = ""
        If dialog.FileName <> "" Then
            retour = nomFichier(dialog.FileName)
            Dim de As String = UserFolder + "\Files\" + nomFichier(dialog.FileName)
            Try
                Kill(de)
            Catch ex As Exception

            End Try
            Try
                File.Delete(de)
            Catch ex As Exception

            End Try
            Try
                FileCopy(dialog.FileName, de)
            Catch ex As Exception
                Try
                    FileCopy(dialog.FileName, de)
                Catch ex0 As Exception

                End Try
            End Try
        End If
        dialog.Dispose()
        Return retour
    End Function

    ''' <summary>
    ''' Multi-select variant writing into UserFolder\Temp; every chosen name is followed by a
    ''' semicolon, so picks a.png and b.jpeg give "a.png;b.jpg;", and a cancel gives an empty string
    ''' because FileNames is then empty.
    ''' </summary>
    Public Function AquerirIMGs() As String
        Dim retour As String
        Dim dialog As New OpenFileDialog
        dialog.Filter = "Tous les formats d'images (*.jpg;*.jpeg;*.gif;*.png)|*.jpg;*.jpeg;*.gif;*.png|GIFs (*.gif)|*.gif|JPEGs (*.jpg)|*.jpg;*.jpeg|PNG (*.png)|*.png"
        dialog.FileName = ""
        dialog.Multiselect = True
        dialog.Title = "Inserer une ou des images ...."
        dialog.ShowDialog()
        retour = ""
        If dialog.FileNames.Length > 0 Then
            For Each s As String In dialog.FileNames
                Dim nom As String = nomFichier(s)
                retour += nom + ";"
                Dim de As String = UserFolder + "\Temp\" + nomFichier(s)
                ' The copy is stored with .jpg in place of .jpeg, and the final Replace on the
                ' result applies the same change, so the returned names match the files written.
                de = de.Replace(".jpeg", ".jpg")
                Try
                    Kill(de)
                Catch ex As Exception

                End Try
                Try
                    File.Delete(de)
                Catch ex As Exception

                End Try
                Try
                    SimplifieImageByCopie(s, de)
                Catch ex As Exception
                    Try
                        SimplifieImageByCopie(s, de)
                    Catch ex0 As Exception

                    End Try
                End Try
            Next
        End If
        dialog.Dispose()
        Return retour.Replace(".jpeg", ".jpg")
    End Function

    ''' <summary>
    ''' Like AquerirIMGs but limited to JPEG files and converted through
    ''' SimplifieImageByCopieForSlide, so each copy in Temp becomes a 400 by 200 JPEG.
    ''' </summary>
    Public Function AquerirIMGsForSlide() As String
        Dim retour As String
        Dim dialog As New OpenFileDialog
        dialog.Filter = "JPG (*.jpg)|*.jpg;*.jpeg"
        dialog.FileName = ""
        dialog.Multiselect = True
        dialog.Title = "Inserer une ou des images ...."
        dialog.ShowDialog()
        retour = ""
        If dialog.FileNames.Length > 0 Then
            For Each s As String In dialog.FileNames
                Dim nom As String = nomFichier(s)
                retour += nom + ";"
                Dim de As String = UserFolder + "\Temp\" + nomFichier(s)
                de = de.Replace(".jpeg", ".jpg")
                Try
                    Kill(de)
                Catch ex As Exception

                End Try
                Try
                    File.Delete(de)
                Catch ex As Exception

                End Try
                Try
                    SimplifieImageByCopieForSlide(s, de)
                Catch ex As Exception
                    Try
                        SimplifieImageByCopieForSlide(s, de)
                    Catch ex0 As Exception

                    End Try
                End Try
            Next
        End If
        dialog.Dispose()
        Return retour.Replace(".jpeg", ".jpg")
    End Function

    ''' <summary>
    ''' Single sound file copied unchanged into UserFolder\Temp; unlike the image variants a failed
    ''' copy is not retried, and the name is returned even when the copy fails.
    ''' </summary>
    Public Function AquerirSON() As String
        Dim retour As String
        Dim dialog As New OpenFileDialog
        dialog.Filter = "Tous (*.wav;*.mp3;*.ogg;*.oga)|*.wav;*.mp3;*.ogg;*.oga|Fichier WAV (*.wav)|*.wav|Fichier MP3 (*.mp3)|*.mp3|Fichier OGG (*.ogg)|*.ogg|Fichier OGA (*.oga)|*.oga"
        dialog.FileName = ""
        dialog.Title = "Choisir un fichier son "
        dialog.ShowDialog()
        retour = ""
        If dialog.FileName <> "" Then
            retour = nomFichier(dialog.FileName)
            Dim de As String = UserFolder + "\Temp\" + nomFichier(dialog.FileName)
            Try
                Kill(de)
            Catch ex As Exception

            End Try
            Try
                File.Delete(de)
            Catch ex As Exception

            End Try
            Try
                FileCopy(dialog.FileName, de)
            Catch ex As Exception

            End Try
        End If
        dialog.Dispose()
        Return retour
    End Function

    ''' <summary>
    ''' Takes the text after the last slash and lowercases it, e.g. "img/Photo.JPG" gives
    ''' "photo.jpg"; a string with no slash is returned whole, lowercased.
    ''' </summary>
    Public Function NomfichierWeb(ByVal nomcomplet As String) As String
        Dim b As String() = Split(nomcomplet, "/", -1, CompareMethod.Text)
        Return b(UBound(b)).ToLower
    End Function

    ''' <summary>
    ''' Copies path into UserFolder\Temp under NewName rather than the source name, clearing any old
    ''' file first and retrying a failed copy once before giving up silently.
    ''' </summary>
    Public Sub CopieIMG(ByVal path As String, ByVal NewName As String)
        Dim de As String = UserFolder + "\Temp\" + NewName
        Try
            Kill(de)
        Catch ex As Exception

        End Try
        Try
            File.Delete(de)
        Catch ex As Exception

        End Try
        Try
            FileCopy(path, de)
        Catch ex As Exception
            Try
                FileCopy(path, de)
            Catch ex0 As Exception

            End Try
        End Try
    End Sub

    Public Sub SimplifieImageByCopie(ByVal imageOrigine As String, ByVal imageDestination As String)
        ' Backslashes become forward slashes before loading; Image.FromFile keeps the source file
        ' open until Dispose, so both branches dispose it once it is no longer needed.
        Dim myImage As Image = Image.FromFile(imageOrigine.Replace("\", "/"))
        Dim borne As Integer = 3000

        ' Only an image with a side above 3000 is resized and re-encoded as JPEG at quality 80.
        ' Smaller files are copied byte for byte, keeping their format; a failed copy is raised to
        ' the caller.
        If myImage.Width > borne Or myImage.Height > borne Then
            Dim imageResizWidth As Integer
            Dim imageResizHeight As Integer
            imageResizWidth = myImage.Width
            imageResizHeight = myImage.Height

            ' The longer side is scaled to 3000 and the other by the same ratio: 4000 x 2000 gives
            ' prop 0.75 and 3000 x 1500, after which the next test fails because 1500 < 3000; a
            ' square 4000 x 4000 skips this block and the next one gives 3000 x 3000.
            If imageResizWidth > imageResizHeight Then
                Dim prop As Single = borne / imageResizWidth
                imageResizWidth = borne
                imageResizHeight = imageResizHeight * prop
            End If

            ' Portrait or square case: 2000 x 4000 gives prop 0.75 and 1500 x 3000; the products
            ' are rounded back to Integer on assignment.
            If imageResizHeight >= imageResizWidth Then
                Dim prop As Single = borne / imageResizHeight
                imageResizHeight = borne
                imageResizWidth = imageResizWidth * prop
            End If

            Dim Mybmp As Bitmap
            Mybmp = New Bitmap(imageResizWidth, imageResizHeight)
            Dim grphCadre As Graphics
            grphCadre = System.Drawing.Graphics.FromImage(Mybmp)
            grphCadre.DrawImage(myImage, 0, 0, imageResizWidth, imageResizHeight)
            grphCadre.Dispose()
            myImage.Dispose()

            Dim parameter As EncoderParameters
            Dim ImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo
            parameter = New EncoderParameters(1)
            parameter.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 80L)

            ' This branch always encodes JPEG whatever extension imageDestination carries, so a
            ' large PNG or GIF written under its own name holds JPEG data.
            ImageCodecInfo = GetEncoderInfo("image/jpeg")
            Mybmp.Save(imageDestination.Replace("\", "/"), ImageCodecInfo, parameter)
            Mybmp.Dispose()
        Else
            myImage.Dispose()
            Try
                FileCopy(imageOrigine, imageDestination)
            Catch ex As Exception
                Throw
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Scales the image to a width of exactly 400 pixels, height by the same ratio, and draws it
    ''' vertically centred on a 400 by 200 canvas saved as JPEG at quality 100, whatever the source
    ''' size.
    ''' </summary>
    Public Sub SimplifieImageByCopieForSlide(ByVal imageOrigine As String, ByVal imageDestination As String)
        Dim myImage As Image = Image.FromFile(imageOrigine)
        Dim ImageResizWidth As Integer
        Dim ImageResizHeight As Integer

        ImageResizWidth = myImage.Width
        ImageResizHeight = myImage.Height
        Dim prop As Single = ImageResizWidth / 400
        ImageResizWidth = 400
        ImageResizHeight = ImageResizHeight / prop

        Dim Mybmp As Bitmap
        Mybmp = New Bitmap(400, 200)
        Dim grphCadre As Graphics
        grphCadre = System.Drawing.Graphics.FromImage(Mybmp)

        ' Vertical offset centring the scaled image: 800 x 600 gives prop 2, height 300 and t =
        ' -50, so 50 pixels are cut off at top and bottom; 800 x 200 gives height 100 and t = 50,
        ' leaving 50-pixel bands above and below.
        Dim t As Integer = (200 - ImageResizHeight) / 2
        grphCadre.DrawImage(myImage, 0, t, ImageResizWidth, ImageResizHeight)
        grphCadre.Dispose()
        myImage.Dispose()
        Dim parameter As EncoderParameters
        Dim ImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo
        parameter = New EncoderParameters(1)
        parameter.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L)
        ImageCodecInfo = GetEncoderInfo("image/jpeg")
        Mybmp.Save(imageDestination, ImageCodecInfo, parameter)
        Mybmp.Dispose()
    End Sub

    ''' <summary>
    ''' Scans the encoders GDI+ reports and returns the first whose MimeType equals mimeType
    ''' exactly.
    ''' </summary>
    Private Function GetEncoderInfo(ByVal mimeType As String) As Imaging.ImageCodecInfo
        Dim j As Integer
        Dim encoders As Imaging.ImageCodecInfo()
        encoders = Imaging.ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length
            If encoders(j).MimeType = mimeType Then
                Return encoders(j)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Case-insensitive substring test rather than an extension check: "photo.JPG" and "a.jpg.txt"
    ''' both return True, and Nothing is treated as an empty string, giving False.
    ''' </summary>
    Public Function isImage(ByVal s As String) As Boolean
        If s Is Nothing Then
            s = ""
        End If
        s = s.ToLower
        If s.IndexOf(".jpg") <> -1 Then
            Return True
        End If
        If s.IndexOf(".png") <> -1 Then
            Return True
        End If
        If s.IndexOf(".gif") <> -1 Then
            Return True
        End If
        ' Needed on its own because ".jpeg" does not contain ".jpg".
        If s.IndexOf(".jpeg") <> -1 Then
            Return True
        End If
        Return False
    End Function

End Module
