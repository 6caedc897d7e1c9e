' Applies CSS-like style rules to display objects. StyleManager parses Style.css from the active
' file path with ExCSS and stores one Style per comma-separated selector name, each mapping
' property names to their value text. GetStyle looks a rule up, and GetChildStyle overlays a
' "name#child" rule on its parent's properties. Style.Apply then walks a mapping on the UI thread
' and sets colors, borders, fonts, position, size, visibility and z-order on the control.
' ReadStyleSheet must run before any lookup can return a style.
Imports System.Runtime.CompilerServices

Namespace Styling
Public Class Style

    Public Name As String

    ''' <summary>
    ''' Maps each property name to its raw value text, such as "font-size" to "12". Apply parses
    ''' each value according to its key.
    ''' </summary>
    Public Mapping As New Dictionary(Of String, String)

    Public Sub New(name As String)
        Me.Name = name
    End Sub

    ''' <summary>
    ''' When called from another thread, the method re-enters itself through Invoke, so the body
    ''' runs on the thread that owns ctrl.
    ''' </summary>
    Public Sub Apply(ctrl As DisplayObject)
        If ctrl.InvokeRequired Then
            ctrl.Invoke(New MethodInvoker(Sub() Apply(ctrl)))
            Return
        End If


        ' Each key is tried separately. A parse or cast failure on one key is written to the
        ' console and the remaining keys still apply, and keys not listed below are ignored.
        For Each k In Mapping.Keys
            Try
                Dim value = Mapping.Item(k)
                Select Case k
                    Case "background-color"
                        ' Without a parent DisplayObject the background is left unchanged.
                        ' "inherit" copies the parent's BackColor; any other value is read by
                        ' ColorTranslator.FromHtml, such as "#FF0000" or a color name.
                        If ctrl.ParentDisplayObject Is Nothing Then

                        ElseIf value = "inherit" Then
                            ctrl.BackgroundColor = ctrl.Parent.BackColor
                            ctrl.BackColor = ctrl.Parent.BackColor
                        Else
                            ctrl.BackgroundColor = Drawing.ColorTranslator.FromHtml(value)
                            ctrl.BackColor = ctrl.BackgroundColor
                        End If
                    Case "border"
                        ' The number is cast to the BorderStyle enumeration, so "1" gives
                        ' FixedSingle.
                        ctrl.BorderStyle = CType(Integer.Parse(value), Windows.Forms.BorderStyle)
                        ctrl.DisplayBorderStyle = ctrl.BorderStyle
                    Case "bottom"
                        If Not ctrl.ParentDisplayObject Is Nothing Then
                            Dim parent = ctrl.ParentDisplayObject
                            ' Sets the bottom edge relative to the parent's height: height 300,
                            ' control height 50 and bottom 40 give Y 210.
                            ctrl.Location = New Drawing.Point(ctrl.Location.X, parent.Height - Integer.Parse(value) - ctrl.Height)
                        End If
                    Case "box-shadow"
                        ' Only an exact BeltadorStepPanel, not a subclass, gets a shadow, and the
                        ' value text is ignored.
                        If ctrl.GetType() Is GetType(BeltadorStepPanel) Then
                            CType(CObj(ctrl), BeltadorStepPanel).Shadow = True
                        End If
                    Case "color"
                        ' Unlike background-color, color also applies without a parent
                        ' DisplayObject. With "inherit" and no WinForms Parent, the call throws
                        ' and the error is logged.
                        If value = "inherit" Then
                            ctrl.ForegroundColor = ctrl.Parent.ForeColor
                            ctrl.ForeColor = ctrl.Parent.ForeColor
                        Else
                            ctrl.ForegroundColor = Drawing.ColorTranslator.FromHtml(value)
                            ctrl.ForeColor = ctrl.ForegroundColor
                        End If
                    Case "font-family"
                        ' Each font key rebuilds TextFont while keeping the other two attributes,
                        ' and does nothing while TextFont is Nothing.
                        If Not ctrl.TextFont Is Nothing Then
                            ctrl.TextFont = New Drawing.Font(value, ctrl.TextFont.Size, ctrl.TextFont.Style)
                            ctrl.Font = ctrl.TextFont
                        End If
                    Case "font-size"
                        If Not ctrl.TextFont Is Nothing Then
                            ctrl.TextFont = New Drawing.Font(ctrl.TextFont.FontFamily, Single.Parse(value), ctrl.TextFont.Style)
                            ctrl.Font = ctrl.TextFont
                        End If
                    Case "font-style"

                        If Not ctrl.TextFont Is Nothing Then
                            ' The value is an integer of FontStyle flags, so "3" gives Bold plus
                            ' Italic.
                            ctrl.TextFont = New Drawing.Font(ctrl.TextFont.FontFamily, ctrl.TextFont.Size, CType(Integer.Parse(value), Drawing.FontStyle))
                            ctrl.Font = ctrl.TextFont
                        End If
                    Case "height"

                        ctrl.Height = Integer.Parse(value)
                    Case "left"
                        ' Like bottom and right, left and top are ignored for a control without a
                        ' parent DisplayObject.
                        If Not ctrl.ParentDisplayObject Is Nothing Then
                            ctrl.Location = New Drawing.Point(Integer.Parse(value), ctrl.Location.Y)
                        End If
                    Case "right"
                        If Not ctrl.ParentDisplayObject Is Nothing Then
                            Dim parent = ctrl.ParentDisplayObject
                            ' Sets the right edge: parent width 400, control width 100 and right 50
                            ' give X 250.
                            ctrl.Location = New Drawing.Point(parent.Width - Integer.Parse(value) - ctrl.Width, ctrl.Location.Y)
                        End If
                    Case "text-align"
                        ' Controls that are not a BeltadorLabel throw InvalidCastException, which
                        ' is caught and logged. Unrecognised values leave the alignment unchanged.
                        Dim lbl = CType(CObj(ctrl), BeltadorLabel)
                        If value = "left" Then
                            lbl.Alignment = ContentAlignment.MiddleLeft
                        ElseIf value = "center" Then
                            lbl.Alignment = ContentAlignment.MiddleCenter
                        ElseIf value = "right" Then
                            lbl.Alignment = ContentAlignment.MiddleRight
                        End If
                    Case "top"
                        If Not ctrl.ParentDisplayObject Is Nothing Then
                            ctrl.Location = New Drawing.Point(ctrl.Location.X, Integer.Parse(value))
                        End If
                    Case "visibility"
                        ' Boolean.Parse accepts only True or False; any other text is caught and
                        ' logged.
                        ctrl.Visible = Boolean.Parse(value)
                    Case "width"
                        ctrl.Width = Integer.Parse(value)
                    Case "z-index"
                        ctrl.ZOrder = Integer.Parse(value)

                End Select

            Catch ex As Exception
                Console.WriteLine("FAILURE TO COMPLETE " & k & " : " & Mapping.Item(k))
            End Try

        Next
    End Sub
End Class
Public Class StyleManager
    ''' <summary>
    ''' The path is relative to FileHandler's ACTIVE_FILE_PATH.
    ''' </summary>
    Private Shared File_Location As String = "Style.css"

    ''' <summary>
    ''' Shared across the application and keyed by selector text. Reading the sheet again overwrites
    ''' entries with the same name but never removes ones that have gone from the file.
    ''' </summary>
    Private Shared Styles As New Dictionary(Of String, Style)

    Public Shared Sub ReadStyleSheet()
        Dim p = New ExCSS.StylesheetParser()
        Dim location = IO.Path.Combine(FileHandler.getInstance.ACTIVE_FILE_PATH, File_Location)
        ' A missing sheet is created empty and nothing is loaded, so Styles keeps its current
        ' contents.
        If IO.File.Exists(location) = False Then
            IO.File.Create(location).Dispose()
            Return
        End If
        Dim sheet = p.Parse(IO.File.ReadAllText(location))
        For Each s As ExCSS.StyleRule In sheet.StyleRules
            ' Selectors are split on commas without trimming, so "a, b" stores "a" and " b" with
            ' its leading space.
            Dim names = s.SelectorText.Split(","c)
            For Each name As String In names
                ' When a selector appears in several rules, only the last rule's declarations
                ' survive, because each occurrence replaces the stored Style with a new one.
                Dim style = New Style(name)
                If Styles.ContainsKey(name) Then
                    Styles.Item(name) = style
                Else
                    Styles.Add(name, style)
                End If
                style.Mapping.Clear()
                For Each item In s.Style.Declarations
                    ' If a property name repeats within a rule, the last value wins.
                    If style.Mapping.ContainsKey(item.Name) Then
                        style.Mapping.Item(item.Name) = item.Original
                    Else
                        style.Mapping.Add(item.Name, item.Original)
                    End If
                Next
            Next

        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing for an unknown name. The result is typed Object, so callers cast it to
    ''' Style.
    ''' </summary>
    Public Shared Function GetStyle(name As String)
        If Styles.ContainsKey(name) Then
            Return Styles.Item(name)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Child rules are stored under "name#child". The child name "UnknownState", the name of
    ''' DisplayState.UnknownState, returns the parent itself. A missing parent, or a missing child
    ''' rule, returns Nothing rather than the parent.
    ''' </summary>
    Public Shared Function GetChildStyle(name As String, child As String)
        Dim parent = CType(GetStyle(name), Style)
        If Not parent Is Nothing Then
            If child = "UnknownState" Then
                Return parent
            End If
            ' The merge starts from a copy of the parent's properties, and child values win on
            ' shared keys: a parent color of red and a child color of blue give blue.
            Dim result = New Dictionary(Of String, String)(parent.Mapping)
            Dim key = name & "#" & child
            If Styles.ContainsKey(key) Then
                Dim style = Styles.Item(key)
                For Each k In style.Mapping.Keys
                    If result.ContainsKey(k) Then
                        result.Item(k) = style.Mapping(k)
                    Else
                        result.Add(k, style.Mapping(k))
                    End If
                Next
                ' The child's stored Style receives the merged mapping, so its entry keeps the
                ' parent's properties until the sheet is read again.
                style.Mapping = result
                Return style
            End If
        End If
        Return Nothing
    End Function

End Class


End Namespace
