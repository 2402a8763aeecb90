' Translates Windows Forms captions using a per-language text file. ChargeDico reads "key;value"
' lines from the traductor folder beside the executable into the shared ParamTraduction table,
' with keys trimmed and lowercased. traducAll walks a control and some of its descendants and
' hands each caption-bearing object to tradControl, which replaces any text found in the table.
' ChargeDico must run first: while ParamTraduction is Nothing, nothing is translated.
Imports System.IO, System.Text
Module Traduction


    ''' <summary>
    ''' Keys are trimmed, lowercased source captions and values are replacement text. It stays
    ''' Nothing until ChargeDico finds a language file.
    ''' </summary>
    Public ParamTraduction As System.Collections.Hashtable
    ''' <summary>
    ''' Translates the control itself and its direct children. Menus are handled three levels deep;
    ''' separators and other non-menu entries of their drop-downs are passed over.
    ''' Only one level inside a Panel is reached, covering text containers, menus and tool strips.
    ''' </summary>
    Sub traducAll(ByVal ctl As Control)
        ' The root control, such as a form's title, is passed first; the Nothing check below only
        ' stops the walk over children, because tradControl makes its own check.
        tradControl(ctl)

        If ParamTraduction Is Nothing Then
            Exit Sub

        End If

        Dim Obj As Object
        Dim ObjType As String
        For Each Obj In ctl.Controls
            ' Types are matched by exact full name, so subclasses of MenuStrip or Panel are not
            ' picked up here.
            ObjType = Obj.GetType.ToString
            If ObjType = "System.Windows.Forms.MenuStrip" Then
                Dim MenuS As MenuStrip = CType(Obj, MenuStrip)

                ' Top-level items are cast straight to ToolStripMenuItem, while the lower levels
                ' are filtered with OfType.
                For Each chaine As ToolStripMenuItem In MenuS.Items
                    tradControl(chaine)

                    For Each chaine2 As ToolStripMenuItem In chaine.DropDownItems.OfType(Of ToolStripMenuItem)()
                        tradControl(chaine2)

                        For Each chaine3 As ToolStripMenuItem In chaine2.DropDownItems.OfType(Of ToolStripMenuItem)()
                            tradControl(chaine3)
                        Next

                    Next
                Next
            End If

            ' isTextContainer returns a boxed Boolean, so it is compared with True here.
            If isTextContainer(Obj) = True Then
                tradControl(Obj)
            End If

            If ObjType = "System.Windows.Forms.Panel" Then


                For Each Obj2 In Obj.Controls
                    If isTextContainer(Obj2) = True Then
                        ObjType = Obj2.GetType.ToString

                        tradControl(Obj2)
                    End If

                    ObjType = Obj2.GetType.ToString
                    If ObjType = "System.Windows.Forms.MenuStrip" Then
                        Dim MenuS As MenuStrip = CType(Obj2, MenuStrip)

                        For Each chaine As ToolStripMenuItem In MenuS.Items
                            tradControl(chaine)
                            For Each chaine2 As ToolStripMenuItem In chaine.DropDownItems.OfType(Of ToolStripMenuItem)()
                                tradControl(chaine2)
                                For Each chaine3 As ToolStripMenuItem In chaine2.DropDownItems.OfType(Of ToolStripMenuItem)()
                                    tradControl(chaine3)
                                Next
                            Next
                        Next
                    End If

                    If ObjType = "System.Windows.Forms.ToolStrip" Then

                        Dim MenuS As ToolStrip = CType(Obj2, ToolStrip)
                        ' Every tool strip item is passed, whatever its kind, because tradControl
                        ' reads and writes Text late-bound.
                        For Each chaine As Object In MenuS.Items
                            tradControl(chaine)
                        Next

                    End If

                Next
            End If

        Next

    End Sub


    Sub tradControl(ByVal obj As Object)

        If ParamTraduction Is Nothing Then
            Exit Sub

        End If

        Dim Verif As Boolean = False

        ' Example: "Name :" becomes "name :", then "name " once the colon is removed, then "name".
        ' If the table maps "name" to "Nom", the caption becomes "Nom :". Every colon is dropped,
        ' and the single " :" suffix is added back only once.
        Dim memVal As String = obj.text.Trim.ToLower
        Dim S As Integer = memVal.IndexOf(":")
        If S <> -1 Then
            Verif = True
            memVal = memVal.Replace(":", "")
            memVal = memVal.Trim
        End If
        Dim ValThen As String
        If ParamTraduction.ContainsKey(memVal) Then

            ValThen = ParamTraduction(memVal).ToString
            ' A blank translation leaves the original caption in place.
            If ValThen.Trim <> "" Then
                obj.text = ValThen

                If Verif = True Then
                    obj.text = ValThen + " :"
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' True only for these five exact types; derived classes give False.
    ''' </summary>
    Function isTextContainer(ByVal ObjType As Object) As Object
        Dim S As String = ObjType.GetType.ToString
        Dim verif As Boolean = False

        If S = "System.Windows.Forms.Label" Then
            verif = True
        End If

        If S = "System.Windows.Forms.RadioButton" Then
            verif = True
        End If

        If S = "System.Windows.Forms.Button" Then
            verif = True
        End If

        If S = "System.Windows.Forms.CheckBox" Then
            verif = True
        End If

        If S = "System.Windows.Forms.GroupBox" Then
            verif = True
        End If
        Return verif

    End Function

    Sub ChargeDico(ByVal lg As String)
        ' "fr-FR" becomes "fr_FR", so the file read is traductor\fr_FR.txt.
        lg = lg.Replace("-", "_")


        ' With no file, ParamTraduction keeps whatever it held before, either a previous language
        ' or Nothing.
        If System.IO.File.Exists(Application.StartupPath + "\traductor\" + lg + ".txt") = False Then
            Exit Sub
        End If

        ' A fresh table replaces the old one, so entries from a previously loaded language are
        ' discarded.
        ParamTraduction = New System.Collections.Hashtable
        If lg = "" Then
            Exit Sub

        End If



        Dim txt As String
        txt = LireTexte(Application.StartupPath + "\traductor\" + lg + ".txt")
        ' Lines are split on LF only; a CR left at the end of a line is stripped from the value
        ' below.
        Dim arr() As String = txt.Split(vbLf)

        Dim i As Integer
        For i = 0 To arr.Length - 1

            If arr(i).IndexOf(";") <> -1 Then
                ' Example: "save;Enregistrer" followed by CR gives the key "save" and the value
                ' "Enregistrer". Only the first two fields are kept, so a value cannot contain a
                ' semicolon.
                Dim rowValue() As String = arr(i).Split(";")
                If Not rowValue(0) = "" Then

                    ' The value keeps any leading or trailing spaces; only CR and LF are removed.
                    Dim ValThen As String = rowValue(1)
                    ValThen = ValThen.Replace(vbLf, "")
                    ValThen = ValThen.Replace(vbCr, "")
                    ' When keys repeat, the first line wins and later ones are ignored.
                    If ParamTraduction.ContainsKey(rowValue(0).Trim.ToLower) Then
                    Else
                        ParamTraduction.Add(rowValue(0).Trim.ToLower, ValThen)
                    End If

                End If
            End If
        Next

    End Sub

    Function LireTexte(ByVal FilePath As String) As String
        Dim texte As String
        texte = ""
        Try
            ' Any read error returns an empty string, which gives ChargeDico an empty table.
            texte = My.Computer.FileSystem.ReadAllText(FilePath)
        Catch ex As Exception
        End Try
        Return texte
    End Function

    Sub SauverTexte(ByVal FilePath As String, ByVal texte As String)
        My.Computer.FileSystem.WriteAllText(FilePath, texte, False)
    End Sub

End Module
