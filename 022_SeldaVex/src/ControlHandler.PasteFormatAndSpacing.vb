' Pastes copied controls or a tag-bound label into a target display object, and applies layout and
' formatting to the current selection. Both paste methods build a one-table DataSet of control
' rows and pass it to LoadScreenFromDataSet. The control paste renames every copied control and
' remaps its parent name so copied hierarchies stay intact, and a cut also deletes the source
' controls. The Propogate methods copy one property from MasterCaptureControl to each control in
' CaptureControlList. The font and border methods walk the display panel recursively, and the
' spacing methods reposition controls along one axis after recording an undo step with
' CacheScreenData.
Imports TorveTro
Imports System.ComponentModel
Imports MibeNix
Imports System.Collections.Concurrent

Partial Public Class ControlHandler
    ''' <summary>
    ''' Copies CopyTable rows into dt and gives every control a fresh name from NextNameNumber. Each
    ''' parent column is rewritten through htParentList (old name to new name), so a copied child
    ''' follows its copied parent. A row's parent is only remapped if that parent's row came earlier
    ''' in the table, so row order decides whether a hierarchy survives; any other row ends up
    ''' directly under sender.
    ''' </summary>
    Public Sub Me_PasteDataControl(ByVal sender As DisplayObject)
        Dim ds As New DataSet
        Dim htParentList As New Dictionary(Of String, String)
        ' An empty copy buffer pastes nothing and records no undo step.
        If CopyTable.Rows.Count = 0 Then Exit Sub
        ' The paste is an undo step of its own, taken before a cut's sources are removed.
        CacheScreenData("Paste")

        'get minimum origins
        Dim MinX As Integer = Integer.MaxValue
        ' Only rows sharing the first row's parent are measured, so MinX/MinY is the top-left
        ' corner of the top-level copied group, not of nested children whose coordinates are
        ' relative to their own parent.
        Dim MinY As Integer = Integer.MaxValue
        For Each drMaster As DataRow In (From dr As DataRow In CopyTable.Rows Where dr("parent").Equals(CopyTable.Rows(0)("parent")))
            If drMaster("x") < MinX Then MinX = drMaster("x")
            If drMaster("y") < MinY Then MinY = drMaster("y")
        Next
        ' dx/dy move the group so its corner lands on the context menu point. Example: MinX 40 and
        ' point X 100 give dx -60, so a row at x 70 is moved to 130.
        Dim dx As Integer = MinX - Me.LastContextMenuPoint.X
        Dim dy As Integer = MinY - Me.LastContextMenuPoint.Y

        'get all rows from copyTable
        Dim dt As DataTable = CopyTable.Copy
        'start with the minimal row
        Dim dtSorted As DataTable = CopyTable.Copy
        ' Seeding the map with the original parent sends top-level rows to sender, and causes a
        ' row whose name equals that parent to be dropped below rather than pasted into itself.
        htParentList.Add(CopyTable.Rows(0)("parent"), sender.Name)
        ds.Tables.Clear()
        ' Loops over a list snapshot because rows are removed from dt inside the loop.
        For Each dr As DataRow In dt.Rows.Cast(Of DataRow).ToList()
            Dim strNewName = dr("controltype").ToString & "-" & Me.NextNameNumber
            ' A name already in the map is either the seeded parent or a repeated row, so that row
            ' is discarded.
            If htParentList.Keys.Contains(dr("name")) Then
                dt.Rows.Remove(dr)
            Else
                htParentList.Add(dr("name"), strNewName)

                If ePasteStyle = PasteStyle.Cut Then
                    ' A cut deletes each source control unless IsParentDisplayObject reports it as
                    ' a parent of the paste target. The row still holds the old name here, so
                    ' GetDisplayObject finds the source.
                    If Not Me.IsParentDisplayObject(sender, GetDisplayObject(dr("name"))) Then
                        Me.Me_DeleteControl(GetDisplayObject(dr("name")), False)
                    End If
                End If
                dr("name") = strNewName
                ' A parent not yet in the map was not copied, or its row comes later, so the row
                ' is attached to sender.
                If Not htParentList.Keys.Contains(dr("parent")) Then
                    htParentList.Add(dr("parent"), sender.Name)
                End If
                dr("parent") = htParentList(dr("parent"))
                ' Only rows now sitting directly in sender are moved; nested rows keep coordinates
                ' relative to their new parent.
                If dr("parent") = sender.Name Then
                    If Not bDragEnabled Then
                        ' Without drag mode every top-level control is put on the same point, one
                        ' on top of another.
                        dr("x") = LastContextMenuPoint.X
                        dr("y") = LastContextMenuPoint.Y
                    Else
                        dr("x") = dr("x") - dx
                        dr("y") = dr("y") - dy
                    End If

                End If
            End If


        Next
        ' Resetting to Copy stops a second paste of the same buffer from deleting anything again.
        ePasteStyle = PasteStyle.Copy
        ds.Tables.Add(dt)
        Me.ClearCaptureControlList()
        Me.LoadScreenFromDataSet(ds, False, True, False)
        Me.ShadowHolder = sender.DisplayPanel

    End Sub

    ''' <summary>
    ''' Builds a single BeltadorLabel row at the context menu point, bound to one tag. The tag goes
    ''' into tags with a trailing semicolon and into the base text wrapped in %% delimiters, the
    ''' form PropogateFormatString splits on. Unlike the control paste, no undo snapshot is taken
    ''' and the last LoadScreenFromDataSet argument is True.
    ''' </summary>
    Public Sub Me_PasteLabel(ByVal fulltagname As String, ByVal sender As DisplayObject)
        Dim ds As New DataSet
        Dim htParentList As New Dictionary(Of String, String)
        Dim dt As DataTable = BeltadorLabel.CreationFields()
        dt.Rows(0)("controltype") = "BeltadorLabel"
        dt.Rows(0)("name") = "BeltadorLabel-" & Me.NextNameNumber
        dt.Rows(0)("parent") = sender.Name
        dt.Rows(0)("x") = Me.LastContextMenuPoint.X
        dt.Rows(0)("y") = Me.LastContextMenuPoint.Y
        dt.Rows(0)("tags") = fulltagname & ";"
        dt.Rows(0)("basetextstring") = "%%" & fulltagname & "%%"
        ' Clears any pending cut so a later control paste does not delete its sources.
        ePasteStyle = PasteStyle.Copy
        ds.Tables.Add(dt)
        Me.ClearCaptureControlList()
        Me.LoadScreenFromDataSet(ds, False, True, True)
        Me.ShadowHolder = sender.DisplayPanel
    End Sub

    Private Sub UpdateAllControls()
        Dim options As New ParallelOptions With {
            .MaxDegreeOfParallelism = 4
        }
        ' Iterates a ToArray snapshot of ManagedControls and calls UpdateValues(Nothing) on up to
        ' four controls at a time from pool threads. ForEach returns only when every call has
        ' finished.
        Call Parallel.ForEach(Me.ManagedControls.Values.ToArray.Cast(Of DisplayObject), options, Sub(disobj) disobj.UpdateValues(Nothing))

    End Sub
    ''' <summary>
    ''' Depth-first walk that clears the border on a control and on every DisplayObject nested in
    ''' it; other control types, and anything inside them, are skipped.
    ''' </summary>
    Private Sub RemoveBorder(ByVal dis As DisplayObject)
        dis.DisplayBorderStyle = BorderStyle.None
        If dis.DisplayControls.Count > 0 Then
            For Each disobj As Control In dis.DisplayControls
                If TypeOf disobj Is DisplayObject Then

                    Dim disobjj As DisplayObject = disobj
                    RemoveBorder(disobjj)

                End If
            Next
        End If
    End Sub
    Public Sub RemoveAllBorders()
        ' Starts from each top-level DisplayObject on the display panel; RemoveBorder then reaches
        ' the nested ones.
        For Each disobj As Control In MasterForm.GetDisplayPanel().Controls
            If TypeOf disobj Is DisplayObject Then
                Dim disobjj As DisplayObject = disobj
                disobjj.DisplayBorderStyle = BorderStyle.None
                RemoveBorder(disobjj)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only the family is taken from font, and each control keeps its own size and style. Example:
    ''' a 12pt bold label given a 20pt regular font stays 12pt bold in the new family. Recurses the
    ''' same way as RemoveBorder.
    ''' </summary>
    Private Sub SetFont(ByVal dis As DisplayObject, ByVal font As Font)
        Dim newfont As New Font(font.Name, dis.TextFont.Size, dis.TextFont.Style)
        dis.TextFont = newfont
        If dis.DisplayControls.Count > 0 Then
            For Each disobj As Control In dis.DisplayControls
                If TypeOf disobj Is DisplayObject Then

                    Dim disobjj As DisplayObject = disobj
                    SetFont(disobjj, font)

                End If
            Next
        End If
    End Sub
    Public Sub SetAllFonts(ByVal font As Font)
        For Each disobj As Control In MasterForm.GetDisplayPanel().Controls
            If TypeOf disobj Is DisplayObject Then

                Dim disobjj As DisplayObject = disobj
                SetFont(disobjj, font)

            End If
        Next
    End Sub
    ''' <summary>
    ''' PropogateWidth, PropogateHeight and PropogateBorderStyle each copy one value from
    ''' MasterCaptureControl onto every control in CaptureControlList.
    ''' </summary>
    Public Sub PropogateWidth()
        For Each disobjj As DisplayObject In Me.CaptureControlList
            disobjj.Width = Me.MasterCaptureControl.Width
        Next
    End Sub
    Public Sub PropogateHeight()
        For Each disobjj As DisplayObject In Me.CaptureControlList
            disobjj.Height = Me.MasterCaptureControl.Height
        Next
    End Sub
    Public Sub PropogateBorderStyle()
        For Each disobjj As DisplayObject In Me.CaptureControlList
            disobjj.DisplayBorderStyle = MasterCaptureControl.DisplayBorderStyle
        Next
    End Sub

    ''' <summary>
    ''' TakeParentColors is copied first, so when the master takes parent colours every captured
    ''' control is switched to that as well and none receives a colour. Otherwise the plain
    ''' background is copied. For a multistate master and target, each master state's Background
    ''' goes to the target state with the same name, and states missing on either side are left
    ''' alone.
    ''' </summary>
    Public Sub PropogateBackgroundColor()
        Dim mMaster As DisplayObject = MasterCaptureControl()
        For Each mCapture As DisplayObject In Me.CaptureControlList
            If mCapture.TakeParentColors <> mMaster.TakeParentColors Then
                mCapture.TakeParentColors = mMaster.TakeParentColors
            End If
            ' Controls taking parent colours are skipped and keep their own colours.
            If mCapture.TakeParentColors Then Continue For
            mCapture.BackgroundColor = mMaster.BackgroundColor

            If TypeOf mMaster Is MultistateControlInterface Then
                If TypeOf mCapture Is MultistateControlInterface Then
                    ' An exception ends the state copy for that one control, leaving any states
                    ' already set updated, and the loop moves on to the next control.
                    Try
                        Dim im As MultistateControlInterface = mMaster
                        Dim ic As MultistateControlInterface = mCapture
                        For Each item In im.DisplayStates
                            If ic.DisplayStates.Contains(item.StateName) Then ic.DisplayStates(item.StateName).Background = item.Background
                        Next
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same steps as PropogateBackgroundColor, applied to the foreground colour and to each state's
    ''' Foreground.
    ''' </summary>
    Public Sub PropogateForegroundColor()
        Dim mMaster As DisplayObject = MasterCaptureControl()
        For Each mCapture As DisplayObject In Me.CaptureControlList
            If mCapture.TakeParentColors <> mMaster.TakeParentColors Then
                mCapture.TakeParentColors = mMaster.TakeParentColors
            End If
            ' Controls taking parent colours are skipped and keep their own colours.
            If mCapture.TakeParentColors Then Continue For
            mCapture.ForegroundColor = mMaster.ForegroundColor
            If TypeOf mMaster Is MultistateControlInterface Then
                If TypeOf mCapture Is MultistateControlInterface Then
                    Try
                        Dim im As MultistateControlInterface = mMaster
                        Dim ic As MultistateControlInterface = mCapture
                        For Each item In im.DisplayStates
                            If ic.DisplayStates.Contains(item.StateName) Then ic.DisplayStates(item.StateName).Foreground = item.Foreground
                        Next
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next
    End Sub

    Public Sub PropogateFont()
        ' A master with no font leaves every captured font unchanged.
        If Not MasterCaptureControl.TextFont Is Nothing Then
            For Each disobjj As DisplayObject In Me.CaptureControlList
                disobjj.TextFont = MasterCaptureControl.TextFont
            Next
        End If
    End Sub

    ''' <summary>
    ''' Takes the format of the first %%-delimited tag in the master label's base text and writes it
    ''' into every tag of every captured BeltadorLabel; other control types are ignored.
    ''' </summary>
    Public Sub PropogateFormatString()
        If TypeOf MasterCaptureControl() Is BeltadorLabel Then
            Dim strBaseText As String() = DirectCast(MasterCaptureControl(), BeltadorLabel).BaseText.Split(New String() {"%%"}, StringSplitOptions.None)
            ' Length 1 means the master text has no %%, so nothing changes.
            If strBaseText.Length > 1 Then
                ' Splitting "Temp %%T1|0.0%% C" on %% gives "Temp ", "T1|0.0" and " C", so index 1
                ' is the first tag.
                Dim strTag As String = strBaseText(1)
                Dim strFormat As String = ""
                If strTag.Contains("|") Then
                    Dim tagsplit = strTag.Split("|"c)
                    strTag = tagsplit(0)
                    ' Only the text between the first and second pipe is used as the format.
                    strFormat = tagsplit(1)
                Else
                    ' When the master tag has no format the user is asked, with 0.00 offered.
                    ' Cancelling returns an empty string, which is then written as an empty
                    ' format.
                    strFormat = InputBox("Please Enter a Format String:", "Format String Prompt", "0.00")
                End If
                For Each ctrl In Me.CaptureControlList
                    If TypeOf ctrl Is BeltadorLabel Then
                        Dim lbl = DirectCast(ctrl, BeltadorLabel)
                        Dim basetext As String = lbl.BaseText
                        Dim baseTextBreaks() As String = basetext.Split(New String() {"%%"}, StringSplitOptions.None)
                        For i As Integer = 0 To baseTextBreaks.Length - 1
                            ' Odd indexes are the pieces between %% pairs, that is, the tags; even
                            ' indexes are literal text.
                            If (i And 1) Then
                                Dim strTagTemp As String = baseTextBreaks(i)
                                If strTagTemp.Contains("|") Then
                                    Dim tagsplit = strTagTemp.Split("|"c)
                                    strTagTemp = tagsplit(0)
                                    Dim strTempFormat As String = "{0:" & tagsplit(1) & "}"
                                    ' Replace rewrites every occurrence of the whole %%tag%% text,
                                    ' keeping the tag name and swapping any old format. Example:
                                    ' with format 0.0, "%%T2%% / %%T3|0%%" becomes "%%T2|0.0%% /
                                    ' %%T3|0.0%%".
                                    basetext = basetext.Replace("%%" & baseTextBreaks(i) & "%%", "%%" & strTagTemp & "|" & strFormat & "%%")
                                Else
                                    basetext = basetext.Replace("%%" & baseTextBreaks(i) & "%%", "%%" & strTagTemp & "|" & strFormat & "%%")

                                End If
                            End If
                        Next
                        lbl.BaseText = basetext
                    End If
                Next
            End If
        End If
    End Sub
    Public Sub PropagateTextAlignment()
        For Each disobjj As DisplayObject In Me.CaptureControlList
            disobjj.Alignment = MasterCaptureControl.Alignment
        Next
    End Sub
    ''' <summary>
    ''' As an Async Sub, the method returns to its caller at the Await. The replacement therefore
    ''' runs after FindReplace has returned, and callers cannot await it or catch its exceptions.
    ''' </summary>
    Public Async Sub FindReplace(ByVal search As String, ByVal replace As String, Optional ByVal CreateUndoState As Boolean = False)
        'Accessing the type before it is initailized elsewhere cause a crash? Create delay
        Await Task.Delay(5)
        Me.MasterForm.GetDisplayPanel.ReplaceString(search, replace, CreateUndoState)
    End Sub

    ''' <summary>
    ''' Spaces the direct children of each selected control across its width. Children are placed in
    ''' DisplayControls order rather than by their current X, and each keeps its Y.
    ''' </summary>
    Public Sub ParentalHorizontalSpaceEvenly()
        Me.CacheScreenData("Parental Space Evenly Horizontal")
        Dim str As String = InputBox("Enter uniform left/right margin (leave blank for default spacing):", "Side Margin")
        Dim side As Integer = 0
        ' Blank or non-numeric input fails TryParse and selects default spacing; a number sets a
        ' fixed margin at both ends.
        Dim bFlag As Boolean = Integer.TryParse(str, side)
        For Each item In Me.CaptureControlList
            If item.HasChildren Then
                Dim width = item.Width
                Dim childCollection = item.DisplayControls
                Dim totalChildWidth As Integer = 0
                For Each child In childCollection
                    totalChildWidth += child.Width
                Next
                'ok now we can determine the width of the padding between items (including leading and trailing)
                If bFlag Then
                    ' Margin mode starts the first child at the margin and splits what is left
                    ' into Count - 1 gaps. Example: width 300, three 50-wide children and margin
                    ' 10 leave 130, giving gaps of 65 and x at 10, 125 and 240, with the last
                    ' child ending at 290. A single child gets no gap and sits at the margin.
                    Dim totalPaddingWidth As Integer = width - totalChildWidth - (2 * side)
                    Dim paddingbetween As Integer = If(childCollection.Count - 1 > 0, totalPaddingWidth \ (childCollection.Count - 1), 0)
                    Dim currx As Integer = side
                    For Each child In childCollection
                        child.Location = New Point(currx, child.Location.Y)
                        currx += child.Width + paddingbetween
                    Next
                Else

                    ' If the children are together wider than the parent, the padding is negative
                    ' and the children overlap.
                    Dim totalPaddingWidth As Integer = width - totalChildWidth
                    ' Default mode uses Count + 1 equal gaps, counting the leading and trailing
                    ' space, and adds half the division remainder to the leading gap only.
                    ' Example: width 300 and two 40-wide children leave 220, giving gaps of 73;
                    ' the remainder 1 halves to 0, so x is 73 and 186, with 74 left on the right.
                    Dim paddingbetween As Integer = totalPaddingWidth \ (childCollection.Count + 1)
                    Dim addremainder As Integer = (totalPaddingWidth Mod (childCollection.Count + 1)) \ 2
                    Dim paddingwithframent = paddingbetween + (addremainder)
                    Dim currx As Integer = paddingwithframent
                    For Each child In childCollection
                        child.Location = New Point(currx, child.Location.Y)
                        currx += child.Width + paddingbetween
                    Next
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Vertical twin of ParentalHorizontalSpaceEvenly, doing the same arithmetic on heights and Y;
    ''' here width and currx hold a height and Y positions, and each child's X is unchanged.
    ''' </summary>
    Public Sub ParentalVerticalSpaceEvenly()
        Me.CacheScreenData("Parental Space Evenly Vertical")
        Dim str As String = InputBox("Enter uniform top/bottom margin (leave blank for default spacing):", "Side Margin")
        Dim side As Integer = 0
        Dim bFlag As Boolean = Integer.TryParse(str, side)
        For Each item In Me.CaptureControlList
            If item.HasChildren Then
                Dim width = item.Height
                Dim childCollection = item.DisplayControls
                Dim totalChildWidth As Integer = 0
                For Each child In childCollection
                    totalChildWidth += child.Height
                Next
                'ok now we can determine the width of the padding between items (including leading and trailing)
                If bFlag Then
                    Dim totalPaddingWidth As Integer = width - totalChildWidth - (2 * side)
                    Dim paddingbetween As Integer = If(childCollection.Count - 1 > 0, totalPaddingWidth \ (childCollection.Count - 1), 0)
                    Dim currx As Integer = side
                    For Each child In childCollection
                        child.Location = New Point(child.Location.X, currx)
                        currx += child.Height + paddingbetween
                    Next
                Else

                    Dim totalPaddingWidth As Integer = width - totalChildWidth
                    Dim paddingbetween As Integer = totalPaddingWidth \ (childCollection.Count + 1)
                    Dim addremainder As Integer = (totalPaddingWidth Mod (childCollection.Count + 1)) \ 2
                    Dim paddingwithframent = paddingbetween + (addremainder)
                    Dim currx As Integer = paddingwithframent
                    For Each child In childCollection
                        child.Location = New Point(child.Location.X, currx)
                        currx += child.Height + paddingbetween
                    Next
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Spaces the selected controls themselves across the width of the first one's
    ''' ParentDisplayObject, in CaptureControlList order, using the same two modes as
    ''' ParentalHorizontalSpaceEvenly. Only the first control's parent is measured, while positions
    ''' are set through each control's own Location.
    ''' </summary>
    Public Sub SelectiveHorizontalSpaceEvenly()
        Me.CacheScreenData("Selective Space Evenly Horizontal")
        Dim str As String = InputBox("Enter uniform left/right margin (leave blank for default spacing):", "Side Margin")
        Dim side As Integer = 0
        Dim bFlag As Boolean = Integer.TryParse(str, side)
        Dim ParentRef As BindingList(Of DisplayObject) = Me.CaptureControlList
        ' The undo snapshot and the prompt come before this check, so an empty selection still
        ' records an undo step and still shows the prompt.
        If ParentRef.Count = 0 Then Return
        Dim parentwidth As Integer = ParentRef(0).ParentDisplayObject.Width
        Dim totalChildWidth As Integer = ParentRef.Sum(Function(item) item.Width)
        'ok now we can determine the width of the padding between items (including leading and trailing)
        If bFlag Then
            Dim totalPaddingWidth As Integer = parentwidth - totalChildWidth - (2 * side)
            Dim paddingbetween As Integer = If(ParentRef.Count - 1 > 0, totalPaddingWidth \ (ParentRef.Count - 1), 0)
            Dim currx As Integer = side
            For Each child In ParentRef
                child.Location = New Point(currx, child.Location.Y)
                currx += child.Width + paddingbetween
            Next
        Else

            Dim totalPaddingWidth As Integer = parentwidth - totalChildWidth
            Dim paddingbetween As Integer = totalPaddingWidth \ (ParentRef.Count + 1)
            Dim addremainder As Integer = (totalPaddingWidth Mod (ParentRef.Count + 1)) \ 2
            Dim paddingwithframent = paddingbetween + (addremainder)
            Dim currx As Integer = paddingwithframent
            For Each child In ParentRef
                child.Location = New Point(currx, child.Location.Y)
                currx += child.Width + paddingbetween
            Next
        End If
    End Sub

End Class
