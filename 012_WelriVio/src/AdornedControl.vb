Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media

''' <summary>
''' A ContentControl that shows its AdornerContent over its content, in the adorner layer, while
''' IsAdornerVisible is True (the loading wheel and the message pane of the controls).
''' </summary>
Public Class AdornedControl
    Inherits ContentControl

    Public Shared ReadOnly IsAdornerVisibleProperty As DependencyProperty = DependencyProperty.Register("IsAdornerVisible", GetType(Boolean), GetType(AdornedControl),
        New FrameworkPropertyMetadata(False, Sub(d, e) DirectCast(d, AdornedControl).UpdateAdorner()))

    Public Shared ReadOnly AdornerContentProperty As DependencyProperty = DependencyProperty.Register("AdornerContent", GetType(FrameworkElement), GetType(AdornedControl),
        New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, AdornedControl).AdornerContentChanged(e)))

    Private myAdorner As ContentAdorner = Nothing

    Public Sub New()
        AddHandler Loaded, Sub() UpdateAdorner()
        AddHandler Unloaded, Sub() HideAdorner()
    End Sub

    Public Property IsAdornerVisible As Boolean
        Get
            Return CBool(GetValue(IsAdornerVisibleProperty))
        End Get
        Set(value As Boolean)
            SetValue(IsAdornerVisibleProperty, value)
        End Set
    End Property

    Public Property AdornerContent As FrameworkElement
        Get
            Return DirectCast(GetValue(AdornerContentProperty), FrameworkElement)
        End Get
        Set(value As FrameworkElement)
            SetValue(AdornerContentProperty, value)
        End Set
    End Property

    Private Sub AdornerContentChanged(e As DependencyPropertyChangedEventArgs)
        HideAdorner()
        ' The overlay is a logical child of this control, so it takes its DataContext and resources.
        If e.OldValue IsNot Nothing Then RemoveLogicalChild(e.OldValue)
        If e.NewValue IsNot Nothing Then AddLogicalChild(e.NewValue)
        UpdateAdorner()
    End Sub

    Private Sub UpdateAdorner()
        If Not IsAdornerVisible OrElse AdornerContent Is Nothing Then
            HideAdorner()
            Return
        End If
        If myAdorner IsNot Nothing Then Return
        ' Until the control is in a window there is no adorner layer; Loaded shows it then.
        Dim layer As AdornerLayer = AdornerLayer.GetAdornerLayer(Me)
        If layer Is Nothing Then Return
        myAdorner = New ContentAdorner(Me, AdornerContent)
        layer.Add(myAdorner)
    End Sub

    Private Sub HideAdorner()
        If myAdorner Is Nothing Then Return
        Dim layer As AdornerLayer = AdornerLayer.GetAdornerLayer(Me)
        If layer IsNot Nothing Then layer.Remove(myAdorner)
        myAdorner.Release()
        myAdorner = Nothing
    End Sub

    ''' <summary>Holds the overlay as its one visual child, sized to the adorned control.</summary>
    Private Class ContentAdorner
        Inherits Adorner

        Private ReadOnly child As FrameworkElement

        Public Sub New(adorned As UIElement, content As FrameworkElement)
            MyBase.New(adorned)
            child = content
            AddVisualChild(child)
        End Sub

        Public Sub Release()
            RemoveVisualChild(child)
        End Sub

        Protected Overrides ReadOnly Property VisualChildrenCount As Integer
            Get
                Return 1
            End Get
        End Property

        Protected Overrides Function GetVisualChild(index As Integer) As Visual
            Return child
        End Function

        Protected Overrides Function MeasureOverride(constraint As Size) As Size
            child.Measure(constraint)
            Return AdornedElement.RenderSize
        End Function

        Protected Overrides Function ArrangeOverride(finalSize As Size) As Size
            child.Arrange(New Rect(finalSize))
            Return finalSize
        End Function
    End Class
End Class
