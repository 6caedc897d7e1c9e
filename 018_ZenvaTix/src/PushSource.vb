Namespace Global.AlveZa.Components.Controllers

    ''' <summary>
    ''' Kinds of source a push source reads from.
    ''' </summary>
    Public Enum SourceType
        Local_Path
    End Enum

    ''' <summary>
    ''' Base of the push sources: each says whether its source can be read now, what kind it is,
    ''' and saves and loads its settings as text.
    ''' </summary>
    Public MustInherit Class PushSource

        Public MustOverride ReadOnly Property Available() As Boolean

        Public MustOverride ReadOnly Property PushSourceType() As SourceType

        Public MustOverride Function GetSaveData() As String

        Public MustOverride Function LoadSaveData(ByVal str As String) As Boolean

    End Class

End Namespace
