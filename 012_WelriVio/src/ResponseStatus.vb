''' <summary>
''' The status of an engine answer (the ResponseStatus of its Response row): 0 failed, 1 succeeded.
''' </summary>
Public Enum ResponseStatus
    Fail = 0
    Success = 1
End Enum
