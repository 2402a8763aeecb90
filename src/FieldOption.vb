''' <summary>
''' One entry of ClieTabOptions.
''' </summary>
Public Class FieldOption
End Class
