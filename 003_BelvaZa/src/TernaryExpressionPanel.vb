Public Class TernaryExpressionPanel

#Region " Member Variables "

    Private szOriginal As System.Drawing.Size                   ' Stores original size of control based on params entered in Designer
    Private iXOffsetOriginal As Integer                         ' Stores original offset between left child and right child - should remain constant
    Private ptElement1Original As System.Drawing.Point          ' Stores original location of left child
    Private ptElement2Original As System.Drawing.Point          ' Stores original location of center child
    Private ptElement3Original As System.Drawing.Point          ' Stores original location of right child
    Private iOriginalVisualWidth As Integer                     ' Stores original visual offset between nodes and may change due to text sizing
    Private iOriginalElement3RightMargin As Integer             ' Stores original distance from right child to parent - should remain constant
    Private bInitialized As Boolean = False                     ' Stores value of initialize state
    Private expMyTernary As New TernaryExpression               ' Stores ternary view object
    Private bIsPrimary As Boolean = False                       ' Indicates state of ternary element
    Private bElement2IsExpression As Boolean = False            ' Indicates state of ternary element
    Private bElement3IsExpression As Boolean = False            ' Indicates state of ternary element

#End Region
#Region " Events "

    Public Event ElementTypeChanged(ByVal sender As Object, ByVal e As TernaryElement)      ' Indicates element population type change
    Public Event TreeDeleted(ByVal sender As Object, ByVal e As TernaryElement)             ' Indicates delete branch command issued by user

#End Region
#Region " Constant Declarations "

    'HalfMargin = Size margin / 2
    Private Const HalfMargin As Integer = 5

#End Region
#Region " Properties "

    ''' <summary>
    ''' Assigning a new expression changes neither the IsExpression flags nor the layout.
    ''' </summary>
    Public Property TernaryExpression () As TernaryExpression
        Get
            Return expMyTernary
        End Get
        Set(ByVal Value As TernaryExpression)
            expMyTernary = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by the Delete Tree handler.
    ''' </summary>
    Public Property IsPrimary () As Boolean
        Get
            Return bIsPrimary
        End Get
        Set(ByVal Value As Boolean)
            bIsPrimary = Value
        End Set
    End Property
     Public Property Element2IsExpression () As Boolean
        Get
            Return bElement2IsExpression
        End Get
        Set(ByVal Value As Boolean)
            ' Returning when the value is unchanged keeps the existing content and raises no
            ' event.
            If Value = bElement2IsExpression Then Return
            bElement2IsExpression = Value
            ' Layout comes first. Changing Width raises Resize, which redraws the flow lines for
            ' the new positions.
            ResizeToSuit()
            If Value = True Then
                expMyTernary.Element2.Content = New TernaryExpression
            Else
                expMyTernary.Element2.Content = "LITERAL::TRUE"
            End If
            ' Raised after the content is replaced, so handlers see the new nested rule or
            ' literal.
            RaiseEvent ElementTypeChanged ( Me, expMyTernary.Element2 )
        End Set
    End Property

     Public Property Element3IsExpression() As Boolean
        Get
            Return bElement3IsExpression
        End Get
        Set(ByVal Value As Boolean)
            ' Returning when the value is unchanged keeps the existing content and raises no
            ' event.
            If Value = bElement3IsExpression Then Return
            bElement3IsExpression = Value
            ResizeToSuit()
            If Value = True Then
                expMyTernary.Element3.Content = New TernaryExpression
            Else
                expMyTernary.Element3.Content = "LITERAL::TRUE"
            End If
            ' Raised after the content is replaced, so handlers see the new nested rule or
            ' literal.
            RaiseEvent ElementTypeChanged( Me, expMyTernary.Element3 )
        End Set
    End Property

    ''' <summary>
    ''' Top centre of the box, where the incoming line meets it. For the designer layout this is
    ''' (53, 91). Odd widths round to even because of the Double-to-Integer conversion.
    ''' </summary>
    Public ReadOnly Property Element2LinkPoint () As Point
        Get
            Element2LinkPoint = New Point(CType((pnlElement2.Left + (pnlElement2.Width / 2)), Integer), pnlElement2.Top)
        End Get
    End Property

    Public ReadOnly Property Element3LinkPoint() As Point
        Get
            Element3LinkPoint = New Point(CType((pnlElement3.Left + (pnlElement3.Width / 2)), Integer), pnlElement3.Top)
        End Get
    End Property

    Public ReadOnly Property Element1LinkPoint() As Point
        Get
            Element1LinkPoint = New Point(CType((pnlElement1.Left + (pnlElement1.Width / 2)), Integer), pnlElement1.Top)
        End Get
    End Property

#End Region
#Region " Form Event Handlers "

    ''' <summary>
    ''' Order matters: the panel positions are captured last, so the Resize event and ResizeToSuit
    ''' both do nothing until the designer layout has been recorded.
    ''' </summary>
    Private Sub TernaryExpressionPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPanelToExpression1 ( pnlElement1 )               ' Make this panel imitate Expression1 style
        DrawFlowLines()                                     ' Draw the flow lines between expression panels
        CalculateBasicPositions ()                          ' Calculates basic panel locations for size change reference
    End Sub

    Private Sub PanelSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If bInitialized Then DrawFlowLines()                ' Draws the flow lines between expression panels
    End Sub

#End Region
#Region " Private Functions "

    Private Sub CalculateBasicPositions()
        ' Save size and location information for life of panel
        szOriginal = Me.Size                                                            ' Original size from designer
        ' Division here gives a Double; the assignment rounds it back to an Integer.
        iXOffsetOriginal = pnlElement1.Left + (pnlElement1.Width / 2) - ( pnlElement2.Left + (pnlElement2.Width / 2) )  ' Save the original offset between elements 1 and 2
        ptElement1Original = pnlElement1.Location
        ptElement2Original = pnlElement2.Location
        ptElement3Original = pnlElement3.Location
        ' With the designer layout this is 357 - 3 = 354.
        iOriginalVisualWidth = pnlElement3.Right - pnlElement2.Left                     ' Save the original visual width of pnlElement3 relative to pnlElement2
        iOriginalElement3RightMargin = Me.Width - pnlElement3.Right                     ' Save original element3 right margin relative to parent

        ' Flag panel as intialized (all size and location information is ready)
        bInitialized = True
    End Sub

    ''' <summary>
    ''' Draws a diamond in the panel colour, with corners in the control colour. A 100 x 70 panel
    ''' gives points (50,0), (100,35), (50,70) and (0,35).
    ''' </summary>
    Private Sub SetPanelToExpression1(ByVal pnl As Panel)
        ' Creates a bitmap in the shape of an Expression1 Panel
        Dim bmpExpression1 As New Bitmap(pnl.ClientSize.Width, pnl.ClientSize.Height)
        Dim graph As Graphics = Graphics.FromImage(bmpExpression1)
        graph.Clear(Me.BackColor)
        Dim pt(3) As Point
        pt(0) = New Point(bmpExpression1.Width / 2, 0)
        pt(1) = New Point(bmpExpression1.Width, bmpExpression1.Height / 2)
        pt(2) = New Point(bmpExpression1.Width / 2, bmpExpression1.Height)
        pt(3) = New Point(0, bmpExpression1.Height / 2)
        Dim gp As New Drawing2D.GraphicsPath
        gp.AddPolygon(pt)
        Using brFill As New SolidBrush(pnl.BackColor)
            graph.FillPath(brFill, gp)
        End Using
        gp.Dispose()
        graph.Dispose()
        pnl.BackgroundImage = bmpExpression1
    End Sub

    Private Sub DrawFlowLines()
        ' Draws flow lines between the expression panels
        Dim bmpBackground As Bitmap

        ' A Bitmap cannot be created with a zero width or height, so a collapsed panel skips
        ' drawing.
        If Me.ClientSize.Width = 0 Then Return

        If Me.ClientSize.Height = 0 Then Return

        bmpBackground = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
        Dim graph As Graphics = Graphics.FromImage(bmpBackground)
        graph.Clear(Me.BackColor)

        ' Draw links
        ' -----------
        ' Draw in the flowlines locations
        Dim iFlowLineHeight As Integer = pnlElement1.Top + (pnlElement1.Height / 2)
        Dim iFlowLineCenterPlace As Integer = pnlElement2.Left + (pnlElement2.Width / 2)
        Dim iFlowLineRightPlace As Integer = pnlElement3.Left + (pnlElement3.Width / 2)
        ' Lines stop HalfMargin pixels above the outcome boxes. With the designer layout they run
        ' across at y 38 and drop to y 86.
        Dim iFlowLineBendHeight As Integer = pnlElement2.Top - HalfMargin
        Dim ptCenterBend As New Point(iFlowLineCenterPlace, iFlowLineHeight)
        Dim ptRightBend As New Point(iFlowLineRightPlace, iFlowLineHeight)

        ' Insert lines
        graph.DrawLine(System.Drawing.Pens.Black, New Point(pnlElement1.Left - HalfMargin, iFlowLineHeight), ptCenterBend)
        graph.DrawLine(System.Drawing.Pens.Black, ptCenterBend, New Point(iFlowLineCenterPlace, iFlowLineBendHeight))
        graph.DrawLine(System.Drawing.Pens.Black, New Point(pnlElement1.Right + HalfMargin, iFlowLineHeight), ptRightBend)
        graph.DrawLine(System.Drawing.Pens.Black, ptRightBend, New Point(iFlowLineRightPlace, iFlowLineBendHeight))

        graph.Dispose()

        ' Assign bitmap to panel background
        Dim bmpOld As Image = Me.BackgroundImage
        Me.BackgroundImage = bmpBackground
        If bmpOld IsNot Nothing Then bmpOld.Dispose()
    End Sub

    ''' <summary>
    ''' Widens the panel by the original span of elements 2 and 3, or by half of it when only one of
    ''' them is a nested rule. With the designer layout (span 354, width 360, right margin 3), both
    ''' nested gives width 714, element 1 at 307 and element 3 at 611. Only element 2 nested gives
    ''' width 537, element 1 at 260 and element 3 at 434.
    ''' </summary>
    Private Sub ResizeToSuit()
        ' This routine resizes the panel and its components according to the
        ' lines drawn.  If element2 is more than each collapsed in height, the
        ' element1 and element3 move out left and right respectively to allow room.

        If Not bInitialized Then Return

        Dim bothExpressions As Boolean
        Dim neitherExpression As Boolean

        ' Categorize current element state
        bothExpressions = bElement2IsExpression And bElement3IsExpression
        neitherExpression = Not bElement2IsExpression And Not bElement3IsExpression

        ' Do the correct resizing for state
        If bothExpressions Then
            ' Calculate amount extra required to surround elements 2 and 3
            Dim iTotalOffset As Integer = szOriginal.Width + iOriginalVisualWidth

            ' Calculate the shift of element1 and element3 to create padding for lines
            pnlElement1.Left = (ptElement1Original.X + (iOriginalVisualWidth / 2))
            pnlElement3.Left = iTotalOffset - pnlElement3.Width - iOriginalElement3RightMargin

            ' Resize entire panel
            Me.Width = iTotalOffset

        ElseIf neitherExpression Then
            ' Return elements 1 and 3 to original locations
            pnlElement1.Location = ptElement1Original
            ' Only this state restores the height as well; the other states change only the width.
            pnlElement3.Left = ptElement3Original.X

            ' Resize entire panel
            Me.Size = szOriginal

        ElseIf bElement2IsExpression Then
            ' Calculate amount extra required to surround elements 2 and 3
            Dim iTotalOffset As Integer = szOriginal.Width + (iOriginalVisualWidth / 2)

            ' Calculate the shift of element1 and element3 to create padding for lines
            pnlElement1.Left = ptElement1Original.X * 2
            pnlElement3.Left = iTotalOffset - pnlElement3.Width - iOriginalElement3RightMargin

            ' Resize entire panel
            Me.Width = iTotalOffset

        ElseIf bElement3IsExpression Then
            ' Calculate amount extra required to surround elements 2 and 3
            Dim iTotalOffset As Integer = szOriginal.Width + (iOriginalVisualWidth / 2)

            ' Calculate the shift of element1 and element3 to create padding for lines
            pnlElement1.Location = ptElement1Original
            pnlElement3.Left = iTotalOffset - pnlElement3.Width - iOriginalElement3RightMargin

            ' Resize entire panel
            Me.Width = iTotalOffset
        End If
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on Cancel, so cancelling and a blank entry both keep the
    ''' current text. Text cannot be cleared to empty here.
    ''' </summary>
    Private Function GetElementText(ByVal sTextIn As String ) As String
        ' Run the input box to update/enter element text
        Dim sValue As String = InputBox( "Enter Element Text", "Ternary Element Entry", sTextIn)

        ' All responses, except empty string return text is value
        If sValue = "" Then Return sTextIn Else Return sValue
    End Function

#End Region
#Region " Menu Handlers "

    Private Sub mnuSet1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSet1.Click
        expMyTernary.Element1.Content = GetElementText ( expMyTernary.Element1.Content )
    End Sub

    Private Sub mnuSetElement2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetElement2.Click
        If bElement2IsExpression Then Return
        expMyTernary.Element2.Content = GetElementText ( expMyTernary.Element2.Content )
    End Sub

    Private Sub mnuSetElement3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetElement3.Click
        If bElement3IsExpression Then Return
        expMyTernary.Element3.Content = GetElementText ( expMyTernary.Element3.Content )
    End Sub

    Private Sub mnu2Expression_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu2Expression.Click
        ' Toggles through the property so the layout, content and event all update.
        Element2IsExpression = Not bElement2IsExpression
    End Sub

    Private Sub mnu3Expression_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu3Expression.Click
        Element3IsExpression = Not bElement3IsExpression
    End Sub

    Private Sub mnuDeleteTree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteTree.Click
        ' The primary branch cannot be deleted. Other branches raise TreeDeleted with the
        ' condition element, and the handler decides what to remove.
        If Not IsPrimary Then
            RaiseEvent TreeDeleted ( Me, expMyTernary.Element1 )
        Else
            MsgBox ( "Cannot delete primary branch.", MsgBoxStyle.Information, "Invalid Selection")
        End If
    End Sub

#End Region

End Class
