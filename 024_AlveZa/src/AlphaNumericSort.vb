' Sorts strings in natural order. It splits each string into alternating runs of digits and
' non-digits, then compares the runs in pairs from the left. Digit runs compare by numeric value,
' so "file9" sorts before "file10". Other runs compare as text, and the first unequal pair decides
' the result.
Imports System.Collections.Generic

Public Class AlphaNumericSort
    Implements IComparer(Of String)

    Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
        Dim sOne As String = x
        ' A Nothing argument on either side makes the pair count as equal.
        If sOne Is Nothing Then Return 0
        Dim sTwo As String = y
        If sTwo Is Nothing Then Return 0

        Dim len1 As Integer = sOne.Length
        Dim len2 As Integer = sTwo.Length
        Dim marker1 As Integer = 0
        Dim marker2 As Integer = 0

        While marker1 < len1 AndAlso marker2 < len2
            Dim ch1 As Char = sOne(marker1)
            Dim ch2 As Char = sTwo(marker2)
            ' Each buffer holds one chunk and is sized one past the whole string's length, so any
            ' chunk fits.
            Dim space1(len1) As Char
            Dim loc1 As Integer = 0
            Dim space2(len2) As Char
            Dim loc2 As Integer = 0

            ' Collects characters while they stay the same kind (digit or not) as the chunk's
            ' first character, leaving marker1 on the first character of the next chunk.
            Do
                space1(loc1) = ch1
                loc1 += 1
                marker1 += 1

                If marker1 < len1 Then
                    ch1 = sOne(marker1)
                Else
                    Exit Do
                End If
            Loop While Char.IsDigit(ch1) = Char.IsDigit(space1(0))

            Try
                Do
                    space2(loc2) = ch2
                    loc2 += 1
                    marker2 += 1

                    If marker2 < len2 Then
                        ch2 = sTwo(marker2)
                    Else
                        Exit Do
                    End If
                Loop While Char.IsDigit(ch2) = Char.IsDigit(space2(0))
            Catch ex As Exception
            End Try

            Dim str1 As String = New String(space1)
            Dim str2 As String = New String(space2)
            Dim result As Integer

            If Char.IsDigit(space1(0)) AndAlso Char.IsDigit(space2(0)) Then
                ' Leading zeros are dropped, and then the longer digit string is the larger
                ' number. Equal lengths fall back to ordinal order, so "9" against "10" gives -1
                ' and "007" against "7" ties.
                Dim thisNumericChunk As String = New String(space1, 0, loc1).TrimStart("0"c)
                Dim thatNumericChunk As String = New String(space2, 0, loc2).TrimStart("0"c)
                result = thisNumericChunk.Length.CompareTo(thatNumericChunk.Length)
                If result = 0 Then result = String.CompareOrdinal(thisNumericChunk, thatNumericChunk)
            Else
                result = str1.CompareTo(str2)
            End If

            If result <> 0 Then Return result
        End While

        ' When every compared chunk ties, the shorter string sorts first: "a7" against "a007"
        ' returns 2 - 4 = -2.
        Return len1 - len2
    End Function
End Class
