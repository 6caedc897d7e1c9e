''' <summary>
''' Holds the named values of one bar series, with its axis scale limits, label text, font and
''' placement settings, and raises events when the data or the scale changes. Add stores or
''' overwrites a value by name and raises SeriesUpdated. It then tracks running extremes in
''' XMin/XMax/YMin/YMax, choosing the axis by the bar origin. ReScale copies those extremes into the
''' scale fields for each axis that has auto-scaling on, and raises ScaleUpdated. Clear empties the
''' points and restores the sentinel extremes, so the next Add starts a fresh range.
''' </summary>
Public Class BeltadorGraphSeries_Bar
    Dim lpoints As New Dictionary(Of String, Double)
    Dim bAutoScaleY As Boolean = False
    Dim dYScaleMax As Double = 10
    Dim dYScaleMin As Double = 0
    Dim bLabelScaleY As Boolean = True
    ''' <summary>
    ''' YMax starts at Integer.MinValue and YMin at Integer.MaxValue, so the first value added on
    ''' this axis replaces both. Until then the pair stays inverted.
    ''' </summary>
    Dim YMax As Integer = Integer.MinValue
    Dim YMin As Integer = Integer.MaxValue

    Dim bDisableYScaleLabels As Boolean = False
    Dim eYScaleLabelPosition As BeltadorGraphSeries.LabelPostion = BeltadorGraphSeries.LabelPostion.Left

    Dim bAutoScaleX As Boolean = False
    Dim dXScaleMax As Double = 10
    Dim dXScaleMin As Double = 0
    Dim bLabelScaleX As Boolean = True
    ''' <summary>
    ''' When bars grow from the left, X is the value axis. With a bottom origin, Add overwrites
    ''' these with 0 and the bar count.
    ''' </summary>
    Dim XMax As Integer = Integer.MinValue
    Dim XMin As Integer = Integer.MaxValue

    Dim bDisableXScaleLabels As Boolean = False
    Dim eXScaleLabelPosition As BeltadorGraphSeries.LabelPostion = BeltadorGraphSeries.LabelPostion.Bottom

    Dim bLabelScale As Boolean = True
    Dim sYLabelText As String = ""
    Dim sXLabelText As String = ""
    Dim lFont As New Font("Times New Roman", 12)
    Dim eYLabelPosition As BeltadorGraphSeries.LabelPostion = BeltadorGraphSeries.LabelPostion.Left
    Dim eXLabelPosition As BeltadorGraphSeries.LabelPostion = BeltadorGraphSeries.LabelPostion.Bottom
    Dim eYLabelOrientation As BeltadorGraphSeries.LabelOrientation = BeltadorGraphSeries.LabelOrientation.VerticalRotated
    Dim eXLabelOrientation As BeltadorGraphSeries.LabelOrientation = BeltadorGraphSeries.LabelOrientation.Horizontal


    Public Event SeriesUpdated()
    Public Event ScaleUpdated()

    Dim cColor As Color = Color.Black
    Dim iBarLabelPadding As Integer = 3
    ''' <summary>
    ''' Add handles only Bottom and Left. With Top or Right it tracks no extremes and leaves the
    ''' bar-count axis alone, although a new key still triggers ReScale.
    ''' </summary>
    Dim eBarOrigin As BarOrigin = BarOrigin.Bottom
    Public ReadOnly Property Points As Dictionary(Of String, Double)
        Get
            Return lpoints
        End Get
    End Property

    Public Property LabelScale As Boolean
        Get
            Return bLabelScale
        End Get
        Set(ByVal value As Boolean)
            bLabelScale = value
        End Set
    End Property

    Public Property AutoScaleY As Boolean
        Get
            Return bAutoScaleY
        End Get
        Set(ByVal value As Boolean)
            bAutoScaleY = value
            ' With no points yet, the extremes are still the sentinels. Under VB's default
            ' overflow checking, their Integer subtraction in ReScale throws, so the catch falls
            ' back to a 0 to 1000 range.
            ReScale()
        End Set
    End Property

    Public Property YScaleMax As Double
        Get
            Return dYScaleMax
        End Get
        Set(ByVal value As Double)
            ' This setter raises no event and keeps auto-scaling on. While AutoScaleY is true, the
            ' next ReScale overwrites a value set here.
            dYScaleMax = value
        End Set
    End Property

    Public Property YScaleMin As Double
        Get
            Return dYScaleMin
        End Get
        Set(ByVal value As Double)
            dYScaleMin = value
        End Set
    End Property

    Public Property AutoScaleX As Boolean
        Get
            Return bAutoScaleX
        End Get
        Set(ByVal value As Boolean)
            bAutoScaleX = value
            ReScale()
        End Set
    End Property

    Public Property XScaleMax As Double
        Get
            Return dXScaleMax
        End Get
        Set(ByVal value As Double)
            dXScaleMax = value
        End Set
    End Property

    Public Property XScaleMin As Double
        Get
            Return dXScaleMin
        End Get
        Set(ByVal value As Double)
            dXScaleMin = value
        End Set
    End Property

    Public Property YLabelText As String
        Get
            Return sYLabelText
        End Get
        Set(ByVal value As String)
            sYLabelText = value
        End Set
    End Property
    Public Property XLabelText As String
        Get
            Return sXLabelText
        End Get
        Set(ByVal value As String)
            sXLabelText = value
        End Set
    End Property
    Public Property Color As Color
        Get
            Return cColor
        End Get
        Set(value As Color)
            cColor = value
        End Set
    End Property
    Public Property YLabelOrientation As BeltadorGraphSeries.LabelOrientation
        Get
            Return eYLabelOrientation
        End Get
        Set(ByVal value As BeltadorGraphSeries.LabelOrientation)
            eYLabelOrientation = value
        End Set
    End Property

    Public Property XLabelOrientation As BeltadorGraphSeries.LabelOrientation
        Get
            Return eXLabelOrientation
        End Get
        Set(ByVal value As BeltadorGraphSeries.LabelOrientation)
            eXLabelOrientation = value
        End Set
    End Property

    Public Property YLabelPosition As BeltadorGraphSeries.LabelPostion
        Get
            Return eYLabelPosition
        End Get
        Set(ByVal value As BeltadorGraphSeries.LabelPostion)
            eYLabelPosition = value
        End Set
    End Property

    Public Property XLabelPostion As BeltadorGraphSeries.LabelPostion
        Get
            Return eXLabelPosition
        End Get
        Set(ByVal value As BeltadorGraphSeries.LabelPostion)
            eXLabelPosition = value
        End Set
    End Property
    Public Property Font As Font
        Get
            Return lFont
        End Get
        Set(ByVal value As Font)
            lFont = value
        End Set
    End Property
    Public Enum BarOrigin
        Bottom = 1
        Top
        Left
        Right
    End Enum

    Public Property BarOriginSide As BarOrigin
        Get
            Return eBarOrigin
        End Get
        Set(value As BarOrigin)
            eBarOrigin = value
        End Set
    End Property

    Public Property BarLabelPadding As Integer
        Get
            ' Negative padding is accepted by the setter but clamped to 0 here, and the clamped
            ' value is written back.
            If iBarLabelPadding < 0 Then
                iBarLabelPadding = 0
            End If
            Return iBarLabelPadding
        End Get
        Set(value As Integer)
            iBarLabelPadding = value
        End Set
    End Property

    Public Property DisableXScaleLabels As Boolean
        Get
            Return bDisableXScaleLabels
        End Get
        Set(ByVal value As Boolean)
            bDisableXScaleLabels = value
            ' The scale-label setters raise ScaleUpdated, while the scale range setters above do
            ' not.
            RaiseEvent ScaleUpdated()
        End Set
    End Property

    Public Property DisableYScaleLabels As Boolean
        Get
            Return bDisableYScaleLabels
        End Get
        Set(ByVal value As Boolean)
            bDisableYScaleLabels = value
            RaiseEvent ScaleUpdated()
        End Set
    End Property

    Public Property XScaleLabelPosition As BeltadorGraphSeries.LabelPostion
        Get
            Return eXScaleLabelPosition
        End Get
        Set(ByVal value As BeltadorGraphSeries.LabelPostion)
            eXScaleLabelPosition = value
            RaiseEvent ScaleUpdated()
        End Set
    End Property

    Public Property YScaleLabelPosition As BeltadorGraphSeries.LabelPostion
        Get
            Return eYScaleLabelPosition
        End Get
        Set(ByVal value As BeltadorGraphSeries.LabelPostion)
            eYScaleLabelPosition = value
            RaiseEvent ScaleUpdated()
        End Set
    End Property

    Public Sub Add(newpoint As KeyValuePair(Of String, Double))
        Dim bExists As Boolean = False
        ' An existing name keeps its entry and only its value changes. bExists then stops the
        ' bar-count axis from being recomputed.
        If lpoints.ContainsKey(newpoint.Key) = True Then
            lpoints.Item(newpoint.Key) = newpoint.Value
            bExists = True
        Else
            lpoints.Add(newpoint.Key, newpoint.Value)


        End If

        ' This event fires before the extremes and scale fields are updated, so a handler that
        ' reads YScaleMax still sees the previous scale.
        RaiseEvent SeriesUpdated()

        Dim bChangedScale As Boolean = False

        Select Case eBarOrigin
            Case BarOrigin.Bottom
                If bAutoScaleY = True Then

                    ' The comparison uses the raw Double, but the stored extreme is CInt-rounded,
                    ' and CInt rounds halves to even. For example, 7.4 against YMax 7 passes the
                    ' test and stores 7 again. A value of 2.5 stores 2. A value outside the
                    ' Integer range throws here. Extremes only widen: overwriting a value with a
                    ' smaller one never lowers YMax.
                    If newpoint.Value < YMin Then
                        YMin = CInt(newpoint.Value)
                        bChangedScale = True
                    End If
                    If newpoint.Value > YMax Then
                        YMax = CInt(newpoint.Value)
                        bChangedScale = True
                    End If
                End If

            Case BarOrigin.Left
                If bAutoScaleX = True Then

                    ' With a left origin, the values lie along X, so the same widening rules apply
                    ' to XMin and XMax.
                    If newpoint.Value < XMin Then
                        XMin = CInt(newpoint.Value)
                        bChangedScale = True
                    End If
                    If newpoint.Value > XMax Then
                        XMax = CInt(newpoint.Value)
                        bChangedScale = True
                    End If
                End If

        End Select



        If bExists = False Then

            Select Case eBarOrigin
                Case BarOrigin.Bottom
                    XMin = 0
                    ' The category axis spans 0 to the number of distinct names. Adding a third
                    ' new name gives XMax = 3.
                    XMax = lpoints.Keys.Count
                Case BarOrigin.Left
                    YMin = 0
                    YMax = lpoints.Keys.Count

            End Select
            bChangedScale = True
        End If
        ' ReScale runs when a value widened the extremes or a new key changed the count, so the
        ' new count reaches the scale fields.
        If bChangedScale = True Then
            ReScale()
        End If
    End Sub


    Public Sub Add(name As String, y As Double)

        ' This convenience overload wraps the name and value into a pair, so all adds go through
        ' the same update and rescale path.
        Add(New KeyValuePair(Of String, Double)(name, y))

    End Sub

    Public Sub Clear()
        ' Clearing an already empty series raises no events and leaves the extremes untouched.
        If lpoints.Count > 0 Then
            lpoints.Clear()
            RaiseEvent SeriesUpdated()
            XMax = Integer.MinValue
            XMin = Integer.MaxValue
            YMax = Integer.MinValue
            YMin = Integer.MaxValue
            ' Once the sentinels are restored, ReScale's subtraction overflows, and any
            ' auto-scaled axis falls back to the 0 to 1000 range until points are added.
            If bAutoScaleX = True OrElse bAutoScaleY = True Then ReScale()

        End If
    End Sub

    Private Sub ReScale()

        If bAutoScaleX = True Then
            Dim rangeX As Long
            Try
                ' XMax and XMin are both Integer, so this subtraction is done in Integer before it
                ' is widened to Long. The inverted sentinel pair is what can overflow here.
                rangeX = XMax - XMin

                dXScaleMax = XMax


                dXScaleMin = XMin

                ' A non-negative minimum is pinned to 0 so that bars start at the axis. For
                ' example, extremes of 3 and 12 give a scale of 0 to 12, while extremes of -4 and
                ' 12 keep -4 to 12.
                If XMin >= 0 Then
                    dXScaleMin = 0
                End If
            Catch ex As Exception
                ' This fallback range applies whenever the range calculation throws, which in
                ' practice means the extremes are still at their sentinel values.
                dXScaleMax = 1000
                dXScaleMin = 0
            End Try

        End If

        If bAutoScaleY = True Then
            Dim rangeY As Long
            Try
                rangeY = (YMax - YMin)

                dYScaleMax = YMax


                dYScaleMin = YMin

                If YMin >= 0 Then
                    dYScaleMin = 0
                End If
            Catch ex As Exception
                dYScaleMax = 1000
                dYScaleMin = 0
            End Try
        End If
        ' The event fires even when neither axis auto-scales. This is the only place where a
        ' changed bar count or new extremes are announced to listeners.
        RaiseEvent ScaleUpdated()
    End Sub

End Class
