' Main editor window for a 2D plan built from image blocks kept in BaseBlocs. Screen pixels map to
' world units through origine and zoom: worldX = (screenX - origine.X) / zoom and worldY =
' (origine.Y - screenY) / zoom, so world Y grows upward. calculRender paints all blocks once into
' a bitmap held by TempRender, and Ecran_Paint draws that bitmap each time, with the pending
' block, hover points and a three-button radial menu drawn on top. The mouse handlers act
' according to outil (0 pan or select, 1 add image, 3 move, 10 title). Saving writes the blocks to
' an XML file in the user Files folder and packs that folder into one archive; opening unpacks it
' back.
Imports System.IO

Public Class FormP
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Screen position, in canvas pixels, of world point (0,0).
    ''' </summary>
    Friend origine As PointF
    ''' <summary>
    ''' Pixels per world unit. The wheel keeps it between about 0.22 and 1.
    ''' </summary>
    Friend zoom As Single = 1
    Friend backgroundcolor As Color = Color.LightGray
    Friend BaseBlocs As CBlocs
    ''' <summary>
    ''' Block that follows the cursor before it is dropped. Tools 1, 3 and 10 require it to be set.
    ''' </summary>
    Friend TempBlocs As Cbloc
    Friend TempimgDATA As Image
    ''' <summary>
    ''' Block under the cursor, whose points Ecran_Paint draws. It is Nothing when the cursor is
    ''' over no block.
    ''' </summary>
    Friend pointBlocs As Cbloc
    ''' <summary>
    ''' Selected block that owns the radial menu. Nothing means the menu is hidden.
    ''' </summary>
    Friend menuBlocs As Cbloc
    ''' <summary>
    ''' Original of a block being moved with tool 3. A right click puts it back.
    ''' </summary>
    Friend moveBlocs As Cbloc
    ''' <summary>
    ''' Cached bitmap of every block, plus the world rectangle that the bitmap covers.
    ''' </summary>
    Friend TempRender As CRender
    ''' <summary>
    ''' XT/YT hold the world point of the last click, XTM/YTM the world point of the last move, and
    ''' XTP/YTP that move point snapped to even units.
    ''' </summary>
    Friend XT As Single
    Friend YT As Single
    Friend XTM As Single
    Friend YTM As Single
    Friend XTP As Single
    Friend YTP As Single
    Friend mouseXY As PointF
    Friend origineMove As PointF
    ''' <summary>
    ''' Active tool: 0 pans or selects, 1 adds image blocks repeatedly, 3 drops a moved block, 10
    ''' drops a title.
    ''' </summary>
    Friend outil As Integer = 0
    Friend subOutil As Integer = 0
    ''' <summary>
    ''' 1 while a pan drag started by a left click in tool 0 is in progress.
    ''' </summary>
    Friend clikOutil As Integer = 0
    Friend Biblio As AccessBiblio
    ''' <summary>
    ''' Path of the plan archive. It stays empty until a save or an open supplies one.
    ''' </summary>
    Friend cheminFile As String = ""
    Public radians As Double
    Public degrées As Double
    ''' <summary>
    ''' World centers of the three menu buttons, filled by Menu_Paint and hit-tested with onPoint.
    ''' </summary>
    Public toolPoints(2) As PointF
    Public overViewForm As Overview
    ''' <summary>
    ''' World rectangle to show. X and Y are its left and bottom edges because world Y points up.
    ''' </summary>
    Public RectangleZoom As RectangleF
    ''' <summary>
    ''' AngleTotal and RayonTotal drive the menu animation, in degrees and pixels.
    ''' </summary>
    Private AngleTotal As Integer = 0
    Private RayonTotal As Integer = 0
    ''' <summary>
    ''' Zoom and origin at the last render rebuild, used to detect when the cached bitmap is stale.
    ''' </summary>
    Private oldzoom As Single
    Private oldorigine As PointF

    Public Sub New()
        WriteUserFolder.InitialisePathUser()
        ' The saved language is read first. An empty result falls back to the system UI culture on
        ' the next line.
        WriteUserFolder.LangageApplication = Traduction.LireTexte(WriteUserFolder.UserFolder & "\loca.txt")
        If WriteUserFolder.LangageApplication = "" Then WriteUserFolder.LangageApplication = Threading.Thread.CurrentThread.CurrentUICulture.ToString
        ' Any culture containing a known two-letter code is reduced to one fixed culture. For
        ' example, "fr-CA" becomes "fr-FR", and none of the later checks then match.
        If WriteUserFolder.LangageApplication.IndexOf("fr") <> -1 Then WriteUserFolder.LangageApplication = "fr-FR"
        If WriteUserFolder.LangageApplication.IndexOf("en") <> -1 Then WriteUserFolder.LangageApplication = "en-US"
        If WriteUserFolder.LangageApplication.IndexOf("pt") <> -1 Then WriteUserFolder.LangageApplication = "pt-BR"
        If WriteUserFolder.LangageApplication.IndexOf("it") <> -1 Then WriteUserFolder.LangageApplication = "it-IT"
        If WriteUserFolder.LangageApplication.IndexOf("de") <> -1 Then WriteUserFolder.LangageApplication = "de-DE"
        If WriteUserFolder.LangageApplication.IndexOf("zn") <> -1 Then WriteUserFolder.LangageApplication = "zh-CHS"
        ' The normalized name is written back, so the next start reads a supported culture
        ' directly.
        Traduction.SauverTexte(WriteUserFolder.UserFolder & "\loca.txt", WriteUserFolder.LangageApplication)
        ' Both cultures are set before InitializeComponent, so localized designer resources and
        ' number formats follow the chosen language.
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(WriteUserFolder.LangageApplication)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(WriteUserFolder.LangageApplication)
        InitializeComponent()
        ' The translation dictionary is loaded after the controls exist, and traducAll in Load
        ' then applies it to them.
        Traduction.ChargeDico(WriteUserFolder.LangageApplication)
    End Sub

    Private Sub FormP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WriteUserFolder.FormGen = Me
        ' Multiplier from degrees to radians. For example, 90 * radians ≈ 1.5708, as Menu_Paint
        ' uses it.
        radians = 1 / 180 * 3.141592653
        degrées = 180 / 3.141592653
        WriteUserFolder.Efface_Fichiers()
        ' BaseBlocs must exist before the first mouse move, because every handler calls it.
        BaseBlocs = New CBlocs
        origine = New Point(0, 0)
        ' redimElements sizes Ecran first, so the origin below is computed from the final canvas
        ' size.
        redimElements()
        ' World (0,0) is placed at the canvas center, 50 px above it. The canvas spans 150 px past
        ' each form edge, so its center is also the form's horizontal center.
        origine.X = Ecran.Width / 2
        origine.Y = Ecran.Height / 2 - 50
        Traduction.traducAll(Me)
    End Sub

    Private Sub FormP_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            If e.Delta > 0 Then
                ' Zooming in beyond 1 is refused: a zoom above 1 snaps back to 1 with no view
                ' change.
                If zoom > 1 Then
                    zoom = 1
                    Exit Sub
                ElseIf zoom < 1 Then
                    ' The last step stops at zoom 1, so the origin is computed for the zoom kept.
                    Effectue_zoom_global(mouseXY, Me, Math.Max(0.85, zoom))
                    zoom_normal(mouseXY, Me)
                End If
            End If
            If e.Delta < 0 Then
                If zoom > 0.25 Then
                    ' Each step out divides zoom by 1.15, for example 1 to 0.87. Steps stop once
                    ' zoom is at or below 0.25, so the smallest value reached is just above 0.217.
                    Effectue_zoom_global(mouseXY, Me, 1.15)
                    zoom_normal(mouseXY, Me)
                End If
            End If
        Catch ex As Exception
        End Try
        If zoom > 1 Then
            zoom = 1
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' ptsMonde is a world point. Only RectangleZoom changes here, and
    ''' zoom_normal must follow to apply it.
    ''' </summary>
    Public Sub Effectue_zoom_global(ByVal ptsMonde As PointF, ByVal fe As FormP, ByVal coef As Single)
        'effetue le zoom sans repositionner l'Origine
        Dim w As Single = fe.Ecran.Width / fe.zoom
        Dim h As Single = fe.Ecran.Height / fe.zoom
        w = w * coef
        h = h * coef
        ' The rectangle is centered on ptsMonde, which callers pass as the world point at the
        ' canvas center.
        RectangleZoom.X = ptsMonde.X - w / 2
        RectangleZoom.Y = ptsMonde.Y - h / 2
        RectangleZoom.Width = w
        RectangleZoom.Height = h
        fe.Refresh()
    End Sub

    Public Sub zoom_normal(ByVal ptsMonde As PointF, ByVal fe As FormP)
        'effetue le zoom et repositionne l'Origine pour que le zoom soit zentré sur le centre écran
        Dim newzoom As Single = fe.Ecran.Width / RectangleZoom.Width
        fe.zoom = newzoom
        ' The rectangle's left edge maps to screen x 0, and its top edge (Y + Height in Y-up
        ' world) maps to screen y 0.
        fe.origine = New PointF(RectangleZoom.X * newzoom * -1, (RectangleZoom.Height + RectangleZoom.Y) * newzoom)
        fe.Ecran.Refresh()
    End Sub

    Friend Sub zoomEtendu()
        'zoom Maximais
        Dim newWidth As Single = BaseBlocs.MaxX(5) - BaseBlocs.MinX(5)
        Dim zoomTotal As Single = Ecran.Width * 0.9 / newWidth
        If zoomTotal < 0.05 Then zoomTotal = 0.05
        zoom = zoomTotal

        ' These lines place the leftmost block at screen x 0 and the highest block at screen y 0.
        Me.origine.X = (BaseBlocs.MinX(5)) * zoomTotal * -1
        Me.origine.Y = (BaseBlocs.MaxY(5)) * zoomTotal

        Ecran.Refresh()
    End Sub

    Private Sub FormP_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        redimElements()
    End Sub

    Private Sub redimElements()
        PanelTitle.Top = PanelTools.Height
        PanelTitle.Left = Ecran.Left
        Dim border As Integer = 150
        ' The canvas overhangs the form by 150 px on every side and starts under the tool panel.
        Ecran.Left = 0 - border
        Ecran.Top = PanelTools.Height - border
        Ecran.Width = Me.Width + border * 2
        Ecran.Height = Me.Height + border * 2

        LabelTitreText.Left = 0
        LabelTitreText.Top = 0
        LabelTitreText.Width = PanelTitle.Width
    End Sub

    Private Sub Ecran_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Ecran.Paint
        ' Layers are painted in order, each over the previous: cached render, pending block, hover
        ' points, origin mark, then the menu.
        e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        If TempRender IsNot Nothing Then
            TempRender.Paint(e.Graphics, origine, zoom)
        End If
        If TempBlocs IsNot Nothing Then TempBlocs.Paint(e.Graphics, origine, zoom)

        If pointBlocs IsNot Nothing Then pointBlocs.PaintPoint(e.Graphics, origine, zoom)
        paintorigine(e.Graphics, origine)
        Menu_Paint(e)
    End Sub

    Private Sub Menu_Paint(ByVal e As PaintEventArgs)
        If menuBlocs Is Nothing Then
        Else
            e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim gr = e.Graphics
            Dim edit As PointF
            ' Dividing by zoom here and multiplying by zoom on screen keeps the buttons RayonTotal
            ' pixels from the block at any zoom.
            Dim rad As Single = RayonTotal / zoom
            Dim ra As Single
            Dim te As Integer = 30
            ' The three buttons sit at AngleTotal, AngleTotal-25 and AngleTotal-50 degrees. With
            ' 90 and a radius of 80, the edit button is 80 px straight above the block anchor, and
            ' the other two are at 65° and 40°.
            ra = AngleTotal * radians
            edit.X = Math.Cos(ra) * rad + menuBlocs.X
            edit.Y = Math.Sin(ra) * rad + menuBlocs.Y
            toolPoints(0).X = edit.X
            toolPoints(0).Y = edit.Y

            ' Produces a 30 px square centered on the button point: screen y is origine.Y - y*zoom
            ' - 15, because world Y points up.
            Dim trts As New Rectangle(origine.X + edit.X * zoom - te / 2, origine.Y - (edit.Y * zoom + te / 2), te, te)
            Dim rects As New RectangleF(trts.X, trts.Y, trts.Width, trts.Height)

            Dim crayon As New Pen(Color.Black, 2)
            gr.FillEllipse(Brushes.WhiteSmoke, rects)
            gr.DrawEllipse(crayon, rects)
            ' Each icon is loaded from disk on every paint and disposed right after drawing.
            Dim img As Image = Image.FromFile((Application.StartupPath & "\DataImg\edit.png").Replace("\", "/"))
            gr.DrawImage(img, rects.X + 9, rects.Y + 7, img.Width, img.Height)
            img.Dispose()
            ra = (AngleTotal - 25) * radians
            edit.X = Math.Cos(ra) * rad + menuBlocs.X
            edit.Y = Math.Sin(ra) * rad + menuBlocs.Y
            toolPoints(1).X = edit.X
            toolPoints(1).Y = edit.Y

            trts = New Rectangle(origine.X + edit.X * zoom - te / 2, origine.Y - (edit.Y * zoom + te / 2), te, te)
            rects = New RectangleF(trts.X, trts.Y, trts.Width, trts.Height)

            gr.FillEllipse(Brushes.WhiteSmoke, rects)
            gr.DrawEllipse(crayon, rects)
            img = Image.FromFile((Application.StartupPath & "\DataImg\Move.png").Replace("\", "/"))
            gr.DrawImage(img, rects.X + 7, rects.Y + 7, img.Width, img.Height)
            img.Dispose()

            ra = (AngleTotal - 50) * radians
            edit.X = Math.Cos(ra) * rad + menuBlocs.X
            edit.Y = Math.Sin(ra) * rad + menuBlocs.Y
            toolPoints(2).X = edit.X
            toolPoints(2).Y = edit.Y

            trts = New Rectangle(origine.X + edit.X * zoom - te / 2, origine.Y - (edit.Y * zoom + te / 2), te, te)
            rects = New RectangleF(trts.X, trts.Y, trts.Width, trts.Height)

            gr.FillEllipse(Brushes.WhiteSmoke, rects)
            gr.DrawEllipse(crayon, rects)
            img = Image.FromFile((Application.StartupPath & "\DataImg\cancel.png").Replace("\", "/"))
            gr.DrawImage(img, rects.X + 8, rects.Y + 8, img.Width, img.Height)
            img.Dispose()
            crayon.Dispose()
        End If
    End Sub

    Friend Sub AddElementBlocTemp(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CloseoverViewForm()
        ' The sender must be a PictureBox whose Tag holds the source image path.
        Dim pathfile As String = CType(sender, PictureBox).Tag
        TempBlocs = New Cbloc(1)
        TempBlocs.data = WriteUserFolder.nomFichier(pathfile)
        ' The image is copied into the user Files folder, and the block refers to it only by the
        ' file name.
        WriteUserFolder.CopieFileExecuteOne(pathfile, WriteUserFolder.UserFolder & "\Files\" & TempBlocs.data)
        TempimgDATA = Image.FromFile((WriteUserFolder.UserFolder & "\Files\" & TempBlocs.data).Replace("\", "/"))
        ' The anchor is set to minus half the unscaled image size. MouseMove replaces it with the
        ' snapped cursor position on the next move.
        TempBlocs.X = CInt((TempimgDATA.Width / 2) * -1)
        TempBlocs.Y = CInt((TempimgDATA.Height / 2) * -1)
        ' The size is scaled by the user percentage. A 400 px image at 50 becomes 200.
        TempBlocs.Width = TempimgDATA.Width * (WriteUserFolder.SizePourcent / 100)
        TempBlocs.Height = TempimgDATA.Height * (WriteUserFolder.SizePourcent / 100)
        ' Tool 1 keeps TempBlocs after each drop, so every left click adds another clone.
        outil = 1
        Ecran.Refresh()
    End Sub

    Friend Sub AddTitleBlocTemp()
        CloseoverViewForm()
        Dim pathfile As String = Application.StartupPath & "\banniere\title_ba_70.png"
        TempBlocs = New Cbloc(10)
        TempBlocs.data = WriteUserFolder.nomFichier(pathfile)
        WriteUserFolder.CopieFileExecuteOne(pathfile, WriteUserFolder.UserFolder & "\Files\" & TempBlocs.data)
        ' This local hides the TempimgDATA field, so the field keeps the image from the last
        ' image-block add.
        Dim TempimgDATA As Image = Image.FromFile((WriteUserFolder.UserFolder & "\Files\" & TempBlocs.data).Replace("\", "/"))
        TempBlocs.X = (TempimgDATA.Width / 2) * -1
        TempBlocs.Y = (TempimgDATA.Height / 2) * -1
        TempBlocs.Width = TempimgDATA.Width
        TempBlocs.Height = TempimgDATA.Height
        ' Tool 10 drops a single clone, then returns to tool 0.
        outil = 10
        Ecran.Refresh()
    End Sub

    Friend Sub AddFloorBlocTemp(ByVal imgsrc As String)
        CloseoverViewForm()
        Dim TempimgDATA As Image = Image.FromFile(imgsrc)
        WriteUserFolder.CopieFileExecuteOne(imgsrc, WriteUserFolder.UserFolder & "\Files\" & WriteUserFolder.nomFichier(imgsrc))
        Dim i As Integer = 0
        ' Tiles are laid out in a 5 x 5 grid. With 100 px tiles, X goes -200, -100, 0, 100, 200;
        ' the next step, 300, exceeds 200, so the row drops by one height and X resets to -200.
        Dim posX As Integer = TempimgDATA.Width * 2 * -1
        Dim posY As Integer = TempimgDATA.Width * 2
        While i < 25
            Dim fond As New Cbloc(2)
            fond.data = WriteUserFolder.nomFichier(imgsrc)
            ' Each tile is shifted by 1 and grown by 2, so neighbours overlap by 2 units.
            fond.X = posX - 1
            fond.Y = posY - 1
            fond.Width = TempimgDATA.Width + 2
            fond.Height = TempimgDATA.Height + 2
            BaseBlocs.Add(fond)
            posX = posX + TempimgDATA.Width
            If posX > TempimgDATA.Width * 2 Then
                posY = posY - TempimgDATA.Height
                posX = TempimgDATA.Width * 2 * -1
            End If
            i = i + 1
        End While
        Ecran.Refresh()
    End Sub

    Friend Sub calculRender()
        ' The previous render is released before it is replaced.
        If TempRender IsNot Nothing Then TempRender.dataFile.Dispose()
        TempRender = New CRender
        ' These values record the world rectangle that the bitmap covers. With origine (650,400),
        ' zoom 0.5 and a 1300 px canvas, X is -1300, Y is 800 and Width is 2600.
        TempRender.X = (origine.X / zoom) * -1
        TempRender.Y = (origine.Y / zoom)
        TempRender.Width = (Ecran.Width / zoom)
        TempRender.Height = (Ecran.Height / zoom)
        Dim im As Bitmap = New Bitmap(Ecran.Width, Ecran.Height)
        Dim grs As Graphics = Graphics.FromImage(im)
        ' Every block is painted with the current origin and zoom, so the bitmap matches the view
        ' at the moment of the call.
        BaseBlocs.Paint(grs, New PointF(origine.X, origine.Y), zoom)
        grs.Dispose()
        TempRender.dataFile = im
        Ecran.Refresh()
    End Sub

    Private Sub Ecran_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ecran.MouseDown
        ' Mono sends the wheel to the window that holds the focus, and a click on the canvas moves
        ' none, so the wheel would stay with the library window.
        Me.Focus()
        CloseoverViewForm()
        ' World coordinates of the click, rounded to 4 decimals, using the mapping described at
        ' the top of the file.
        XT = Math.Round((e.X - origine.X) / zoom, 4)
        YT = Math.Round((origine.Y - e.Y) / zoom, 4)
        If Not menuBlocs Is Nothing Then
            ' Menu buttons are hit-tested with the last move position (XTM, YTM), not with the
            ' click point.
            Dim onObjXY = New PointF(XTM, YTM)
            ' This branch does not exit, so the click also goes through the block test and the
            ' tool cases below.
            If onPoint(onObjXY, toolPoints(0)) Then
                ' editer objet
                TextObj.Text = menuBlocs.texte
                ScriptObj.Text = menuBlocs.script
                PanelTitle.Visible = True
                PanelTitle.Left = 0
                PanelTitle.Top = ToolBase.Height + 25
                TextObj.Focus()
            End If
            If onPoint(onObjXY, toolPoints(1)) Then
                ' The block is taken out of BaseBlocs and comes back when tool 3 drops it with a
                ' left click, or where it was with a right click.
                TempBlocs = menuBlocs.Clone()
                moveBlocs = menuBlocs
                ' Removing by ID before rebuilding the render keeps the moved block out of the
                ' cached bitmap while it follows the cursor.
                BaseBlocs.Remove(menuBlocs.ID)
                menuBlocs = Nothing
                outil = 3
                PanelTitle.Visible = False
                calculRender()
                Ecran.Refresh()
                Exit Sub
            End If
            ' The cancel-icon button deletes the selected block from the plan.
            If onPoint(onObjXY, toolPoints(2)) Then
                BaseBlocs.Remove(menuBlocs.ID)
                menuBlocs = Nothing
                PanelTitle.Visible = False
                calculRender()
                Ecran.Refresh()
                Exit Sub
            End If
        End If

        ' Because And does not short-circuit, EntityClickDown runs on every click. Only in tool 0
        ' does a hit select the block and restart the menu animation from radius 0.
        If BaseBlocs.EntityClickDown(New PointF(XT, YT), zoom) And outil = 0 Then
            ' LastIntTouch gives the ID of the block that EntityClickDown just hit.
            menuBlocs = BaseBlocs.getByID(BaseBlocs.LastIntTouch)
            PanelTitle.Visible = False
            AngleTotal = 30
            RayonTotal = 0
            calculRender()
            Ecran.Refresh()
            Exit Sub
        End If
        If e.Button = MouseButtons.Left Then
            Select Case outil
                Case 0 ' deplace Origine
                    origineMove.X = XT
                    origineMove.Y = YT
                    clikOutil = 1
                Case 1 ' add
                    ' A clone is added, so TempBlocs stays on screen as the preview for the next
                    ' drop.
                    BaseBlocs.Add(TempBlocs.Clone)
                    clikOutil = 0
                    calculRender()
                    Ecran.Refresh()
                Case 3
                    ' The clone at the new position takes the place of the original that was
                    ' removed when the move began.
                    BaseBlocs.Add(TempBlocs.Clone)
                    outil = 0
                    clikOutil = 0
                    TempBlocs = Nothing
                    calculRender()
                    Ecran.Refresh()
                Case 10
                    BaseBlocs.Add(TempBlocs.Clone)
                    outil = 0
                    clikOutil = 0
                    TempBlocs = Nothing
                    calculRender()
                    Ecran.Refresh()
            End Select
        End If
        If e.Button = MouseButtons.Right Then
            ' The original, still at its old position, goes back into the plan. Any right click
            ' also leaves the current tool.
            If outil = 3 Then BaseBlocs.Add(moveBlocs) : calculRender()
            outil = 0
            clikOutil = 0
            TempBlocs = Nothing
        End If
    End Sub

    Private Sub Ecran_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ecran.MouseMove
        ' Cursor codes: 0 SizeAll while panning, 1 Cross, 2 Hand over a block or a menu button.
        Dim Cursors_select As Integer = 0
        If outil = 0 Then Cursors_select = 1
        If outil = 1 Or outil = 3 Or outil = 10 Then Cursors_select = 1
        XTM = Math.Round((e.X - origine.X) / zoom, 4)
        YTM = Math.Round((origine.Y - e.Y) / zoom, 4)
        XTP = Math.Round((e.X - origine.X) / zoom, 4)
        YTP = Math.Round((origine.Y - e.Y) / zoom, 4)
        ' Snaps to even units. CInt rounds halves to even: 7.3 gives 3.65, then 4, then 8; 5 gives
        ' 2.5, then 2, then 4.
        XTP = CInt(XTP / 2) * 2
        YTP = CInt(YTP / 2) * 2

        ' EntityOnMove returns the ID of the hovered block, or "" when the cursor is over no
        ' block.
        Dim d As String = BaseBlocs.EntityOnMove(New PointF(XTM, YTM), zoom)
        If d <> "" Then
            pointBlocs = BaseBlocs.getByID(d)
        Else
            pointBlocs = Nothing
        End If
        If BaseBlocs.EntityClickDown(New PointF(XTM, YTM), zoom) Then Cursors_select = 2
        If onPoint(New PointF(XTM, YTM), toolPoints(0)) Then Cursors_select = 2
        If onPoint(New PointF(XTM, YTM), toolPoints(1)) Then Cursors_select = 2
        If onPoint(New PointF(XTM, YTM), toolPoints(2)) Then Cursors_select = 2

        ' mouseXY is the world point at the canvas center, not the cursor, so the wheel zooms
        ' about the middle of the view.
        mouseXY.X = ((Ecran.Width / 2) - origine.X) / zoom
        mouseXY.Y = (origine.Y - (Ecran.Height / 2)) / zoom

        If clikOutil = 1 And outil = 0 Then ' move origine
            ' Keeps the grabbed world point under the cursor. If point (10,20) was grabbed at zoom
            ' 2 and the cursor is now at (300,200), origine becomes (280,240).
            origine.X = e.X - origineMove.X * zoom
            origine.Y = e.Y + origineMove.Y * zoom
            Cursors_select = 0
        End If
        If outil = 1 Or outil = 3 Or outil = 10 Then ' outil add Pic ou Fond Block
            ' The pending block follows the snapped cursor.
            TempBlocs.X = XTP
            TempBlocs.Y = YTP
        End If
        ' Repainting on every move stays cheap, because only the cached bitmap and the overlays
        ' are drawn.
        Ecran.Refresh()
        If Cursors_select = 0 Then Ecran.Cursor = Cursors.SizeAll
        If Cursors_select = 1 Then Ecran.Cursor = Cursors.Cross
        If Cursors_select = 2 Then Ecran.Cursor = Cursors.Hand
    End Sub

    Private Sub Ecran_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ecran.MouseUp
        If outil = 0 Then
            clikOutil = 0
            ' The render is rebuilt only if the drag actually moved the origin, so a plain click
            ' costs no rebuild.
            If oldorigine.X <> origine.X Or oldorigine.Y <> origine.Y Then
                upRedessine()
                oldorigine.X = origine.X
                oldorigine.Y = origine.Y
            End If
        End If
    End Sub

    Private Sub BtnAddElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddElement.Click
        menuBlocs = Nothing
        PanelTitle.Visible = False
        ' Only one library window is kept: any previous one is closed before a new one opens.
        If Biblio Is Nothing Then
            Biblio = New AccessBiblio
        Else
            Biblio.Close()
            Biblio = New AccessBiblio
        End If
        Biblio.Show()
    End Sub

    Private Sub TimerRedessine_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRedessine.Tick
        ' Wheel zooms do not rebuild the render themselves. This tick rebuilds once when zoom
        ' differs from the last rebuilt value, merging several wheel steps into one rebuild.
        If oldzoom <> zoom Then
            oldzoom = zoom
            upRedessine()
        End If
    End Sub

    Friend Sub upRedessine()
        calculRender()
        ' Recording both values stops the timer and MouseUp from triggering a second rebuild for
        ' the same view.
        oldzoom = zoom
        oldorigine.X = origine.X
        oldorigine.Y = origine.Y
    End Sub

    Private Sub EnregistrerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnregistrerToolStripMenuItem.Click
        ' Empty plans are refused. The path is asked for only once, and a name without ".seldevik"
        ' leaves cheminFile empty, so nothing is written.
        If BaseBlocs.Count = 0 Then
            MsgBox("No data !")
            Exit Sub
        End If
        If cheminFile = "" Then
            ' affiche fenetre sauvegarde
            SaveFilePlan.Title = EnregistrerToolStripMenuItem.Text
            If (SaveFilePlan.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                If SaveFilePlan.FileName <> "" And SaveFilePlan.FileName.IndexOf(".seldevik") <> -1 Then cheminFile = SaveFilePlan.FileName
            End If
        End If
        If cheminFile <> "" Then ' une fois le fichier obtenu
            ' The XML and the preview image are written into Files first, so the packing below
            ' includes them.
            sauvegardePlan(BaseBlocs, WriteUserFolder.UserFolder & "\Files\seldevik.xml", origine, zoom, backgroundcolor)
            TempRender.dataFile.Save((WriteUserFolder.UserFolder & "\Files\overviewseldevik.jpg").Replace("\", "/"))
            ' Every file listed in Files is packed under its bare name into the archive at
            ' cheminFile.
            Dim ar As ArrayList = WriteUserFolder.listerFichiers()
            Dim tf As New T3DFiles(cheminFile)
            For Each f As Object In ar
                Dim fullname As String = WriteUserFolder.UserFolder & "\Files\" & f.ToString
                tf.Add_Files(fullname, f.ToString)
            Next
            tf.Save(cheminFile)
            Me.Text = "Ludi Plan : " & cheminFile
        End If
    End Sub

    Private Sub OuvrirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OuvrirToolStripMenuItem.Click
        OpenFilePlan.Title = OuvrirToolStripMenuItem.Text
        If (OpenFilePlan.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' Only a path containing the plan extension is opened. Any other choice leaves the
            ' current plan untouched.
            If OpenFilePlan.FileName <> "" And OpenFilePlan.FileName.IndexOf(".seldevik") <> -1 Then
                cheminFile = OpenFilePlan.FileName
                Dim tf As New T3DFiles(WriteUserFolder.UserFolder & "\Files\")
                ' Files is emptied before extraction, so files from the previous plan do not mix
                ' with the opened one.
                WriteUserFolder.Efface_Fichiers()
                tf.Extract(cheminFile, WriteUserFolder.UserFolder & "\Files\")
                ' ouvrirPlan receives the form. The lines after it use origine, zoom and
                ' backgroundcolor as they stand once it returns.
                BaseBlocs = ouvrirPlan(WriteUserFolder.UserFolder & "\Files\seldevik.xml", Me)
                Me.Text = "Ludi Plan : " & cheminFile
                calculRender()
                ' The old values are synced, so the redraw timer does not rebuild the render again
                ' right away.
                oldzoom = zoom
                oldorigine.X = origine.X
                oldorigine.Y = origine.Y
                Ecran.BackColor = backgroundcolor
                Ecran.Refresh()
            End If
        End If
    End Sub

    Private Sub BtnOverview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOverview.Click
        menuBlocs = Nothing
        PanelTitle.Visible = False
        ' The current plan is written to XML before initializeSite runs, so the overview reflects
        ' unsaved edits.
        sauvegardePlan(BaseBlocs, WriteUserFolder.UserFolder & "\Files\seldevik.xml", origine, zoom, backgroundcolor)
        initializeSite()
        outil = 0
        clikOutil = 0
        TempBlocs = Nothing
        Ecran.Refresh()
        CloseoverViewForm()
        ' Only one overview window exists at a time; CloseoverViewForm above closes any earlier
        ' one.
        overViewForm = New Overview
        overViewForm.Show()
    End Sub

    Public Sub CloseoverViewForm()
        ' Many editing actions call this first, so the overview never stays open over a changed
        ' plan.
        If Not overViewForm Is Nothing Then
            overViewForm.Close()
            overViewForm = Nothing
        End If
    End Sub

    Private Sub BtnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnColor.Click
        menuBlocs = Nothing
        PanelTitle.Visible = False
        Dim c As New ColorDialog
        c.AllowFullOpen = True
        c.Color = backgroundcolor
        ' Cancelling the dialog leaves the colour unchanged. The colour is stored with the plan
        ' through sauvegardePlan.
        If (c.ShowDialog = Windows.Forms.DialogResult.OK) Then
            backgroundcolor = c.Color
            Ecran.BackColor = backgroundcolor
        End If
    End Sub

    Private Sub TimerDessine_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDessine.Tick
        If menuBlocs Is Nothing Then
        Else
            ' While a block is selected, the angle jumps to 90 and the radius grows 10 px per tick
            ' from 0 to 80 (8 ticks), repainting each time.
            If AngleTotal < 90 Then AngleTotal = 90
            If RayonTotal < 80 Then RayonTotal = RayonTotal + 10
            Ecran.Refresh()
        End If
    End Sub

    Private Sub BtnTitle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnTitle.Click
        AddTitleBlocTemp()
    End Sub

    Private Sub BtnValidEditTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnValidEditTitle.Click
        ' menuBlocs must still be the block whose edit button opened the panel.
        menuBlocs.texte = TextObj.Text
        ' A title's banner image is picked by text length: under 8 gives 70, 8 to 11 gives 100, 12
        ' to 17 gives 166, 18 to 44 gives large, and 45 or more gives large2. For example, a
        ' 9-character title uses title_ba_100. The ranges do not overlap, so exactly one branch
        ' runs.
        If menuBlocs.TypeGeo = 10 Then ' edition taille du TITLE

            Dim ll As Integer = menuBlocs.texte.Length
            If ll < 8 Then
                Dim pathfile As String = Application.StartupPath & "\banniere\title_ba_70.png"
                menuBlocs.data = WriteUserFolder.nomFichier(pathfile)
                WriteUserFolder.CopieFileExecuteOne(pathfile, WriteUserFolder.UserFolder & "\Files\" & menuBlocs.data)
            End If
            If ll > 7 And ll < 12 Then
                Dim pathfile As String = Application.StartupPath & "\banniere\title_ba_100.png"
                menuBlocs.data = WriteUserFolder.nomFichier(pathfile)
                WriteUserFolder.CopieFileExecuteOne(pathfile, WriteUserFolder.UserFolder & "\Files\" & menuBlocs.data)
            End If
            If ll > 11 And ll < 18 Then
                Dim pathfile As String = Application.StartupPath & "\banniere\title_ba_166.png"
                menuBlocs.data = WriteUserFolder.nomFichier(pathfile)
                WriteUserFolder.CopieFileExecuteOne(pathfile, WriteUserFolder.UserFolder & "\Files\" & menuBlocs.data)
            End If
            If ll > 17 And ll < 45 Then
                Dim pathfile As String = Application.StartupPath & "\banniere\title_ba_large.png"
                menuBlocs.data = WriteUserFolder.nomFichier(pathfile)
                WriteUserFolder.CopieFileExecuteOne(pathfile, WriteUserFolder.UserFolder & "\Files\" & menuBlocs.data)
            End If
            If ll > 44 Then
                Dim pathfile As String = Application.StartupPath & "\banniere\title_ba_large2.png"
                menuBlocs.data = WriteUserFolder.nomFichier(pathfile)
                WriteUserFolder.CopieFileExecuteOne(pathfile, WriteUserFolder.UserFolder & "\Files\" & menuBlocs.data)
            End If
            Dim imgTitle As Image = Image.FromFile((WriteUserFolder.UserFolder & "\Files\" & menuBlocs.data).Replace("\", "/"))
            ' The block takes the chosen banner's size, replacing its previous size.
            menuBlocs.Width = imgTitle.Width
            menuBlocs.Height = imgTitle.Height
        End If

        menuBlocs.script = ScriptObj.Text
        PanelTitle.Visible = False
        calculRender()
        Ecran.Refresh()
        ' Clearing the selection after the rebuild hides the radial menu.
        menuBlocs = Nothing
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        ' Closes the panel without storing the typed text or script.
        PanelTitle.Visible = False
        menuBlocs = Nothing
    End Sub

    Private Sub BtnBackImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBackImage.Click
        Dim imp As New FormImport
        imp.ShowDialog()
    End Sub

    Friend Sub deleteListeFond()
        Vide_Folder_Fond(WriteUserFolder.UserFolder & "\Files")
    End Sub

    Friend Sub creationPartitionImage(ByVal img As String)
        ' This works through WriteUserFolder.FormGen, which Load sets to this form, so it always
        ' acts on the main window. The progress bar has 7 steps, and value 5 is set twice.
        WriteUserFolder.FormGen.ProgressBarPlan.Visible = True

        WriteUserFolder.FormGen.ProgressBarPlan.Maximum = 7
        ' Existing background blocks and their files are removed before the new image is split.
        WriteUserFolder.FormGen.BaseBlocs.RemoveAllFond()
        WriteUserFolder.FormGen.ProgressBarPlan.Value = 1
        WriteUserFolder.FormGen.ProgressBarPlan.Refresh()
        WriteUserFolder.FormGen.deleteListeFond()
        Dim im As Image = Image.FromFile((WriteUserFolder.UserFolder & "\Files\" & img).Replace("\", "/"))
        ' The image is cut into 5 horizontal bands. A 1000 px tall image gives bands starting at
        ' 0, 200, 400, 600 and 800.
        Dim hauteur As Integer = im.Height / 5
        Dim startname As String = ""

        ' Two random numbers and the current time form the name prefix for this split's tile
        ' files.
        Dim idx As Integer = Rnd() * 1500
        Dim idx2 As Integer = Rnd() * 1500
        startname = idx.ToString & "_" & Now.Month & "_" & Now.Year & "_" & Now.Day & "_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second & "_" & idx2
        WriteUserFolder.FormGen.ProgressBarPlan.Value = 2
        WriteUserFolder.FormGen.ProgressBarPlan.Refresh()
        WriteUserFolder.FormGen.CreateImages(im, 0, startname)
        WriteUserFolder.FormGen.ProgressBarPlan.Value = 3
        WriteUserFolder.FormGen.ProgressBarPlan.Refresh()
        WriteUserFolder.FormGen.CreateImages(im, hauteur, startname)
        WriteUserFolder.FormGen.ProgressBarPlan.Value = 4
        WriteUserFolder.FormGen.ProgressBarPlan.Refresh()
        WriteUserFolder.FormGen.CreateImages(im, hauteur * 2, startname)
        WriteUserFolder.FormGen.ProgressBarPlan.Value = 5
        WriteUserFolder.FormGen.ProgressBarPlan.Refresh()
        WriteUserFolder.FormGen.CreateImages(im, hauteur * 3, startname)
        WriteUserFolder.FormGen.ProgressBarPlan.Value = 5
        WriteUserFolder.FormGen.ProgressBarPlan.Refresh()
        WriteUserFolder.FormGen.CreateImages(im, hauteur * 4, startname)
        im.Dispose()
        WriteUserFolder.FormGen.ProgressBarPlan.Value = 6
        WriteUserFolder.FormGen.ProgressBarPlan.Refresh()
        WriteUserFolder.FormGen.calculRender()
        WriteUserFolder.FormGen.ProgressBarPlan.Value = 7
        WriteUserFolder.FormGen.ProgressBarPlan.Refresh()
        WriteUserFolder.FormGen.ProgressBarPlan.Visible = False
    End Sub

    Friend Sub CreateImages(ByVal im As Image, ByVal posY As Integer, ByVal idstr As String)
        ' Cuts one band into 4 tiles, each t wide plus 3 extra pixels of overlap with the next
        ' tile. For an 800 x 1000 image, t and hauteur are both 200, and Integer conversion rounds
        ' halves to even.
        Dim t As Integer = im.Width / 4
        Dim hauteur As Integer = im.Height / 5
        Dim posX As Integer = (t / 2) * -1
        Dim posYY As Integer = (hauteur / 2)
        Dim ext As String = ".png"

        Dim imgComple As Integer = 3

        Dim finalbmp As New Bitmap(t + imgComple, hauteur + imgComple)
        Dim graph1 As Graphics = Graphics.FromImage(finalbmp)
        graph1.DrawImage(im, New Rectangle(0, 0, t + imgComple, hauteur + imgComple), New Rectangle(0, posY, t + imgComple, hauteur + imgComple), GraphicsUnit.Pixel)

        finalbmp.Save((WriteUserFolder.UserFolder & "\Files\" & idstr & "_fondback_1_" & posY & ext).Replace("\", "/"))
        graph1.Dispose() : finalbmp.Dispose()
        Dim Block_Fond_1 As New Cbloc(2)
        Block_Fond_1.data = idstr & "_fondback_1_" & posY & ext
        ' Column X positions work out to (k - 2) * t + t/2. With t = 200, the four tiles sit at
        ' -300, -100, 100 and 300.
        Block_Fond_1.X = (t * 2 * -1) - posX
        ' Y is 2*hauteur - posY - hauteur/2. The band at 0 lands at 300 and the band at 800 at
        ' -500, so the top of the image stays highest in the Y-up world.
        Block_Fond_1.Y = (hauteur * 2) - posY - posYY
        Block_Fond_1.Width = t + imgComple
        Block_Fond_1.Height = hauteur + imgComple
        BaseBlocs.Add(Block_Fond_1)

        Dim finalbmp2 As New Bitmap(t + imgComple, hauteur + imgComple)
        Dim graph2 As Graphics = Graphics.FromImage(finalbmp2)
        graph2.DrawImage(im, New Rectangle(0, 0, t + imgComple, hauteur + imgComple), New Rectangle(t, posY, t + imgComple, hauteur + imgComple), GraphicsUnit.Pixel)
        finalbmp2.Save((WriteUserFolder.UserFolder & "\Files\" & idstr & "_fondback_2_" & posY & ext).Replace("\", "/"))
        graph2.Dispose() : finalbmp2.Dispose()
        Dim Block_Fond_2 As New Cbloc(2)
        Block_Fond_2.data = idstr & "_fondback_2_" & posY & ext
        Block_Fond_2.X = (t) * -1 - posX
        Block_Fond_2.Y = (hauteur * 2) - posY - posYY
        Block_Fond_2.Width = t + imgComple
        Block_Fond_2.Height = hauteur + imgComple
        BaseBlocs.Add(Block_Fond_2)

        Dim finalbmp3 As New Bitmap(t + imgComple, hauteur + imgComple)
        Dim graph3 As Graphics = Graphics.FromImage(finalbmp3)
        graph3.DrawImage(im, New Rectangle(0, 0, t + imgComple, hauteur + imgComple), New Rectangle(t * 2, posY, t + imgComple, hauteur + imgComple), GraphicsUnit.Pixel)
        finalbmp3.Save((WriteUserFolder.UserFolder & "\Files\" & idstr & "_fondback_3_" & posY & ext).Replace("\", "/"))
        graph3.Dispose() : finalbmp3.Dispose()
        Dim Block_Fond_3 As New Cbloc(2)
        Block_Fond_3.data = idstr & "_fondback_3_" & posY & ext
        Block_Fond_3.X = (0) - posX
        Block_Fond_3.Y = (hauteur * 2) - posY - posYY
        Block_Fond_3.Width = t + imgComple
        Block_Fond_3.Height = hauteur + imgComple
        BaseBlocs.Add(Block_Fond_3)

        Dim finalbmp4 As New Bitmap(t + imgComple, hauteur + imgComple)
        Dim graph4 As Graphics = Graphics.FromImage(finalbmp4)
        graph4.DrawImage(im, New Rectangle(0, 0, t + imgComple, hauteur + imgComple), New Rectangle(t * 3, posY, t + imgComple, hauteur + imgComple), GraphicsUnit.Pixel)
        finalbmp4.Save((WriteUserFolder.UserFolder & "\Files\" & idstr & "_fondback_4_" & posY & ext).Replace("\", "/"))
        graph4.Dispose() : finalbmp4.Dispose()
        Dim Block_Fond_4 As New Cbloc(2)
        Block_Fond_4.data = idstr & "_fondback_4_" & posY & ext
        Block_Fond_4.X = (t) - posX
        Block_Fond_4.Y = (hauteur * 2) - posY - posYY
        Block_Fond_4.Width = t + imgComple
        Block_Fond_4.Height = hauteur + imgComple
        BaseBlocs.Add(Block_Fond_4)
    End Sub

    Private Sub LanguageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LanguageToolStripMenuItem.Click
        ' The dialog receives this form and is shown modally.
        Dim fg As New FormGlobalization(Me)
        fg.ShowDialog()
    End Sub

    Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem.Click
        ' Opens the help page with the default handler. Any failure is ignored.
        Try
            Process.Start("http://www.help-site.example/seldevik.php?lang=en")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolExportHtml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolExportHtml.Click
        ' Only a folder chosen with OK is exported to. GoToFolder proceeds only when SelectedPath
        ' is an existing folder.
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then GoToFolder(FolderBrowserDialog1.SelectedPath)

    End Sub

    Friend Sub GoToFolder(ByVal fold As String)
        If Directory.Exists(fold) Then
            ' The XML is refreshed and the site is rebuilt before the RenderHTML folder is copied
            ' to the chosen folder.
            sauvegardePlan(BaseBlocs, WriteUserFolder.UserFolder & "\Files\seldevik.xml", origine, zoom, backgroundcolor)
            initializeSite()
            CopyFolderToFolderForExport(WriteUserFolder.UserFolder & "\RenderHTML", fold)
        End If
    End Sub


    Public Sub CopyFolderToFolderForExport(ByVal FolderBase As String, ByVal FolderDest As String)
        Dim FileFromFolder As String = FolderBase
        Try
            Dim filesIn As String() = Directory.GetFileSystemEntries(FileFromFolder)
            For Each file In filesIn
                ' Strips the base path and every backslash. For example, an entry ending in
                ' "RenderHTML\index.html" becomes "index.html".
                Dim shortName As String = Mid(file, Len(FileFromFolder) + 1)
                shortName = (Replace(shortName, "\", ""))
                ' At this level, files whose name contains ".exe" are skipped. Subfolders are
                ' created when missing, and their copying is left to CopyFolderToFolder.
                If System.IO.File.Exists(file) And shortName.IndexOf(".exe") = -1 Then
                    CopieFileExecuteHTML(file, FolderDest & "\" & shortName)
                ElseIf Directory.Exists(file) Then
                    If Not Directory.Exists(FolderDest & "\" & shortName) Then Directory.CreateDirectory(FolderDest & "\" & shortName)
                    CopyFolderToFolder(FolderBase & "\" & shortName, FolderDest & "\" & shortName)
                End If
            Next
        Catch ex As Exception
            ' Any error stops the remaining entries and is shown in a message box.
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
