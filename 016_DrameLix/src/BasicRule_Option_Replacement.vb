''' <summary>
''' Builds one labelled text box for each placeholder found between "%%" markers in the rule text
''' and stacks the rows centred vertically. It serializes them as "Replacement:" followed by
''' tag:value: pairs, and SetOptionInfo parses those pairs back into the boxes whose Tag matches.
''' TextChanged handlers are detached while boxes are built or loaded, so only user edits raise
''' OptionUpdated.
''' </summary>
Public Class BasicRule_Option_Replacement

    Implements RuleOptionInterface

    ''' <summary>
    ''' Kept in placeholder order, and each box's Tag holds its placeholder name.
    ''' </summary>
    Dim textboxes As New List(Of TextBox)
    Public Event OptionUpdated As RuleOptionInterface.OptionUpdatedEventHandler Implements RuleOptionInterface.OptionUpdated

    Public Function GetOptionInfo() As String Implements RuleOptionInterface.GetOptionInfo
        Dim sb As New System.Text.StringBuilder

        sb.Append("Replacement:")


        For Each tb In textboxes
            ' A box tagged "x" holding "1" adds "x:1:". A colon inside a value would shift every
            ' later pair when parsed.
            sb.Append(tb.Tag & ":" & tb.Text & ":")
        Next


        Return sb.ToString
    End Function



    Public Sub New(ByVal rule As DrameLixRule)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BuildPanel(rule.Rule)
    End Sub
    Public Sub New(ByVal drRule As DataRow)
        ' This call is required by the designer.
        InitializeComponent()

        ' A missing column or a failed conversion is swallowed, which leaves the editor empty.
        Try
            BuildPanel(drRule("Rule"))
        Catch ex As Exception

        End Try

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub BuildPanel(ByVal rulestring As String)
        ' Detach from the old boxes while they are still in the list, before it is cleared.
        DisableUpdateHandlers()

        textboxes.Clear()
        Controls.Clear()

        Dim replacementArray() As String
        replacementArray = rulestring.Split(New String() {"%%"}, StringSplitOptions.None)

        ' Odd indices lie between markers: "a %%x%% b %%y%%" splits into "a ", "x", " b ", "y",
        ' "", so ri = 1 and 3 pick x and y.
        For ri = 1 To replacementArray.Length - 1 Step 2

            Dim panel As New Panel
            Dim label As New Label
            Dim tb As New TextBox

            Dim margin = 3

            label.Text = replacementArray(ri) + ":"
            tb.Tag = replacementArray(ri)

            textboxes.Add(tb)

            panel.Controls.Add(label)
            panel.Controls.Add(tb)

            panel.Width = 250
            panel.Height = tb.Height + (2 * margin)

            label.AutoSize = True

            label.Location = New Point(margin, margin)


            ' The label is auto-sized once its text is set, and the box takes the rest of the 244
            ' inner pixels.
            tb.Width = panel.Width - (2 * margin) - label.Width
            tb.Location = New Point(label.Location.X + label.Width, margin)

            Me.Controls.Add(panel)

        Next

        EnableUpdateHandlers()

    End Sub

    Private Sub EnableUpdateHandlers()
        For Each tb In textboxes
            AddHandler tb.TextChanged, AddressOf ValueChanged
        Next

    End Sub
    Private Sub DisableUpdateHandlers()
        For Each tb In textboxes
            RemoveHandler tb.TextChanged, AddressOf ValueChanged
        Next
    End Sub
    Public Function SetOptionInfo(ByVal str As String) As Boolean Implements RuleOptionInterface.SetOptionInfo
        DisableUpdateHandlers()

        Dim paras = str.Split(":")

        ' Pairs start after the prefix: "Replacement:x:1:" splits into Replacement, x, 1, "", so
        ' pi = 2 reads x and 1. Labels with no matching box are ignored.
        For pi = 2 To paras.Length - 1 Step 2
            Dim label As String = paras(pi - 1)
            Dim val As String = paras(pi)

            For Each tb In textboxes

                ' Every box with this tag gets the value, so a placeholder repeated in the rule
                ' text shows the same value in each of its boxes.
                If tb.Tag = label Then
                    tb.Text = val
                End If

            Next

        Next

        EnableUpdateHandlers()
        Return True
    End Function

    Private Sub ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent OptionUpdated(Me)
    End Sub

    Public Sub ReBalance() Implements RuleOptionInterface.ReBalance
        If Controls.Count > 0 Then
            ' Every row is taken to be as tall as the first. For example, three 26-pixel rows in a
            ' 120-pixel control give a total of 78 and a start y of 21.
            Dim totalHeight As Decimal = Controls(0).Height * Controls.Count
            'align vertical center
            Dim y As Decimal = Me.Height / 2 - (totalHeight / 2)

            For Each c As Control In Me.Controls
                c.Location = New Point(c.Location.X, y)
                y += c.Height
            Next
        End If
    End Sub
End Class
