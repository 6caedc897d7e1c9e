''' <summary>
''' What the progress circle writes in its centre. The values are the renderer's text modes (its 0 writes no
''' text), as a new circle's stored mode 1 is a percentage.
''' </summary>
Public Enum ProgressCircleDisplayMode
    Percent = 1
    Fraction = 2
    RawValue = 3
End Enum
