''' <summary>
''' Expands %%THIS.SOURCE%% inserts in a branch item's conditional into "LITERAL::" plus the
''' URI-escaped value of the item named by its Source. Text outside inserts is copied unchanged, and
''' any other insert throws.
''' </summary>
Class OutsideFunctions
   Public Shared Function ParseScanBranchMetaInserts(branchItem As ScanItem, myScanItems As ScanItemCollection) As String
      Const SELF_REFERENCE_KEYWORD = "THIS"
      Dim firstPercent As Integer, refConditional, selfReference, tString As String
      refConditional = branchItem.BranchConditional
      Dim tBuilder As New System.Text.StringBuilder("")
      Dim startPosition = 1
      ' Each pass copies text up to the next %%, consumes one %%…%% insert and appends its
      ' replacement. For example, "%%this.source%%>3" with source value "a b" becomes
      ' "LITERAL::a%20b>3".
      Do While Not refConditional.Length = 0
         firstPercent = refConditional.IndexOf("%%")
         If firstPercent = -1 Then
            tBuilder.Append(refConditional)
            refConditional = ""
         Else
            ' startPosition stays 1, so this takes the firstPercent characters before the opening
            ' %%. The Mid below then starts two past them.
            tBuilder.Append(Mid(refConditional, startPosition, firstPercent - startPosition + 1))
            refConditional = Mid(refConditional, firstPercent + 3, refConditional.Length - firstPercent - 2)
            firstPercent = refConditional.IndexOf("%%")
            ' An insert with no closing %% leaves firstPercent at -1, and Mid with a negative
            ' length throws.
            tString = Mid(refConditional, 1, firstPercent)
            refConditional = Mid(refConditional, firstPercent + 3, refConditional.Length - firstPercent - 2)
            Dim parts = Split(tString, ".")
            selfReference = ""
            If parts(0).ToUpper = SELF_REFERENCE_KEYWORD Then
               Select Case parts(1).ToUpper
                  Case "SOURCE"
                     Dim sourceItem = myScanItems.Item(branchItem.Source)
                     If sourceItem Is Nothing Then
                        Throw New NullReferenceException("Scan item '" & branchItem.Source & "' not found in current collection.")
                     End If
                     selfReference = "LITERAL::" & System.Uri.EscapeDataString(sourceItem.Value)
                  Case Else
                     Throw New NotSupportedException("Unsupport Self-Reference, '" & selfReference & "' supplied in scan item branch conditional.")
               End Select
            Else
               Throw New NotImplementedException("Only the '" & SELF_REFERENCE_KEYWORD & "' insert keyword is currently supported.")
            End If
            tBuilder.Append(selfReference)
         End If
      Loop
      Return tBuilder.ToString()
   End Function
End Class
