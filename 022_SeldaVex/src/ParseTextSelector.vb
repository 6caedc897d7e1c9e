' Provides a dialog for editing text that holds %%...%% tag references: typing restarts Timer1,
' and when typing pauses the tick recolours each reference in InputText and shows the parsed
' result in Label1. A search box fills ListView1 with matching tags from TagHandler, and
' double-clicking a row inserts that tag into the text, which starts the same timer cycle. The
' form opens at the SMALL width and is widened to FULL by the find command or Ctrl+F.
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports AlveZa.Components.Tags

Public Class ParseTextSelector
    Private SMALL = 764
    Private FULL = 1072
    Private r As Regex
    ''' <summary>
    ''' Requires at least one "::" between the %% delimiters, so "%%A::B%%" and "%%A::B::C%%" match
    ''' while "%%AB%%" does not; colons and percent signs cannot appear inside a segment.
    ''' </summary>
    Const regexPattern As String = "(%%(?!::)([^:%]*?(::){1}[^:%]*?)+(?!::)%%)"

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Both overloads reset the width to SMALL and centre the form before showing it modally; this
    ''' one shows it without an owner, and rdo is not read.
    ''' </summary>
    Public Overloads Function DisplayDialog(rdo As ReadDisplayObject) As DialogResult
        Width = SMALL
        StartPosition = FormStartPosition.CenterParent
        CenterToParent()
        Return MyBase.ShowDialog()
    End Function

    Public Overloads Function DisplayDialog(ParentForm As IWin32Window) As DialogResult
        Width = SMALL
        StartPosition = FormStartPosition.CenterParent
        CenterToParent()
        Return MyBase.ShowDialog(ParentForm)
    End Function


    ''' <summary>
    ''' Stopping and then starting the timer restarts its interval on each keystroke, so
    ''' highlighting and parsing run once after typing pauses rather than on every change.
    ''' </summary>
    Private Sub InputText_TextChanged(sender As Object, e As EventArgs) Handles InputText.TextChanged
        Timer1.Stop()
        Timer1.Start()
    End Sub

    Private Sub SelectTags()


        If InputText.Text.Length < 1 Then Return

        Dim expression = InputText.Text
        Dim selectStart = InputText.SelectionStart
        Dim selectLen = InputText.SelectionLength

        ' Match throws once a single match attempt exceeds 300 ms; Timer1_Tick swallows that
        ' exception, but the call from Load does not catch it.
        Dim timeoutRegex = New Regex(regexPattern, RegexOptions.Compiled, TimeSpan.FromMilliseconds(300))
        Dim match = timeoutRegex.Match(expression)
        Dim lastOp = DateTime.Now
        Dim maxAllowedProcessingTime = TimeSpan.FromMilliseconds(300)

        ' Message 11 is sent with wParam 0 here and with wParam 1 after the loop, so the two calls
        ' bracket all the recolouring.
        SendMessage(InputText.Handle, 11, IntPtr.Zero, IntPtr.Zero)

        ' Colouring the whole text black on white first clears highlights from references that
        ' were edited away.
        InputText.Select(0, InputText.TextLength)

        InputText.SelectionColor = Color.Black
        InputText.SelectionBackColor = Color.White

        While match.Success

            'if it takes too long to process, the text is too big, so stop selecting
            If DateTime.Now - lastOp > maxAllowedProcessingTime Then
                Exit While
            End If
            'DDO tag selection
            InputText.Select(match.Index, match.Length)

            InputText.SelectionColor = Color.FloralWhite
            InputText.SelectionBackColor = Color.FromArgb(180, 16, 172, 132)
            match = match.NextMatch()
        End While

        ' Restores the caret and selection the user had, since the loop moved the selection to
        ' each match.
        InputText.Select(selectStart, selectLen)


        SendMessage(InputText.Handle, 11, New IntPtr(1), IntPtr.Zero)
        InputText.Invalidate()


    End Sub

    ''' <summary>
    ''' Colours the given range, then returns the caret to its old start with zero length and sets
    ''' black on white there, so new typing is not coloured; any earlier selection length is
    ''' dropped.
    ''' </summary>
    Sub HighlightText(ByVal myRtb As RichTextBox, ByVal word As String, ByVal index As Integer, ByVal color As Color)
        'Function to highlight text in the richtextbox for search.
        Dim s_start As Integer = myRtb.SelectionStart

        myRtb.Select(index, word.Length)
        myRtb.SelectionColor = Color.FloralWhite
        myRtb.SelectionBackColor = color
        myRtb.SelectionStart = s_start
        myRtb.SelectionLength = 0
        myRtb.SelectionColor = Color.Black
        myRtb.SelectionBackColor = Color.White

    End Sub

    Private Sub ParseTextSelector_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SelectTags()
        InputText.Focus()
        UpdateOutputTextDisplay()
    End Sub

    Private Sub OpenExpressionDesignerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenExpressionDesignerToolStripMenuItem.Click
        OpenExpressionDesigner()
    End Sub

    Private Sub FindATagToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FindATagToolStripMenuItem.Click
        OpenFindTagBrowse()
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ClearListView()
        ' An empty term is contained in every string, so all tags are listed with column 0 marked.
        Dim term = TextBox1.Text.ToLower

        For Each tg As TagGroup In TagHandler.GetInstance.Taglist.TagGroups
            For Each t As Tag In tg.Tags.Values
                ' Checks run in order and the first hit wins, so each tag is added at most once: 0
                ' marks name or alias, 1 the group, 2 the value; a tag whose fields throw during
                ' comparison is skipped.
                Try
                    If t.Name.ToLower.Contains(term) OrElse t.Alias.ToLower.Contains(term) Then
                        AddToTagView(t, 0)
                    ElseIf t.GroupName.ToLower.Contains(term) Then
                        AddToTagView(t, 1)
                    ElseIf t.Value.ToString.ToLower.Contains(term) Then
                        AddToTagView(t, 2)
                    End If
                Catch ex As Exception

                End Try
            Next
        Next
    End Sub
    Protected Sub ClearListView()
        If ListView1.InvokeRequired Then
            ListView1.BeginInvoke(Sub() ListView1.Items.Clear) 'Sub to Update/set UI control.
        Else
            ListView1.Items.Clear() 'Set UI control
        End If
    End Sub

    Private Sub AddToTagView(t As Tag, matchIdx As Integer)

        ' The first column shows the alias unless it is empty or "N/A", in which case the name is
        ' used.
        Dim itm As New ListViewItem({IIf(Not String.IsNullOrEmpty(t.Alias) AndAlso t.Alias <> "N/A", t.Alias, t.Name), t.GroupName, t.Value})

        ' Needed so the colours set below apply to the single matched column rather than the whole
        ' row.
        itm.UseItemStyleForSubItems = False


        itm.SubItems(matchIdx).BackColor = Color.FromArgb(39, 174, 96)
        itm.SubItems(matchIdx).ForeColor = Color.White

        ' Stores the Tag object so the double-click and raw-insert handlers can recover it.
        itm.Tag = t

        ListView1.Items.Add(itm)

    End Sub

    Private Sub ListView1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDoubleClick


        If ListView1.SelectedItems.Count <> 0 Then
            Dim selectedTag = DirectCast(ListView1.SelectedItems(0).Tag, Tag)
            ' Inserts at the caret; setting Text raises TextChanged, which restarts the timer and
            ' highlights the new reference.
            InputText.Text = InputText.Text.Insert(InputText.SelectionStart, $"%%{selectedTag.FullName}%%")
        End If
    End Sub

    Private Sub RawInsertToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RawInsertToolStripMenuItem.Click

        If ListView1.SelectedItems.Count <> 0 Then
            Dim selectedTag = DirectCast(ListView1.SelectedItems(0).Tag, Tag)
            ' Inserts the name without %% delimiters, so the pattern will not highlight it.
            InputText.Text = InputText.Text.Insert(InputText.SelectionStart, selectedTag.FullName)
        End If
    End Sub

    Private Sub ParseTextSelector_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.Control AndAlso e.KeyCode = Keys.F Then
            OpenFindTagBrowse()
        End If
        If e.Control AndAlso e.KeyCode = Keys.E Then
            OpenExpressionDesigner()
        End If

    End Sub

    ''' <summary>
    ''' Ends with the form at the FULL width whatever its width was before.
    ''' </summary>
    Private Sub OpenFindTagBrowse()

        Me.Width = IIf(Me.Width = FULL, SMALL, FULL)
        Me.Width = FULL
    End Sub

    Public Sub OpenExpressionDesigner()
        Dim expDesigner = New MibeNix.ExpressionDesigner(InputText.Text, Function(inputExpression As String) RegularExpression.Parse(inputExpression, Nothing))
        expDesigner.Show()
    End Sub

    ''' <summary>
    ''' Stops the timer after one run, so it fires once per pause; any exception from highlighting
    ''' or parsing is discarded.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            SelectTags()
            UpdateOutputTextDisplay()
        Catch
        End Try
        Timer1.Stop()
    End Sub

    Private Sub UpdateOutputTextDisplay()

        ' Invoke runs the update on the UI thread and waits for it to finish.
        If Label1.InvokeRequired Then
            Label1.Invoke(Sub() UpdateOutputTextDisplay()) 'Sub to Update/set UI control.
        Else

            Dim parseVal = ""

            Try
                parseVal = RegularExpression.ParseDisplayText(InputText.Text)
            Catch ex As Exception
                ' A parse failure is shown in the label with its message instead of propagating.
                parseVal = $"Parse Failure EX:{ex.Message}"
            End Try


            Label1.Text = $"Output Text: {parseVal}"
        End If
    End Sub

End Class
