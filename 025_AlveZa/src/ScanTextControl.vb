Imports FastColoredTextBoxNS
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.ToolTip
Imports BeltadorGlobal

''' <summary>
''' Editor that validates each scanned line and marks values feeding outgoing and branch items.
''' Styles and tooltip maps are rebuilt on every text change.
''' </summary>
Public Class ScanTextControl : Inherits FastColoredTextBox
   Private _ScanItems As ScanItemCollection
   Private _CurrentScanItem As ScanItem

   Private insertStyle = New WavyLineStyle(200, Color.FromArgb(255, 45, 45, 245))
   ''' <summary>
   ''' Marker brushes use alpha 50 or 100 so the text stays readable under the highlight.
   ''' </summary>
   Private acceptedStyle = New MarkerStyle(New SolidBrush(Color.FromArgb(50, 39, 80, 36)))
   Private errorStyle = New WavyLineStyle(200, Color.FromArgb(255, 165, 45, 45))
   Private output1Style = New MarkerStyle(New SolidBrush(Color.FromArgb(100, 9, 132, 227)))
   Private output2Style = New MarkerStyle(New SolidBrush(Color.FromArgb(100, 253, 203, 110)))
   Private output3Style = New MarkerStyle(New SolidBrush(Color.FromArgb(100, 214, 48, 49)))
   Private output4Style = New MarkerStyle(New SolidBrush(Color.FromArgb(100, 108, 92, 231)))
   Private output5Style = New MarkerStyle(New SolidBrush(Color.FromArgb(100, 22, 160, 133)))
   Private output6Style = New MarkerStyle(New SolidBrush(Color.FromArgb(100, 34, 173, 194)))

   ''' <summary>
   ''' Outputs take brushes from index 0 upward and branches from index 5 downward. Past six in one
   ''' line, the index leaves the array and the caught exception skips that highlight.
   ''' </summary>
   Private outputBrushes = {output1Style, output2Style, output3Style, output4Style, output5Style, output6Style}

   Private errorMap As New Dictionary(Of Integer, String)
   Private rangeMap As New Dictionary(Of Range, String)
   Private parse = AdministrationPrintCondition.parse

   ' Construct the control
   Public Sub New(ByVal scanItem As ScanItem, ByVal scanItems As ScanItemCollection)
      CurrentScanItem = scanItem
      Me.ScanItems = scanItems
      ' The delay is in milliseconds, so tooltips appear almost at once.
      ToolTipDelay = 1
      ' Lets the wavy %...% underline and a marker both render on the same characters.
      AllowSeveralTextStyleDrawing = True
   End Sub

   Public Property ScanItems As ScanItemCollection
      Get
         Return _ScanItems
      End Get
      Set(ByVal value As ScanItemCollection)
         _ScanItems = value
      End Set
   End Property

   Public Property CurrentScanItem As ScanItem
      Get
         Return _CurrentScanItem
      End Get
      Set(ByVal value As ScanItem)
         _CurrentScanItem = value
      End Set
   End Property
   ' Event Handlers


   Private Sub ResultsBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles MyBase.TextChanged
      ' Batches the restyling below into one redraw, so EndUpdate must run at the end.
      BeginUpdate()
      Dim invalidScanItems As List(Of ScanItemValidation) = (From v As ScanItemValidation In CurrentScanItem.Validations).ToList
      ' Matches non-empty lines only, so blank lines get no style and no error entry.
      Dim lines = Me.Range.GetRangesByLines("([^\n]+)", RegexOptions.None)

      ' Both maps are rebuilt from scratch so tooltips never describe the previous text.
      errorMap.Clear()
      rangeMap.Clear()

      For Each lineRange In lines
         ' Only the first failing rule is reported, in the order of CurrentScanItem.Validations.
         Dim findInvalid = invalidScanItems.FirstOrDefault(Function(v) Not v.Validate(lineRange.Text))

         If findInvalid IsNot Nothing Then
            ' Has a rule that was violated
            Dim errorText = findInvalid.ValidateReason(lineRange.Text)
            ' Keyed by the zero-based line index; the tooltip adds 1 for display.
            errorMap(lineRange.FromLine) = errorText

            ' Styles from the previous pass stay on the text unless cleared here.
            lineRange.ClearStyle(insertStyle, acceptedStyle, errorStyle, output1Style, output2Style, output3Style, output4Style, output5Style, output6Style)
            lineRange.SetStyle(errorStyle)
         Else
            ' No violations Clear the style for this line
            lineRange.ClearStyle(insertStyle, acceptedStyle, errorStyle, output1Style, output2Style, output3Style, output4Style, output5Style, output6Style)
            ' Value is set after this, before the highlight calls, so they read this line. After
            ' the loop it holds the last valid line.
            lineRange.SetStyle(acceptedStyle)
            ' Set current scan item value
            CurrentScanItem.Value = lineRange.Text

            ' Check scan item against output items that source from this one
            HighlightOutputItems(lineRange)
            HighlightBranchItems(lineRange)
         End If
      Next
      ' The lazy match makes "%a% %b%" two marks rather than one spanning both.
      VisibleRange.SetStyle(insertStyle, "%.*?%")
      EndUpdate()
   End Sub

   Private Sub HighlightBranchItems(textRange As Range)
      Dim branchItems = (From scan As ScanItem In ScanItems
                         Where scan.Type.ToUpper = "BRANCH" AndAlso scan.Source = CurrentScanItem.Name).ToList
      If branchItems.Any Then
         ' Counts down from the last brush so branch colours differ from outputs, which count up
         ' from 0.
         Dim bcount = 5
         For Each branchScan In branchItems
            ' Only come to these if value is validated
            Try
               ' Parse branch meta values and get conditional branch result
               Dim parsedConditional = OutsideFunctions.ParseScanBranchMetaInserts(branchScan, ScanItems)
               ' Try and evaluate conditional and set branch result
               branchScan.BranchResult = parse.Invoke(parsedConditional)
               ' Check for results on error or true/false
               If branchScan.BranchResult <> "" Then
                  ' Get current scan item value
                  branchScan.Value = CurrentScanItem.GetSubItemValue(branchScan, branchScan.SubstringType)
                  ' Select branch item based on branch result
                  Dim targetItem = From sItem As ScanItem In ScanItems
                                   Where sItem.Type.ToUpper = "OUTGOING" And sItem.Source.ToUpper = "BRANCH ITEM" And sItem.Name = branchScan.BranchResult
                  ' Should only be one branch item making it through, but lets be safe
                  If targetItem.Count = 1 Then
                     Dim branchItem = targetItem.ElementAtOrDefault(0)
                     branchItem.Value = branchScan.GetSubItemValue(branchItem)
                     ' No value means nothing to look for in the line.
                     If String.IsNullOrEmpty(branchItem.Value) Then
                        Continue For
                     End If
                     ' GetRanges takes a regex pattern, so the value is escaped to match literally.
                     Dim itemRanges As List(Of Range) = textRange.GetRanges(Regex.Escape(branchItem.Value)).ToList
                     ' Check if there were any matches
                     If itemRanges.Any() Then
                        ' Highlight only the first instance of item result.
                        Dim itemRange = itemRanges.First
                        itemRange.SetStyle(outputBrushes(bcount))
                        ' The tooltip splits this on a null character between name and value.
                        rangeMap(itemRange) = $"Branch - {branchItem.Name}{ControlChars.NullChar}{branchItem.Value}"
                        bcount = bcount - 1
                     End If
                  End If
               End If
            Catch ex As Exception
            End Try
         Next
      End If
   End Sub

   ''' <summary>
   ''' Highlights the first match in the line for each outgoing item sourced from the current scan
   ''' item.
   ''' </summary>
   Private Sub HighlightOutputItems(textRange As Range)
      Dim outputItems = (From scan As ScanItem In ScanItems
                         Where scan.Type.ToUpper = "OUTGOING" AndAlso scan.Source = CurrentScanItem.Name).ToList
      If outputItems.Any Then
         Dim count = 0
         For Each outputItem In outputItems
            Try
               Dim itemValue As String = CurrentScanItem.GetSubItemValue(outputItem)

               If String.IsNullOrEmpty(itemValue) Then
                  Continue For
               End If

               Dim itemRanges As List(Of Range) = textRange.GetRanges(Regex.Escape(itemValue)).ToList
               ' Check if there were any matches
               If itemRanges.Any() Then
                  ' Highlight only the first instance of item result.
                  Dim itemRange = itemRanges.First
                  itemRange.SetStyle(outputBrushes(count))
                  rangeMap(itemRange) = $"Output - {outputItem.Name}{ControlChars.NullChar}{itemValue}"
                  count = count + 1
               End If
            Catch ex As Exception
            End Try
         Next
      End If
   End Sub

   Private Sub CheckTooltip(sender As Object, e As ToolTipNeededEventArgs) Handles MyBase.ToolTipNeeded
      If Not String.IsNullOrWhiteSpace(e.HoveredWord) Then
         Dim line = e.Place.iLine
         ' A line error wins over any value highlight on the same line.
         If errorMap.ContainsKey(line) Then
            e.ToolTipTitle = $"Error on line: {line + 1}"
            e.ToolTipText = errorMap(line)
            e.ToolTipIcon = ToolTipIcon.Error
         Else
            ' Takes the first stored range containing the cursor, so overlapping highlights show
            ' only one.
            Dim findId As Range = rangeMap.Keys.FirstOrDefault(Function(key As Range) key.Contains(e.Place))
            If findId IsNot Nothing Then
               Dim msg As String = rangeMap(findId)
               ' Expects "Kind - Name", a null character, then the value: part 0 becomes the title and part 1 the value.
               Dim msgParts = msg.Split(New Char() {ControlChars.NullChar}, 2)
               e.ToolTipTitle = $"{msgParts(0)}"
               e.ToolTipText = $"Value: {msgParts(1)}"
               e.ToolTipIcon = ToolTipIcon.Info
            End If
         End If
      End If
   End Sub
End Class
