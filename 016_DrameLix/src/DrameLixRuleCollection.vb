''' <summary>
''' The rules in the order added; Item(name) gives Nothing for an unknown name. Clone copies every rule.
''' </summary>
Public Class DrameLixRuleCollection
    Inherits ObjectModel.Collection(Of DrameLixRule)
    Implements ICloneable

    Default Public Overloads ReadOnly Property Item(ByVal name As String) As DrameLixRule
        Get
            Return Me.FirstOrDefault(Function(r) r.Name = name)
        End Get
    End Property

    Public Overloads Sub Remove(ByVal name As String)
        Dim rule As DrameLixRule = Item(name)
        If rule IsNot Nothing Then Remove(rule)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim ret As New DrameLixRuleCollection
        For Each rule As DrameLixRule In Me
            ret.Add(rule.Clone)
        Next
        Return ret
    End Function
End Class
