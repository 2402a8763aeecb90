''' <summary>
''' TypeGeo codes of the DXF elements, as CBlocDXF.Paint and its bounds use them.
''' </summary>
Public Enum IDTypeEntityFormeDXF
    LineDxf = 1
    Circledxf = 2
    ArcDxf = 3
End Enum
