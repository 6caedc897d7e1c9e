' Holds a single-series scatter plot of per-unit results with preset limit lines, exposed as a WPF
' BitmapSource through ScatterPlot. SetData creates the graph through InitGraph on first use, then
' points series 0 at the given columns and data and redraws the limit lines. Size is pushed to the
' graph when set and again on every read of ScatterPlot. PropertyChanged("ScatterPlot") tells
' views to read the image again.
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports AlveZa
Imports TorveTro
Imports DorsaTia
Namespace BeltadorSPC
Public Class SPCScatterChart
    Implements System.ComponentModel.INotifyPropertyChanged

    Private fgScatterPlot As FlexGraph
    Private szSize As Size = New Size(400, 200)
    Private sRelationDescription As String

    ''' <summary>
    ''' Only stored from the constructor and returned; nothing here reads it.
    ''' </summary>
    Private dsStation As DataservSystem

    Public ReadOnly Property Station() As DataservSystem
        Get
            Return dsStation
        End Get
    End Property

    Public Property RelationDescription() As String
        Get
            Return sRelationDescription
        End Get
        Set(ByVal value As String)
            SetField(sRelationDescription, value)
        End Set
    End Property

    Public Property Size() As Size
        Get
            Return szSize
        End Get
        Set(ByVal value As Size)
            ' ScatterPlot is notified even when the size is unchanged, because the call is outside
            ' SetField.
            If Not fgScatterPlot Is Nothing Then
                fgScatterPlot.Size = value
            End If
            SetField(szSize, value)
            OnPropertyChanged("ScatterPlot")
        End Set
    End Property

    Public ReadOnly Property ScatterPlot() As System.Windows.Media.Imaging.BitmapSource
        Get
            ' Before the graph exists views get Nothing instead of an image.
            If fgScatterPlot Is Nothing Then Return Nothing
            Try
                ' Reapplying Size here means a size set before InitGraph, which starts at 500x200,
                ' still takes effect.
                fgScatterPlot.Size = Size
                Return ConvertBitmapToBitmapSource(fgScatterPlot.Plot)
            Catch ex As Exception
                ' Failures are traced, and the view gets Nothing rather than an exception.
                System.Diagnostics.Trace.TraceError(ex.ToString())
                Return Nothing
            End Try
        End Get
    End Property

    Public Sub New(ByVal theStation As DataservSystem)
        dsStation = theStation
    End Sub

    Public Sub SetData(ByVal dsData As System.Data.DataSet, ByVal xColumn As String, ByVal yColumn As String, ByVal RelationType As String, ByVal MaxPreset As Double, ByVal MinPreset As Double, ByVal sDescription As String)
        RelationDescription = sDescription
        ' The graph is created once; later calls reuse series 0 and replace its columns, lines and
        ' data.
        If fgScatterPlot Is Nothing Then InitGraph()
        fgScatterPlot.Series(0).XColumn = xColumn
        fgScatterPlot.Series(0).YColumn = yColumn
        ' Clearing first stops limit lines from piling up across repeated SetData calls.
        fgScatterPlot.Series(0).HorizontalLines.Clear()
        Dim HLMax As New HorizontalLine(CDec(MaxPreset), "Max Preset")
        HLMax.LineType = HorizontalLine.HorizontalLineType.Solid
        HLMax.Color = Color.Red
        fgScatterPlot.Series(0).HorizontalLines.Add(HLMax)
        ' Only the exact text "RANGE" adds the min line; for any other relation type MinPreset is
        ' ignored and only the max line shows.
        Select Case RelationType
            Case "RANGE"
                Dim HLMin As New HorizontalLine(CDec(MinPreset), "Min Preset")
                HLMin.LineType = HorizontalLine.HorizontalLineType.Solid
                HLMin.Color = Color.Blue
                fgScatterPlot.Series(0).HorizontalLines.Add(HLMin)
        End Select
        fgScatterPlot.Series(0).DataSource = dsData
        ' Called after the data source is assigned, so it works on the new data.
        fgScatterPlot.Series(0).CorrectYRange()

        OnPropertyChanged("ScatterPlot")
    End Sub

    ''' <summary>
    ''' Public, so calling it again replaces the graph and drops the current data and limit lines
    ''' until SetData runs again.
    ''' </summary>
    Public Sub InitGraph()
        fgScatterPlot = New FlexGraph
        fgScatterPlot.XAxisLegend = "Units"
        fgScatterPlot.XAxisType = XAxisType.Ordinal
        fgScatterPlot.Size = New Size(500, 200)
        Dim gsSeries As New GraphSeries()
        With gsSeries
            .YAxisAlignment = HorizontalAlignment.Left
            .YAxisLabelColor = Color.Black
            .YAxisLegend = "Result"
            .DrawLines = False
            .DrawPoints = True
            .LineColor = Color.Black
            .GridColor = Color.Gainsboro
        End With
        fgScatterPlot.Series.Add(gsSeries)
    End Sub

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

    Protected Function SetField(Of T)(ByRef field As T, ByVal value As T, <System.Runtime.CompilerServices.CallerMemberName()> Optional ByVal propertyName As String = Nothing) As Boolean
        If EqualityComparer(Of T).Default.Equals(field, value) Then Return False
        field = value
        OnPropertyChanged(propertyName)
        Return True
    End Function
End Class
End Namespace
