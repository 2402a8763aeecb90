''' <summary>
''' Writes a drawing plan to an XML file and provides the text helpers used when saving and loading
''' it. sauvegardePlan builds a root element d that holds one infos element with the view origin,
''' zoom and background colour, followed by one plan element for each bloc in collection order.
''' ouvrirPlan in moduleOuvrirDialogue reads this layout back, so element names and order must stay
''' in step with it. Numbers are written with the current culture's formatting, which is why
''' trouveval turns commas into points before parsing.
''' </summary>
Module moduleEnregistrementDialogues
    ''' <summary>
    ''' Line break token that TextToHTML and HTMLtoText swap with the marker br! and back.
    ''' </summary>
    Public sl As String = vbCrLf

    Sub sauvegardePlan(ByVal Blocs As CBlocs, ByVal pth As String, ByVal origine As PointF, ByVal zoom As Single, ByVal backgroundcolor As Color)

        Dim cc As Cbloc
        Dim xmldoc As New Xml.XmlDocument
        Dim xmlel As Xml.XmlElement
        Dim infos As Xml.XmlElement
        Dim plan As Xml.XmlElement
        Dim i As Integer

        xmldoc.LoadXml("<d></d>")

        infos = xmldoc.CreateElement("infos")
        xmlel = xmldoc.CreateElement("originex")
        xmlel.InnerText = origine.X
        infos.AppendChild(xmlel)

        xmlel = xmldoc.CreateElement("originey")
        xmlel.InnerText = origine.Y
        infos.AppendChild(xmlel)

        xmlel = xmldoc.CreateElement("zoom")
        xmlel.InnerText = zoom
        infos.AppendChild(xmlel)

        xmlel = xmldoc.CreateElement("backgroundcolor")
        ' The colour is stored as a signed ARGB integer, which is what ouvrirPlan parses back; the
        ' backgroundcolorH name below is not read by the loader shown.
        xmlel.InnerText = backgroundcolor.ToArgb
        infos.AppendChild(xmlel)

        xmlel = xmldoc.CreateElement("backgroundcolorH")
        xmlel.InnerText = ReturnColorHTML(backgroundcolor)
        infos.AppendChild(xmlel)

        xmldoc.DocumentElement.AppendChild(infos)

        cc = Nothing
        ' An empty collection writes only the infos element, and the loader then returns an empty
        ' CBlocs.
        For i = 0 To Blocs.Count - 1
            cc = Blocs(i)
            plan = xmldoc.CreateElement("plan")

            xmlel = xmldoc.CreateElement("id")
            xmlel.InnerText = cc.ID
            plan.AppendChild(xmlel)

            xmlel = xmldoc.CreateElement("TypeGeo")
            xmlel.InnerText = cc.TypeGeo
            plan.AppendChild(xmlel)

            xmlel = xmldoc.CreateElement("x")
            xmlel.InnerText = cc.X
            plan.AppendChild(xmlel)

            xmlel = xmldoc.CreateElement("y")
            xmlel.InnerText = cc.Y
            plan.AppendChild(xmlel)

            xmlel = xmldoc.CreateElement("w")
            xmlel.InnerText = cc.Width
            plan.AppendChild(xmlel)

            xmlel = xmldoc.CreateElement("h")
            xmlel.InnerText = cc.Height
            plan.AppendChild(xmlel)

            xmlel = xmldoc.CreateElement("data")
            xmlel.InnerText = cc.data
            plan.AppendChild(xmlel)

            xmlel = xmldoc.CreateElement("texte")
            xmlel.InnerText = cc.texte
            plan.AppendChild(xmlel)

            xmlel = xmldoc.CreateElement("script")
            xmlel.InnerText = cc.script
            plan.AppendChild(xmlel)

            ' The loader adds a bloc to its result only when it meets this element, so it must
            ' stay the last child of each plan.
            xmlel = xmldoc.CreateElement("end")
            xmlel.InnerText = "end"
            plan.AppendChild(xmlel)

            xmldoc.DocumentElement.AppendChild(plan)
        Next

        ' There is no Try here, so an unwritable path raises an exception to the caller; an
        ' existing file at pth is overwritten.
        xmldoc.Save(pth)
    End Sub

    Public Function TextToHTML(ByVal s As String) As String
        s = s.Replace(sl, "br!")
        Return s
    End Function

    Public Function HTMLtoText(ByVal s As String) As String
        s = s.Replace("br!", sl)
        Return s
    End Function

    ''' <summary>
    ''' Val parses only with a point as decimal separator, so commas written by a comma-decimal
    ''' culture are converted first: "12,5" becomes "12.5" and gives 12.5. Val stops at the first
    ''' character it cannot read, so "3.2px" gives 3.2.
    ''' </summary>
    Public Function trouveval(ByVal s As String) As Single

        s = Replace(s, ",", ".")
        If s = "" Then s = "0"
        Return Val(s)
    End Function

End Module
