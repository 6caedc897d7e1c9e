''' <summary>
''' One set of (x, y) points for BeltadorGraph, with its own scales, labels, point style and
''' formulas. Points may be added from another thread while the graph draws.
''' </summary>
Public Class BeltadorGraphSeries
    Public Enum LabelPostion
        Left
        Right
        Top
        Bottom
    End Enum

    Public Enum LabelOrientation
        Horizontal
        ''' <summary>Turned a quarter left, reading bottom to top.</summary>
        VerticalRotated
    End Enum

    Public Enum PointShapes
        Circle
        Square
        Triangle
        Diamond
        Pentagon
        Star
    End Enum

    Public Event SeriesUpdated()
    Public Event ScaleUpdated()

    Private lXPoints As New List(Of Double)
    Private lYPoints As New List(Of Double)
    Private lFormulas As New List(Of BeltadorGraphFormula)
    Private bAutoScaleX As Boolean = False
    Private bAutoScaleY As Boolean = False
    ' The extremes of the points, widened as points arrive so autoscaling needs no pass over them.
    Private dMinX As Double = Double.MaxValue, dMaxX As Double = Double.MinValue
    Private dMinY As Double = Double.MaxValue, dMaxY As Double = Double.MinValue

    Public Property Name As String = ""
    Public Property Font As New Font("Times New Roman", 12)
    Public Property Color As Color = Color.Black
    ''' <summary>Whether XLabelText and YLabelText are drawn.</summary>
    Public Property LabelScale As Boolean = True
    Public Property ConnectPoints As Boolean = False
    Public Property PointSize As Integer = 3
    Public Property LineSize As Integer = 1
    Public Property PointShape As PointShapes = PointShapes.Circle
    Public Property XLabelText As String = ""
    Public Property YLabelText As String = ""
    Public Property XScaleMax As Double = 10
    Public Property XScaleMin As Double = 0
    Public Property YScaleMax As Double = 10
    Public Property YScaleMin As Double = 0
    Public Property XScaleLogarithmic As Boolean = False
    Public Property YScaleLogarithmic As Boolean = False
    Public Property XLabelPostion As LabelPostion = LabelPostion.Bottom
    Public Property YLabelPosition As LabelPostion = LabelPostion.Left
    Public Property XLabelOrientation As LabelOrientation = LabelOrientation.Horizontal
    Public Property YLabelOrientation As LabelOrientation = LabelOrientation.VerticalRotated
    Public Property XScaleLabelPosition As LabelPostion = LabelPostion.Bottom
    Public Property YScaleLabelPosition As LabelPostion = LabelPostion.Left
    Public Property DisableXScaleLabels As Boolean = False
    Public Property DisableYScaleLabels As Boolean = False
    ''' <summary>With XEnabled only the last LastX points are drawn and scaled; likewise YEnabled and LastY.</summary>
    Public Property XEnabled As Boolean = False
    Public Property YEnabled As Boolean = False
    Public Property LastX As Integer = 100
    Public Property LastY As Integer = 100

    Public Property AutoScaleX As Boolean
        Get
            Return bAutoScaleX
        End Get
        Set(ByVal value As Boolean)
            bAutoScaleX = value
            ReScale()
        End Set
    End Property

    Public Property AutoScaleY As Boolean
        Get
            Return bAutoScaleY
        End Get
        Set(ByVal value As Boolean)
            bAutoScaleY = value
            ReScale()
        End Set
    End Property

    ''' <summary>The live list of X values, in the order added.</summary>
    Public ReadOnly Property XPoints As List(Of Double)
        Get
            Return lXPoints
        End Get
    End Property

    Public ReadOnly Property Formulas As List(Of BeltadorGraphFormula)
        Get
            Return lFormulas
        End Get
    End Property

    Public Sub AddFormula(ByVal sFormula As String, ByVal clrColor As Color, ByVal iLineSize As Integer)
        AddFormula(New BeltadorGraphFormula With {.Formula = sFormula, .Color = clrColor, .LineSize = iLineSize})
    End Sub

    Public Sub AddFormula(ByVal f As BeltadorGraphFormula)
        lFormulas.Add(f)
        RaiseEvent SeriesUpdated()
    End Sub

    Public Sub RemoveFormula(ByVal f As BeltadorGraphFormula)
        lFormulas.Remove(f)
        RaiseEvent SeriesUpdated()
    End Sub

    Public Sub Add(ByVal x As Double, ByVal y As Double)
        SyncLock lXPoints
            lXPoints.Add(x)
            lYPoints.Add(y)
            dMinX = Math.Min(dMinX, x) : dMaxX = Math.Max(dMaxX, x)
            dMinY = Math.Min(dMinY, y) : dMaxY = Math.Max(dMaxY, y)
        End SyncLock
        RaiseEvent SeriesUpdated()
        ReScale()
    End Sub

    ''' <summary>Replaces all points with the pairs of the two lists.</summary>
    Public Sub SetPoints(ByVal xs As List(Of Double), ByVal ys As List(Of Double))
        SyncLock lXPoints
            lXPoints.Clear()
            lYPoints.Clear()
            lXPoints.AddRange(xs)
            lYPoints.AddRange(ys)
        End SyncLock
        SetExtremes(xs, ys)
        RaiseEvent SeriesUpdated()
        ReScale()
    End Sub

    Public Sub Clear()
        SyncLock lXPoints
            lXPoints.Clear()
            lYPoints.Clear()
        End SyncLock
        SetExtremes(lXPoints, lYPoints)
        RaiseEvent SeriesUpdated()
    End Sub

    Private Sub SetExtremes(ByVal xs As List(Of Double), ByVal ys As List(Of Double))
        dMinX = Double.MaxValue : dMaxX = Double.MinValue
        dMinY = Double.MaxValue : dMaxY = Double.MinValue
        For i As Integer = 0 To xs.Count - 1
            dMinX = Math.Min(dMinX, xs(i)) : dMaxX = Math.Max(dMaxX, xs(i))
            dMinY = Math.Min(dMinY, ys(i)) : dMaxY = Math.Max(dMaxY, ys(i))
        Next
    End Sub

    ''' <summary>A copy of the points that are shown: all of them, or the last LastX / LastY.</summary>
    Friend Sub CopyPoints(ByRef xs As List(Of Double), ByRef ys As List(Of Double))
        SyncLock lXPoints
            Dim iCount As Integer = lXPoints.Count
            If XEnabled Then iCount = Math.Min(iCount, LastX)
            If YEnabled Then iCount = Math.Min(iCount, LastY)
            xs = lXPoints.GetRange(lXPoints.Count - iCount, iCount)
            ys = lYPoints.GetRange(lYPoints.Count - iCount, iCount)
        End SyncLock
    End Sub

    ''' <summary>
    ''' While autoscaling, the scale spans the shown points exactly; a scale set by hand after the
    ''' points stays until the next point arrives.
    ''' </summary>
    Private Sub ReScale()
        If Not (bAutoScaleX OrElse bAutoScaleY) Then Return
        Dim dX0 As Double = dMinX, dX1 As Double = dMaxX, dY0 As Double = dMinY, dY1 As Double = dMaxY
        ' Only the shown window counts, so its extremes are taken afresh.
        If XEnabled OrElse YEnabled Then
            Dim xs As List(Of Double) = Nothing, ys As List(Of Double) = Nothing
            CopyPoints(xs, ys)
            If xs.Count = 0 Then Return
            dX0 = xs.Min : dX1 = xs.Max : dY0 = ys.Min : dY1 = ys.Max
        End If
        If dX0 > dX1 Then Return
        If bAutoScaleX Then
            XScaleMin = dX0
            XScaleMax = dX1
        End If
        If bAutoScaleY Then
            YScaleMin = dY0
            YScaleMax = dY1
        End If
        RaiseEvent ScaleUpdated()
    End Sub
End Class
