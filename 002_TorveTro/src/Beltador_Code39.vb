Public Class Beltador_Code39
    Private CharacterDefinitions(255) As String
    ''' <summary>
    ''' Sums each character's zero-based position in charSet and appends the character at that sum
    ''' modulo 43. For "AB" that is 10 + 11 = 21, so "L" is appended.
    ''' </summary>
    Private Function Mod43(ByVal C39 As String) As String
        Dim Check As Integer
        For i = 1 To Len(C39)
            ' InStr is one-based and returns 0 for a character not in charSet, so such a character
            ' adds -1 to the sum.
            Check = Check + InStr(charSet, Mid(C39, i, 1)) - 1
        Next
        Mod43 = C39 + Mid(charSet, (Check Mod 43) + 1, 1)
    End Function
    Public Function GetBarcode(ByVal sBarcodeText As String, ByVal sLabelText As String, ByVal iCharHeight As Integer, ByVal iBarWidth As Integer, ByVal TextFont As Font, ByVal clrFore As Color, ByVal clrBack As Color, ByVal clrTextFore As Color, ByVal clrTextBack As Color, ByVal bMod43 As Boolean, ByVal TextAlign As GraphicsGlobal.TextLocations, Optional ByVal iMaxWidth As Integer = -1) As Bitmap

        'Returns the barcode text encoded into a Bitmap object


        Dim iNumChars As Integer = sBarcodeText.Length + 2

        ' The check character is computed before the start/stop asterisks are added, so they never
        ' count toward it.
        If bMod43 = True Then

            'Increase the character count due to additional Mod43 chararcter
            iNumChars += 1

            'Calculate Mod43 value and add to barcode data
            sBarcodeText = Mod43(sBarcodeText.ToUpper)
        End If

        'Add the start/stop characters
        sBarcodeText = "*" & sBarcodeText.ToUpper & "*"


        'Determine 'wide' bar width
        ' Code 39 allows from 2 to 3 ratios; for simplicity, we just always use 3.
        Dim iWideBarWidth As Integer = CInt(iBarWidth * WideBarRatio)

        'Calculate the width of a single character
        Dim iCharacterWidth As Integer = iBarWidth * 6 + iWideBarWidth * 3

        'Calculate separator width
        Dim iSeparatorWidth As Integer = iBarWidth

        'Get image width
        Dim iWidth As Integer = iCharacterWidth * iNumChars + iSeparatorWidth * (iNumChars - 1)

        'Create image and get graphics
        Dim img As New Bitmap(iWidth, iCharHeight)
        ' Width example: a bar width of 1 gives wide bars of 3, characters of 15 and separators of
        ' 1. "AB" without a check character is four characters wide: 15 * 4 + 1 * 3 = 63 pixels.
        Dim g As Graphics = Graphics.FromImage(img)
        g.Clear(Color.White)

        ' Every character of the framed text needs an entry in CharacterDefinitions, indexed by
        ' its character code. iPos only advances, so after both loops it equals iWidth.
        Dim iPos As Integer = 0

        'Loop through each character
        For CharLoop As Integer = 0 To iNumChars - 1
            'Grab bar data
            Dim sChar As String = CharacterDefinitions(Asc(sBarcodeText.Substring(CharLoop, 1)))

            'Add separator data if necessary
            If CharLoop <> iNumChars - 1 Then
                ' The separator is element 9, an odd index, so it is drawn in the back color as a
                ' narrow space. The last character gets none, which matches the iNumChars - 1
                ' separators in the width.
                sChar = sChar & "n"
            End If

            'Loop through each bar
            For BarLoop As Integer = 0 To sChar.Length - 1

                Dim iBarWidth_Rendering As Integer

                'Use fore color for bars, back color for spaces
                Dim clrBrush As New SolidBrush(If(BarLoop Mod 2 = 0, clrFore, clrBack))
                If sChar.Substring(BarLoop, 1) = "w" Then
                    iBarWidth_Rendering = iWideBarWidth
                Else
                    iBarWidth_Rendering = iBarWidth
                End If

                'Draw bar
                g.FillRectangle(clrBrush, iPos, 0, iBarWidth_Rendering, iCharHeight)
                clrBrush.Dispose()

                'Increment position
                iPos += iBarWidth_Rendering
            Next
        Next
        g.Dispose()

        ' This only shrinks the image. A limit of -1, or an image already within the limit, is
        ' left as drawn. The height is kept and only the width changes.
        If iMaxWidth <> -1 AndAlso img.Width > iMaxWidth Then
            'First enlarge to a large bitmap so adjustment is easier
            Dim imgBig As New Bitmap(img.Width * 111, img.Height)
            Dim gBig As Graphics = Graphics.FromImage(imgBig)
            gBig.Clear(Color.White)
            gBig.DrawImage(img, 0, 0, imgBig.Width, imgBig.Height)
            gBig.Dispose()

            'Now create output bitmap and draw new image into it.  Interpolation doesn't
            'matter here since we're scaling the image down anyways
            Dim imgOutput As New Bitmap(iMaxWidth, img.Height)
            Dim gOutput As Graphics = Graphics.FromImage(imgOutput)
            gOutput.SmoothingMode = Drawing2D.SmoothingMode.None
            gOutput.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gOutput.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            gOutput.Clear(Color.White)
            gOutput.DrawImage(imgBig, 0, 0, imgOutput.Width, imgOutput.Height)
            gOutput.Dispose()
            imgBig.Dispose()

            img.Dispose()
            img = CType(imgOutput.Clone, Bitmap)
            imgOutput.Dispose()
        End If

        ' A TextAlign of zero returns the barcode without a label.
        If TextAlign <> 0 Then
            img = TorveTro.GraphicsGlobal.AddLabelToImage(img, sLabelText, TextAlign, TextFont, clrTextFore, clrTextBack)
        End If

        Return img

    End Function
    ''' <summary>
    ''' Gives the same value as the character's position in charSet: digits 0-9, letters 10-35 ("A",
    ''' code 65, gives 10), symbols 36-42, and -1 for anything else.
    ''' </summary>
    Private Function GetMOD43Value(ByVal sText As String) As Integer

        Dim iValue As Integer = Asc(sText)

        If IsNumeric(sText) Then
            Return iValue - 48
        ElseIf iValue >= 65 And iValue <= 90 Then
            Return iValue - 55
        ElseIf sText = "-" Then
            Return 36
        ElseIf sText = "." Then
            Return 37
        ElseIf sText = " " Then
            Return 38
        ElseIf sText = "$" Then
            Return 39
        ElseIf sText = "/" Then
            Return 40
        ElseIf sText = "+" Then
            Return 41
        ElseIf sText = "%" Then
            Return 42
        Else
            Return -1
        End If

    End Function
    ''' <summary>
    ''' Each entry has nine elements, three of them wide, and is indexed by character code. Code 42
    ''' ("*") is the start/stop character that GetBarcode adds.
    ''' </summary>
    Public Sub New()

        'NOTES:

        'A 'n' represents a narrow element, 'w' represents a wide element.  Bars and spaces
        'alternate, starting with a bar.  We use 'n' for the space between 'real' characters
        '(i.e. the separator).

        CharacterDefinitions(49) = "wnnwnnnnw"
        CharacterDefinitions(50) = "nnwwnnnnw"
        CharacterDefinitions(51) = "wnwwnnnnn"
        CharacterDefinitions(52) = "nnnwwnnnw"
        CharacterDefinitions(53) = "wnnwwnnnn"
        CharacterDefinitions(54) = "nnwwwnnnn"
        CharacterDefinitions(55) = "nnnwnnwnw"
        CharacterDefinitions(56) = "wnnwnnwnn"
        CharacterDefinitions(57) = "nnwwnnwnn"
        CharacterDefinitions(48) = "nnnwwnwnn"
        CharacterDefinitions(65) = "wnnnnwnnw"
        CharacterDefinitions(66) = "nnwnnwnnw"
        CharacterDefinitions(67) = "wnwnnwnnn"
        CharacterDefinitions(68) = "nnnnwwnnw"
        CharacterDefinitions(69) = "wnnnwwnnn"
        CharacterDefinitions(70) = "nnwnwwnnn"
        CharacterDefinitions(71) = "nnnnnwwnw"
        CharacterDefinitions(72) = "wnnnnwwnn"
        CharacterDefinitions(73) = "nnwnnwwnn"
        CharacterDefinitions(74) = "nnnnwwwnn"
        CharacterDefinitions(75) = "wnnnnnnww"
        CharacterDefinitions(76) = "nnwnnnnww"
        CharacterDefinitions(77) = "wnwnnnnwn"
        CharacterDefinitions(78) = "nnnnwnnww"
        CharacterDefinitions(79) = "wnnnwnnwn"
        CharacterDefinitions(80) = "nnwnwnnwn"
        CharacterDefinitions(81) = "nnnnnnwww"
        CharacterDefinitions(82) = "wnnnnnwwn"
        CharacterDefinitions(83) = "nnwnnnwwn"
        CharacterDefinitions(84) = "nnnnwnwwn"
        CharacterDefinitions(85) = "wwnnnnnnw"
        CharacterDefinitions(86) = "nwwnnnnnw"
        CharacterDefinitions(87) = "wwwnnnnnn"
        CharacterDefinitions(88) = "nwnnwnnnw"
        CharacterDefinitions(89) = "wwnnwnnnn"
        CharacterDefinitions(90) = "nwwnwnnnn"
        CharacterDefinitions(45) = "nwnnnnwnw"
        CharacterDefinitions(46) = "wwnnnnwnn"
        CharacterDefinitions(32) = "nwwnnnwnn"
        CharacterDefinitions(42) = "nwnnwnwnn"
        CharacterDefinitions(36) = "nwnwnwnnn"
        CharacterDefinitions(47) = "nwnwnnnwn"
        CharacterDefinitions(43) = "nwnnnwnwn"
        CharacterDefinitions(37) = "nnnwnwnwn"
    End Sub


    Private Const WideBarRatio As Single = 3.0! 'Code 39 allows for various ratios of narrow width to wide width; there are various
    'standards, but since exact measurements would require that we use physical measurements, 
    'we assume that as long as the barcode is machine-readable we can use any ratio.

    Private Const charSet As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"

End Class
