''' <summary>
''' Keeps a collection of subgroups and derives from it the figures for a range chart and a means
''' chart. RBar and XDoubleBar average the subgroups' Range and Average values.
''' CalculateControlLimits combines them with values looked up by the first subgroup's Size, and UCL
''' and LCL recompute those limits on every read and round them to two places. MaxGraphValue and
''' MinGraphValue widen the observed extremes to include the limits and pad by one, giving
''' whole-number axis bounds. Every limit calculation reads colSubGroups(0), so at least one
''' subgroup must be present.
''' </summary>
Public Class XBarRBar
    Public Enum XBarRBarMode
        RBar
        XBar
    End Enum
    Private colSubGroups As New SubGroupCollection
    ''' <summary>
    ''' These hold the results of the last CalculateControlLimits call and are overwritten on each
    ''' UCL or LCL read.
    ''' </summary>
    Private Rbar_UCL As Decimal = 0
    Private Rbar_LCL As Decimal = 0
    Private Xbar_UCL As Decimal = 0
    Private Xbar_LCL As Decimal = 0
    Private xrBarMode As XBarRBarMode = XBarRBarMode.RBar
    Private dsDataSource As DataSet = Nothing
    Public Property SubGroups() As SubGroupCollection
        Get
            Return colSubGroups
        End Get
        Set(ByVal value As SubGroupCollection)
            colSubGroups = value
        End Set
    End Property
    Public ReadOnly Property GroupCount() As Integer
        Get
            Return colSubGroups.Count
        End Get
    End Property
    ''' <summary>
    ''' Sums the subgroup ranges, giving 0 when there are no subgroups.
    ''' </summary>
    Public ReadOnly Property SigmaRi() As Decimal
        Get
            Dim dTempValue As Decimal
            For i As Integer = 0 To colSubGroups.Count - 1
                dTempValue = dTempValue + colSubGroups(i).Range
            Next
            Return dTempValue
        End Get
    End Property
    ''' <summary>
    ''' Returns the sum of the subgroup averages, and XDoubleBar divides this sum by the group
    ''' count.
    ''' </summary>
    Public ReadOnly Property XBar() As Decimal
        Get
            Dim dTempValue As Decimal
            For i As Integer = 0 To colSubGroups.Count - 1
                dTempValue = dTempValue + colSubGroups(i).Average
            Next
            Return dTempValue
        End Get
    End Property
    Public ReadOnly Property RBar() As Decimal
        Get
            If SubGroups.Count = 0 Then
                Return 0
            Else
                Return SigmaRi / colSubGroups.Count
            End If
        End Get
    End Property
    Public ReadOnly Property XDoubleBar() As Decimal
        Get
            ' With no subgroups this Decimal division throws DivideByZeroException, whereas RBar
            ' returns 0.
            Return XBar / colSubGroups.Count
        End Get
    End Property
    Public Property DataSource() As DataSet
        Get
            Return dsDataSource
        End Get
        Set(ByVal value As DataSet)
            dsDataSource = value
        End Set
    End Property
    Public Property BarMode() As XBarRBarMode
        Get
            Return xrBarMode
        End Get
        Set(ByVal value As XBarRBarMode)
            xrBarMode = value
        End Set
    End Property
    Private Sub CalculateControlLimits()
        ' Every group is looked up by the first group's Size. The means limits are centred on
        ' XDoubleBar, so XDoubleBar 10 and RBar 2 give 10 ± 2 × A2(size).
        Rbar_UCL = RBar * ProcessCapabilityConstants.D4(colSubGroups(0).Size)
        Rbar_LCL = RBar * ProcessCapabilityConstants.D3(colSubGroups(0).Size)
        Xbar_UCL = XDoubleBar + RBar * ProcessCapabilityConstants.A2(colSubGroups(0).Size)
        Xbar_LCL = XDoubleBar - RBar * ProcessCapabilityConstants.A2(colSubGroups(0).Size)
    End Sub
    Public ReadOnly Property UCL(ByVal Type As XBarRBarMode) As Decimal
        Get

            ' The limits are recomputed on each read, so edits to SubGroups are reflected straight
            ' away.
            CalculateControlLimits()
            If Type = XBarRBarMode.RBar Then
                ' FormatNumber rounds to two places and CDec parses the text back, so 6.3456
                ' becomes 6.35.
                Return CDec(FormatNumber(Rbar_UCL, 2))
            ElseIf Type = XBarRBarMode.XBar Then
                Return CDec(FormatNumber(Xbar_UCL, 2))
            End If
        End Get
    End Property
    Public ReadOnly Property LCL(ByVal Type As XBarRBarMode) As Decimal
        Get
            CalculateControlLimits()
            If Type = XBarRBarMode.RBar Then
                Return CDec(FormatNumber(Rbar_LCL, 2))
            ElseIf Type = XBarRBarMode.XBar Then
                Return CDec(FormatNumber(Xbar_LCL, 2))
            End If
        End Get
    End Property
    ''' <summary>
    ''' This is the default property, so an instance indexed by a mode reads it.
    ''' </summary>
    Default Public ReadOnly Property MaxGraphValue(ByVal mode As XBarRBarMode) As Integer
        Get
            Dim iReturnValue As Integer = 0
            For i As Integer = 0 To colSubGroups.Count - 1
                If mode = XBarRBarMode.XBar Then
                    If colSubGroups(i).Average > iReturnValue Then
                        ' Assigning the Decimal to an Integer rounds it. Averages 4.6 and 5.2 both
                        ' give 5, a UCL of 6.34 then raises that to 6, and the result is 7.
                        ' Because the start is 0, negative values never lower it.
                        iReturnValue = colSubGroups(i).Average
                    End If
                ElseIf mode = XBarRBarMode.RBar Then
                    If colSubGroups(i).Range > iReturnValue Then
                        iReturnValue = colSubGroups(i).Range
                    End If
                End If
            Next
            If UCL(mode) > iReturnValue Then
                iReturnValue = UCL(mode)
            End If
            Return iReturnValue + 1
        End Get

    End Property
    ReadOnly Property MinGraphValue(ByVal mode As XBarRBarMode) As Integer
        Get
            ' Starts from a large value so that the first subgroup replaces it.
            Dim iReturnValue As Integer = 99999999
            For i As Integer = 0 To colSubGroups.Count - 1
                If mode = XBarRBarMode.XBar Then
                    If colSubGroups(i).Average < iReturnValue Then
                        iReturnValue = colSubGroups(i).Average
                    End If
                ElseIf mode = XBarRBarMode.RBar Then
                    If colSubGroups(i).Range < iReturnValue Then
                        iReturnValue = colSubGroups(i).Range
                    End If
                End If
            Next
            If LCL(mode) < iReturnValue Then
                iReturnValue = LCL(mode)
            End If
            ' Subtracting one leaves a margin below the lowest point or limit, mirroring the + 1
            ' in MaxGraphValue.
            Return iReturnValue - 1
        End Get

    End Property

End Class
