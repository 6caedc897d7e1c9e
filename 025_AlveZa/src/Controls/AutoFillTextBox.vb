Namespace Controls
    ''' <summary>
    ''' The editors' tag box: a TextBox that offers the tags of Tag.xml (the configuration folder),
    ''' named as the tag picker names them (TAGGROUP::group::TAG::name), as the user types. Tags
    ''' holding one of SearchIndices (case ignored) come first.
    ''' </summary>
    Public Class AutoFillTextBox
        Inherits TextBox

        Public Property SearchIndices As String() = {}

        Public Sub New()
            AutoCompleteMode = AutoCompleteMode.SuggestAppend
            AutoCompleteSource = AutoCompleteSource.CustomSource
        End Sub

        ''' <summary>
        ''' The names are read again on every focus, so tags added meanwhile are offered.
        ''' </summary>
        Protected Overrides Sub OnEnter(e As EventArgs)
            Dim names = Globals.TagSources([Global].Configuration.ConfigurationDataPath).
                OrderByDescending(Function(n) SearchIndices.Count(Function(s) n.IndexOf(s, StringComparison.OrdinalIgnoreCase) >= 0)).ToArray
            AutoCompleteCustomSource.Clear()
            AutoCompleteCustomSource.AddRange(names)
            MyBase.OnEnter(e)
        End Sub
    End Class
End Namespace
