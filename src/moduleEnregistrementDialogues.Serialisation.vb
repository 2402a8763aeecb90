' Saves and reloads objects as XML with XmlSerializer, including images stored as the XML of their
' encoded bytes, and loads JPEG or GIF files as images. TirageAlea, TirageAlea2 and TirageAlea3
' build tables of random characters or values; TirageAlea2 and TirageAlea3 leave theirs in the
' shared fields tablecode and tablecleSerialized for callers to read. ChangeIcon sets a form's
' icon from a bitmap.
Imports System.Xml.Serialization
Imports System.IO


Partial Module moduleEnregistrementDialogues
    ''' <summary>
    ''' Folder paths shared across the program; this module only declares them.
    ''' </summary>
    Friend dossier As String
    Friend dossierDWG As String
    Friend dossierBASE As String
    Public tablecleSerialized As String

#Region "Enregistrement"
    ''' <summary>
    ''' The serializer is built from the object's runtime type; any failure is swallowed, and the
    ''' writer is closed in Finally whichever way the write ends.
    ''' </summary>
    Public Sub enregistrerDia(ByVal fichier As String, ByVal Obj As Object)

        Dim fileStreamXML As System.IO.StreamWriter

        Dim xml As XmlSerializer
        Try
            xml = New XmlSerializer(Obj.GetType)
            fileStreamXML = New StreamWriter(fichier)
            xml.Serialize(fileStreamXML, Obj)
            fileStreamXML.Close()
        Catch
        Finally
            If fileStreamXML IsNot Nothing Then fileStreamXML.Close()
            fileStreamXML = Nothing
            xml = Nothing
        End Try


    End Sub
    ''' <summary>
    ''' Reads a CEncaissement back; an error opening the file reaches the caller, and the reader is
    ''' closed whether deserialization succeeds or throws.
    ''' </summary>
    Public Function LoadDia(ByVal fichier As String) As CEncaissement
        Dim Obj As CEncaissement

        Dim xml As XmlSerializer = New XmlSerializer(GetType(CEncaissement))
        Dim fileStreamXML As StreamReader = Nothing

        fileStreamXML = New StreamReader(fichier)
        Obj = Nothing
        If fileStreamXML IsNot Nothing Then
            Try
                Obj = DirectCast(xml.Deserialize(fileStreamXML), CEncaissement)
            Finally
                fileStreamXML.Close()
            End Try
        End If

        Return Obj

    End Function
    ''' <summary>
    ''' The image is written as the XML of its encoded bytes, which LoadImage reads back.
    ''' </summary>
    Public Sub EnregistrerImage(ByVal fichier As String, ByVal BmpImg As System.Drawing.Image)
        ' enregistrement.
        Dim xml As New XmlSerializer(GetType(Byte()))
        Dim fileStreamXml As StreamWriter = Nothing
        Try
            fileStreamXml = New StreamWriter(fichier)
            xml.Serialize(fileStreamXml, New ImageConverter().ConvertTo(BmpImg, GetType(Byte())))
            fileStreamXml.Close()
        Catch
        Finally
            fileStreamXml = Nothing
            xml = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when reading or conversion fails, since the error is swallowed before
    ''' ImageLoad is set.
    ''' </summary>
    Public Function LoadImage(ByVal fichier As String) As System.Drawing.Image
        Dim ImageLoad As System.Drawing.Image
        Dim xml As New XmlSerializer(GetType(Byte()))
        Dim fileStreamXml As StreamReader
        Try
            fileStreamXml = New StreamReader(fichier)
            ImageLoad = New ImageConverter().ConvertFrom(DirectCast(xml.Deserialize(fileStreamXml), Byte()))
            fileStreamXml.Close()
        Catch
        Finally
            fileStreamXml = Nothing
            xml = Nothing
        End Try
        Return ImageLoad
    End Function

#End Region




#Region "Image JPEG/GIF"

    Public Function chargeJPEG_GIF(ByVal fichier As String) As System.Drawing.Image
        Dim jpegimg As System.Drawing.Image
        ' Bitmap.FromFile keeps the file open for as long as the image lives.
        jpegimg = Bitmap.FromFile(fichier)
        Return jpegimg
    End Function
#End Region

#Region "numero alea"
    ''' <summary>
    ''' Builds six rows of 37 random characters with codes 0 to 30, then reads chaine two characters
    ''' at a time, six times, using each pair as a column number from 00 to 36, so chaine is
    ''' expected to hold twelve digits.
    ''' </summary>
    Function TirageAlea(ByVal chaine As String) As String
        Dim TabVal(5, 36) As String 'tableau de valeur aleatoires
        Dim NbEquiv As Integer = 36 'pour ne pas le rentrer en dur tout le long du programme
        Dim chaine2 As String = "" 'chaine unique donnant une Valeur AZ-az-0-9 plus un caractere original

        Dim CodeSpec As Short = 31

        Randomize() ' <--------- declenche l'initialisation du GENERATEUR Pseudo-Aleatoire
        For J As Integer = 0 To 5

            For I As Integer = 0 To NbEquiv

                Dim CaracHex As String
                CaracHex = Convert.ToString(Chr(Int(Rnd() * CodeSpec)))
                TabVal(J, I) = CaracHex
            Next
        Next
        For I As Integer = 0 To 5
            chaine2 = chaine2 & TabVal(I, CInt(chaine.Substring(0, 2)))
            If chaine <> "" Then
                chaine = chaine.Remove(0, 2)
            Else
                chaine = "00"
            End If

        Next
        Return chaine2


    End Function
#End Region

#Region "Changer Icone"
    ''' <summary>
    ''' Does nothing when bmp is Nothing; otherwise the icon is written to Resources and the form
    ''' gets a 16 by 16 copy.
    ''' </summary>
    Public Sub ChangeIcon(ByVal Formx As Form, ByVal Resources As IO.FileStream, ByVal bmp As Bitmap)
        Dim icon As Icon
        Dim stream As Stream = Resources
        'if an icon is passed in use it just feed it into the 
        'of the stream, keep all this to memory....
        If bmp IsNot Nothing Then
            icon = icon.FromHandle(bmp.GetHicon)
            icon.Save(stream)
            Formx.Icon = New Icon(icon, New Size(16, 16))
        End If
    End Sub
#End Region

    Public tablecode As String
#Region "Creation Code Num"
    ''' <summary>
    ''' Returns big padded on the left with asterisks to 13 characters for values up to 13 digits,
    ''' so 12345 gives eight asterisks and then 12345; the random table only fills tablecode.
    ''' </summary>
    Function TirageAlea2(ByVal big As Long, ByVal ChaineTable As String) As String
        Dim TabVal(5, 36) As String 'tableau de valeur aleatoires
        Dim NbEquiv As Integer = 36 'pour ne pas le rentrer en dur tout le long du programme
        Dim chaine2 As String = ""
        tablecode = ""
        Dim CodeSpec As Short = 32

        For J As Integer = 0 To 5

            For I As Integer = 0 To NbEquiv

                Dim CaracHex As String
                CaracHex = Convert.ToString(Chr(Int(Rnd() * CodeSpec)))
                TabVal(J, I) = CaracHex
                tablecode &= CaracHex
            Next
        Next

        Dim t As Integer = Len(CStr(big))
        Dim L As Integer = 12 - t
        For I As Integer = 0 To L

            chaine2 = chaine2 & "*"

        Next


        Return chaine2 & big

    End Function
    ''' <summary>
    ''' Draws 14 random values and appends the converted form of each to tablecleSerialized, which
    ''' is cleared first.
    ''' </summary>
    Function TirageAlea3() As String
        Dim tab(13) As Single
        tablecleSerialized = ""
        For Z As Integer = 0 To 13
            tab(Z) = CShort(truncateDec(Rnd(), 1))

            tablecleSerialized &= Frontapplication.convertionSerializeTOBase64(CShort(tab(Z)))
        Next
        Return tab.ToString
    End Function
#End Region

End Module
