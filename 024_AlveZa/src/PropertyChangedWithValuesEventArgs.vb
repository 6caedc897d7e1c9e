''' <summary>
''' Event data that carries a property's value before and after a change. Both values are fixed by
''' the constructor and exposed read-only as Object, so receivers must cast them.
''' </summary>
Public Class PropertyChangedWithValuesEventArgs
    Inherits EventArgs

    Private ReadOnly oOldValue As Object
    Private ReadOnly oNewValue As Object

    Public ReadOnly Property OldValue() As Object
        Get
            Return oOldValue
        End Get
    End Property

    Public ReadOnly Property NewValue() As Object
        Get
            Return oNewValue
        End Get
    End Property

    Public Sub New(ByVal oOld As Object, ByVal oNew As Object)
        oOldValue = oOld
        oNewValue = oNew
    End Sub
End Class
