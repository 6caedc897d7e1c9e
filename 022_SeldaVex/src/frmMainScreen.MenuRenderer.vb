' Paints the main form's menu strip in its own colours by reading ForeColor and BackColor from
' getInstance.MainMenuStrip on every paint, so changing those properties recolours the menus. A
' selected item swaps the two colours: its background takes ForeColor while the arrow and check
' mark take BackColor. The border pass is left empty, and the empty colour table keeps the
' ProfessionalColorTable defaults.
Imports JumpListHelpers
Imports Microsoft.SqlServer.Server
Imports MeldeNor
Imports TorveTro
Imports System.Drawing.Drawing2D
Imports AlveZa

Partial Public Class frmMainScreen
    Inherits JumpListMainFormBase

#Region "Private Methods"

#End Region
    Partial Private Class MyToolStripRenderer
        Inherits ToolStripProfessionalRenderer
        ''' <summary>
        ''' The whole item area is filled from its own origin: ForeColor while the item is selected,
        ''' BackColor otherwise.
        ''' </summary>
        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
            Dim spaceToDraw As New System.Drawing.Rectangle(System.Drawing.Point.Empty, e.Item.Size)
            Dim drawColor As System.Drawing.Color = CType(IIf(e.Item.Selected, getInstance.MainMenuStrip.ForeColor, getInstance.MainMenuStrip.BackColor), System.Drawing.Color)
            Using br As New SolidBrush(drawColor)
                e.Graphics.FillRectangle(br, spaceToDraw)
            End Using
        End Sub

        ''' <summary>
        ''' Only the affected bounds are repainted, always in BackColor, whatever the selection
        ''' state.
        ''' </summary>
        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
            Dim spaceToDraw As System.Drawing.Rectangle = e.AffectedBounds
            Dim drawColor = getInstance.MainMenuStrip.BackColor
            Using br As New SolidBrush(drawColor)
                e.Graphics.FillRectangle(br, spaceToDraw)
            End Using
        End Sub

        ''' <summary>
        ''' The arrow gets the opposite colour to the button background, so it stays visible against
        ''' the highlight; the base class then draws the arrow shape in that colour.
        ''' </summary>
        Protected Overrides Sub OnRenderArrow(ByVal e As ToolStripArrowRenderEventArgs)
            Dim arrowColor As System.Drawing.Color = CType(IIf(e.Item.Selected, getInstance.MainMenuStrip.BackColor, getInstance.MainMenuStrip.ForeColor), System.Drawing.Color)

            e.ArrowColor = arrowColor
            MyBase.OnRenderArrow(e)
        End Sub

        ''' <summary>
        ''' Left empty so no border is drawn around the strip or its drop-downs.
        ''' </summary>
        Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        End Sub

        ''' <summary>
        ''' The box fill and tick use swapped colours. For a 16x16 box at (0,0), the tick runs
        ''' through (3,8), (8,13) and (13,3), inset 3 pixels from the edges.
        ''' </summary>
        Protected Overrides Sub OnRenderItemCheck(ByVal e As ToolStripItemImageRenderEventArgs)
            Dim spaceToDraw As System.Drawing.Rectangle = e.ImageRectangle

            Dim drawColor As System.Drawing.Color = CType(IIf(e.Item.Selected, getInstance.MainMenuStrip.BackColor, getInstance.MainMenuStrip.ForeColor), System.Drawing.Color)

            Dim foreColor As System.Drawing.Color = CType(IIf(e.Item.Selected, getInstance.MainMenuStrip.ForeColor, getInstance.MainMenuStrip.BackColor), System.Drawing.Color)


            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

            Using br As New SolidBrush(drawColor)
                e.Graphics.FillRectangle(br, spaceToDraw)
            End Using
            Using pen As New System.Drawing.Pen(foreColor, 3)
                e.Graphics.DrawLines(pen, New Point() {New Point(spaceToDraw.Left + 3, CType(spaceToDraw.Top + spaceToDraw.Height / 2, Integer)), New Point(CType(spaceToDraw.Left + spaceToDraw.Width / 2, Integer), spaceToDraw.Bottom - 3), New Point(spaceToDraw.Right - 3, spaceToDraw.Top + 3)})
            End Using
        End Sub

        ''' <summary>
        ''' For a checked menu item, the image rectangle is filled with the same colour as the check
        ''' box before the image is drawn over it; all other items use the base drawing.
        ''' </summary>
        Protected Overrides Sub OnRenderItemImage(ByVal e As ToolStripItemImageRenderEventArgs)
            If TypeOf e.Item Is ToolStripMenuItem Then
                If CType(e.Item, ToolStripMenuItem).Checked Then
                    Dim spaceToDraw As System.Drawing.Rectangle = e.ImageRectangle

                    Dim drawColor As System.Drawing.Color = CType(IIf(e.Item.Selected, getInstance.MainMenuStrip.BackColor, getInstance.MainMenuStrip.ForeColor), System.Drawing.Color)

                    Dim foreColor As System.Drawing.Color = CType(IIf(e.Item.Selected, getInstance.MainMenuStrip.ForeColor, getInstance.MainMenuStrip.BackColor), System.Drawing.Color)

                    Using br As New SolidBrush(drawColor)
                        e.Graphics.FillRectangle(br, spaceToDraw)
                    End Using

                    e.Graphics.DrawImage(e.Image, e.ImageRectangle)

                Else
                    MyBase.OnRenderItemImage(e)
                End If
            Else
                MyBase.OnRenderItemImage(e)
            End If

        End Sub

    End Class

    Private Class ColorTable
        Inherits ProfessionalColorTable

    End Class


End Class
