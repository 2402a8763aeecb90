''' <summary>
''' Arc directions returned by trouveG2G3: 3 for G3 (counter-clockwise), 2 for G2 (clockwise).
''' </summary>
Public Enum IDTool
    Arc2ClockWise = 2
    Arc2CounterClockWise = 3
End Enum
