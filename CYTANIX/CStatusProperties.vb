''' <summary>
''' Status of a measured value as the values helpers mark it (CValuesHelpers).
''' </summary>
Friend Class CStatusProperties

    ''' <summary>Status codes; Red is a value over the limit (CValuesHelpers.SignalOD).</summary>
    Public Enum teStatusInteger As Byte
        Red = CValuesHelpers.SignalOD
    End Enum

End Class
