''' <summary>
''' The kind of input CommandLine is taking: eLeft for a line, eRight for a curve.
''' </summary>
Public Enum Side
    eLeft
    eRight
End Enum
