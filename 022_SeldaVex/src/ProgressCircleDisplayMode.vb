''' <summary>
''' What the progress circle writes in its centre.
''' </summary>
Public Enum ProgressCircleDisplayMode
    Percent
    Fraction
    RawValue
End Enum
