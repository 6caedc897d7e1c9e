''' <summary>
''' Edits two numbers and serializes them as "NumberOutOfNumber:&lt;cycles&gt;:&lt;lastCycles&gt;:".
''' SetOptionInfo reads that format back by position, and a change to either up-down raises
''' OptionUpdated.
''' </summary>
Public Class BasicRule_Option_NumberOutOfNumber
    Implements RuleOptionInterface

    Public Event OptionUpdated As RuleOptionInterface.OptionUpdatedEventHandler Implements RuleOptionInterface.OptionUpdated

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function GetOptionInfo() As String Implements RuleOptionInterface.GetOptionInfo
        Dim sb As New System.Text.StringBuilder

        sb.Append("NumberOutOfNumber:")
        ' With values 3 and 5 the result is "NumberOutOfNumber:3:5:". The trailing colon yields an
        ' empty fourth part when split.
        sb.Append(CyclesUpDown.Value)
        sb.Append(":")
        sb.Append(LastCyclesUpDown.Value)
        sb.Append(":")

        Return sb.ToString
    End Function

    Private Sub CyclesUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CyclesUpDown.ValueChanged, LastCyclesUpDown.ValueChanged
        RaiseEvent OptionUpdated(Me)
    End Sub

    Public Function SetOptionInfo(ByVal str As String) As Boolean Implements RuleOptionInterface.SetOptionInfo
        ' "NumberOutOfNumber:3:5:" splits into four parts. Fewer than three returns False and
        ' leaves both values unchanged. The prefix at index 0 is not checked.
        Dim paras = str.Split(":")

        If paras.Length < 3 Then
            Return False
        Else
            ' Assigning Value raises ValueChanged and so OptionUpdated. CInt throws on text that
            ' is not numeric.
            CyclesUpDown.Value = CInt(paras(1).Trim)
            LastCyclesUpDown.Value = CInt(paras(2).Trim)

        End If

        Return True
    End Function

    Public Sub ReBalance() Implements RuleOptionInterface.ReBalance

    End Sub
End Class
