' Drives a TernaryExpressionPanel hosted on a shown form and invokes its menu handlers by
' reflection. TernaryExpression.ToString shows how outcomes become nested IIF rules. The first
' test also records the ElementTypeChanged events and tracks the panel's width as a rule nests and
' un-nests. The second test sets text on a nested third element.
Imports BelvaZa
Imports Xunit

''' <summary>The ternary expression editor: nested if/then/else rules and their text.</summary>
Public Class TernaryTests

    <Fact>
    Public Sub ConvertingAnOutcomeToARule_NestsItInTheText_AndWidensThePanel()
        Dim changed As New List(Of TernaryElement)
        Using frm As New Form With {.ClientSize = New Size(800, 300)}
            Dim pnl As New TernaryExpressionPanel
            AddHandler pnl.ElementTypeChanged, Sub(sender, el) changed.Add(el)
            frm.Controls.Add(pnl)
            frm.Show()
            Dim iWidth As Integer = pnl.Width

            ' The first click turns element 2, the true outcome, into a nested rule with default
            ' literals.
            Invoke(pnl, "mnu2Expression_Click", pnl, EventArgs.Empty)
            Assert.Equal("IIF(LITERAL::1=LITERAL::1,IIF(LITERAL::1=LITERAL::1,LITERAL::TRUE,LITERAL::FALSE),LITERAL::FALSE)", pnl.TernaryExpression.ToString())
            Assert.Equal({pnl.TernaryExpression.Element2}, changed)
            Assert.True(pnl.Width > iWidth)
            ' After widening, the third element's panel ends 3 pixels inside the panel's right
            ' edge.
            Assert.Equal(pnl.Width - 3, Find(Of Panel)(pnl, "pnlElement3").Right)

            ' A second click on the same menu turns the nested rule back into a literal, which
            ' restores the text and the original width.
            Invoke(pnl, "mnu2Expression_Click", pnl, EventArgs.Empty)
            Assert.Equal("IIF(LITERAL::1=LITERAL::1,LITERAL::TRUE,LITERAL::FALSE)", pnl.TernaryExpression.ToString())
            Assert.Equal(iWidth, pnl.Width)
            ' Element 1 is the condition, and it rejects a TernaryExpression as its content with
            ' an ArgumentException.
            Assert.Throws(Of ArgumentException)(Sub() pnl.TernaryExpression.Element1.Content = New TernaryExpression)
        End Using
    End Sub

    <Fact>
    Public Sub SettingTextOnANestedRule_KeepsTheRule()
        Using frm As New Form With {.ClientSize = New Size(800, 300)}
            Dim pnl As New TernaryExpressionPanel
            frm.Controls.Add(pnl)
            frm.Show()
            Invoke(pnl, "mnu3Expression_Click", pnl, EventArgs.Empty)
            ' Setting the text of element 3 after nesting it leaves the nested rule in place.
            Invoke(pnl, "mnuSetElement3_Click", pnl, EventArgs.Empty)
            Assert.Equal("IIF(LITERAL::1=LITERAL::1,LITERAL::TRUE,IIF(LITERAL::1=LITERAL::1,LITERAL::TRUE,LITERAL::FALSE))", pnl.TernaryExpression.ToString())
        End Using
    End Sub
End Class
