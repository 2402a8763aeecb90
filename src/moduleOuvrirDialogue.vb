''' <summary>
''' Reads a plan file written by sauvegardePlan, restores the view settings straight into the given
''' form's fields and rebuilds the bloc collection. ouvrirPlan returns Nothing if the XML cannot be
''' loaded; otherwise it first reads every infos element, then walks each plan element's children in
''' document order. An id child starts a new bloc, the following children fill it, and an end child
''' adds it to the result, so the writer's element order is what the loader relies on.
''' ReturnColorHTML turns a colour into the HTML name the writer stores next to the ARGB value.
''' </summary>
Module moduleOuvrirDialogue
    Function ouvrirPlan(ByVal Pth As String, ByVal frm As FormP) As CBlocs

        Dim xmlr As Xml.XmlNodeList
        Dim n As Xml.XmlNode
        Dim n2 As Xml.XmlNode
        Dim Blocs As CBlocs
        Dim cc As Cbloc
        Dim xmldoc As New Xml.XmlDocument
        ' With no resolver, the document loads without fetching external resources such as DTDs or
        ' entities.
        xmldoc.XmlResolver = Nothing
        Try
            xmldoc.Load(Pth)
        Catch ex As Exception
            Return Nothing
        End Try

        Blocs = New CBlocs()
        ' Gives cc an object before the first id, so field children met earlier do not dereference
        ' Nothing.
        cc = New Cbloc(1)

        xmlr = xmldoc.DocumentElement.GetElementsByTagName("infos")
        For Each n In xmlr
            For Each n2 In n.ChildNodes
                If n2.LocalName = "originex" Then
                    ' The origin is rounded to a whole number: CInt rounds half to even, so "12,6"
                    ' gives 13 and "12,5" gives 12.
                    frm.origine.X = CInt(trouveval(n2.InnerText))
                End If
                If n2.LocalName = "originey" Then
                    frm.origine.Y = CInt(trouveval(n2.InnerText))
                End If
                If n2.LocalName = "zoom" Then
                    frm.zoom = trouveval(n2.InnerText)
                End If
                If n2.LocalName = "backgroundcolor" Then
                    ' The ARGB value is parsed directly, not through trouveval, since it is an
                    ' integer and may be negative, such as "-1" for opaque white.
                    frm.backgroundcolor = Color.FromArgb(CInt(n2.InnerText))
                End If
            Next
        Next

        xmlr = xmldoc.DocumentElement.GetElementsByTagName("plan")
        For Each n In xmlr
            For Each n2 In n.ChildNodes
                If n2.LocalName = "id" Then
                    cc = New Cbloc(1)
                    cc.ID = n2.InnerText
                End If
                If n2.LocalName = "TypeGeo" Then
                    cc.TypeGeo = CInt(n2.InnerText)
                End If
                If n2.LocalName = "x" Then
                    cc.X = trouveval(n2.InnerText)
                End If
                If n2.LocalName = "y" Then
                    cc.Y = trouveval(n2.InnerText)
                End If
                If n2.LocalName = "w" Then
                    cc.Width = trouveval(n2.InnerText)
                End If
                If n2.LocalName = "h" Then
                    cc.Height = trouveval(n2.InnerText)
                End If
                If n2.LocalName = "texte" Then
                    cc.texte = n2.InnerText
                End If
                If n2.LocalName = "script" Then
                    cc.script = n2.InnerText
                End If
                If n2.LocalName = "data" Then
                    cc.data = n2.InnerText
                End If
                ' Adding on end, not on id, means a plan without an end child is never added.
                If n2.LocalName = "end" Then
                    Blocs.Add(cc)
                End If
            Next
        Next
        Return Blocs
    End Function

    Function ReturnColorHTML(ByVal c As Color) As String
        Dim s As String = "White"
        ' ToHtml gives a known colour's name or a #RRGGBB string; the checks below replace it for
        ' a few colours, and a later match wins.
        s = System.Drawing.ColorTranslator.ToHtml(c)
        If c.ToArgb = Color.Blue.ToArgb Then s = "blue"
        If c.ToArgb = Color.Red.ToArgb Then s = "Red"
        If c.ToArgb = Color.White.ToArgb Then s = "White"
        If c.ToArgb = Color.Green.ToArgb Then s = "Green"
        If c.ToArgb = Color.Yellow.ToArgb Then s = "Yellow"
        If c.ToArgb = Color.Turquoise.ToArgb Then s = "Turquoise"
        ' Near-white 254,255,255 is written as "transparent", unlike pure white, which stays
        ' "White".
        If c = Color.FromArgb(254, 255, 255) Then s = "transparent"

        Return s
    End Function

End Module
