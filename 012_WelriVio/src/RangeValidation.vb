' Defines attached ValidMin and ValidMax numbers that can be set on any UI element, with Get and
' Set accessors that follow the WPF attached property pattern.
Imports System.Windows

Public Class RangeValidation
    ''' <summary>
    ''' The defaults of Double.MinValue and Double.MaxValue mean that an element with neither value
    ''' set reads as allowing the whole Double range.
    ''' </summary>
    Public Shared ReadOnly ValidMinProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("ValidMin", GetType(Double), GetType(RangeValidation),
                                            New PropertyMetadata(Double.MinValue))

    Public Shared ReadOnly ValidMaxProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("ValidMax", GetType(Double), GetType(RangeValidation),
                                            New PropertyMetadata(Double.MaxValue))

    Public Shared Sub SetValidMin(element As UIElement, ByVal value As Double)
        element.SetValue(ValidMinProperty, value)
    End Sub
    Public Shared Function GetValidMin(element As UIElement) As Double
        Return CDbl(element.GetValue(ValidMinProperty))
    End Function


    Public Shared Sub SetValidMax(element As UIElement, ByVal value As Double)
        element.SetValue(ValidMaxProperty, value)
    End Sub
    Public Shared Function GetValidMax(element As UIElement) As Double
        Return CDbl(element.GetValue(ValidMaxProperty))
    End Function
End Class
