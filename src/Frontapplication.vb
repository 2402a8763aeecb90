Module Frontapplication

    ''' <summary>
    ''' Cuts value after the given number of decimals, without rounding: 0.79 with 1 gives 0.7.
    ''' </summary>
    Function truncateDec(ByVal value As Double, ByVal decimals As Integer) As Double
        Dim factor As Double = Math.Pow(10, decimals)
        Return Math.Truncate(value * factor) / factor
    End Function

    ''' <summary>
    ''' The value's two bytes as a Base64 string.
    ''' </summary>
    Function convertionSerializeTOBase64(ByVal value As Short) As String
        Return Convert.ToBase64String(BitConverter.GetBytes(value))
    End Function

End Module
