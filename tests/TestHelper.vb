Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program's main window on a fresh user folder and drives its controls as a user would.
''' </summary>
Module TestHelper

    ''' <summary>
    ''' The language is written to loca.txt before the start, as the Language window does; Nothing
    ''' starts without loca.txt.
    ''' </summary>
    Function NewPlan(Optional ByVal langue As String = "en-US") As FormP
        Dim home As String = Path.Combine(Path.GetTempPath(), "seldevik_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(home, "VeltaVo", "SELDEVIK"))
        If langue IsNot Nothing Then File.WriteAllText(Path.Combine(home, "VeltaVo", "SELDEVIK", "loca.txt"), langue)
        Environment.SetEnvironmentVariable("USERPROFILE", home)
        Dim f As New FormP
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Raises a control's event through its protected On... method, as Windows Forms does.
    ''' </summary>
    Sub Raise(ByVal ctl As Object, ByVal methodName As String, ByVal args As EventArgs)
        ctl.GetType().GetMethod(methodName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Type() {args.GetType()}, Nothing).Invoke(ctl, New Object() {args})
    End Sub

    ''' <summary>
    ''' Moves the mouse over the world point (x, y) of the canvas, then presses the button there.
    ''' </summary>
    Sub ClickAt(ByVal f As FormP, ByVal x As Single, ByVal y As Single, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Dim sx As Integer = CInt(f.origine.X + x * f.zoom)
        Dim sy As Integer = CInt(f.origine.Y - y * f.zoom)
        Raise(f.Ecran, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, sx, sy, 0))
        Raise(f.Ecran, "OnMouseDown", New MouseEventArgs(button, 1, sx, sy, 0))
        Raise(f.Ecran, "OnMouseUp", New MouseEventArgs(button, 1, sx, sy, 0))
    End Sub

    ''' <summary>
    ''' Drops a title at (100, 50), then clicks its anchor and waits for the radial menu to open.
    ''' </summary>
    Function TitleWithMenu(ByVal f As FormP) As Cbloc
        f.BtnTitle.PerformClick()
        ClickAt(f, 100, 50)
        ClickAt(f, 100, 50)
        Pump(400)
        Return f.BaseBlocs(0)
    End Function

    ''' <summary>
    ''' Lets the window's timers and paint messages run for the given time.
    ''' </summary>
    Sub Pump(ByVal ms As Integer)
        Dim fin As Date = Date.Now.AddMilliseconds(ms)
        While Date.Now < fin
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Function TestDxf() As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "plan.dxf")
    End Function

    ''' <summary>
    ''' Reads the test drawing as FormImportDxf does and loads the layer numbered calque (0 for all).
    ''' </summary>
    Function LoadDxf(ByVal calque As Integer, Optional ByVal fichier As String = Nothing) As convertDxfToSchemaEntity
        Dim s As New convertDxfToSchemaEntity
        s.FImportDXF = New FormImportDxf
        s.FImportDXF.ProgressBar1.Maximum = 5000
        s.chargeFichier(If(fichier, TestDxf()))
        s.trouveCalques(New ListBox)
        s.changeNumCalque(calque)
        s.chargeElements()
        Return s
    End Function

    ''' <summary>
    ''' Writes a DXF file of group code and value pairs, with the codes right-aligned on three
    ''' characters as drawing programs write them.
    ''' </summary>
    Function DxfFile(ByVal ParamArray paires() As String) As String
        Dim fichier As String = Path.Combine(Environment.GetEnvironmentVariable("USERPROFILE"), "dessin.dxf")
        Dim lignes As New List(Of String)
        For i As Integer = 0 To paires.Length - 2 Step 2
            lignes.Add(paires(i).PadLeft(3))
            lignes.Add(paires(i + 1))
        Next
        File.WriteAllLines(fichier, lignes)
        Return fichier
    End Function

    ''' <summary>
    ''' The elements the DXF reader collected that pass the test.
    ''' </summary>
    Function Trouve(ByVal s As convertDxfToSchemaEntity, ByVal test As Func(Of CBlocDXF, Boolean)) As List(Of CBlocDXF)
        Dim l As New List(Of CBlocDXF)
        For i As Integer = 0 To s.objetsDXF.Count - 1
            If test(s.objetsDXF.Item(i)) Then l.Add(s.objetsDXF.Item(i))
        Next
        Return l
    End Function

    ''' <summary>
    ''' A file of the user's Files folder, with "/" so that GDI+ takes the path too.
    ''' </summary>
    Function UserFile(ByVal name As String) As String
        Return (WriteUserFolder.UserFolder & "\Files\" & name).Replace("\", "/")
    End Function

    ''' <summary>
    ''' Starts a plan whose background is a 400 by 500 picture cut into tiles, as Import image does.
    ''' </summary>
    Function PlanWithBackground() As FormP
        Dim f As FormP = NewPlan()
        Using bmp As New Bitmap(400, 500)
            bmp.Save(UserFile("fond.png"))
        End Using
        f.creationPartitionImage("fond.png")
        Return f
    End Function
End Module
