' Converts alpha, hue, saturation and brightness into a System.Drawing Color, treating brightness
' as HSL lightness. The inputs are range-checked first. Then the strongest and weakest channel
' levels are derived, and the hue's 60-degree sector decides which channel gets which level.
Imports System.Drawing

Public Class ColorEx
    ' Constructor.
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates a new <see cref="Color"/> from Alpha, Hue, Saturation, and Brightness values.
    ''' </summary>
    ''' <param name="alpha">The alpha value.</param>
    ''' <param name="hue">The hue value.</param>
    ''' <param name="saturation">The saturation value.</param>
    ''' <param name="brightness">The brightness value.</param>
    ''' <returns>A <see cref="Color"/> from the specified values.</returns>
    Public Shared Function FromAHSB(ByVal alpha As Integer, ByVal hue As Single, ByVal saturation As Single, ByVal brightness As Single) As Color
        If hue < 0F Or hue > 360F Then
            Throw New ArgumentOutOfRangeException("hue", hue, "Value must be between 0 and 255")
        End If

        If alpha < 0 Or alpha > 255 Then
            Throw New ArgumentOutOfRangeException("alpha", alpha, "Value must be between 0 and 255")
        End If

        If saturation < 0F Or saturation > 1F Then
            Throw New ArgumentOutOfRangeException("saturation", saturation, "Value must be between 0 and 1")
        End If

        If brightness < 0F Or brightness > 1F Then
            Throw New ArgumentOutOfRangeException("brightness", brightness, "Value must be between 0 and 1")
        End If

        ' With no saturation, every channel equals brightness scaled to 0-255, which gives a grey.
        If saturation = 0 Then
            Return Color.FromArgb(alpha, Convert.ToInt32(brightness * 255), Convert.ToInt32(brightness * 255), Convert.ToInt32(brightness * 255))
        End If

        Dim fowM As Single
        Dim fowX As Single
        Dim fowC As Single

        ' fowM is the strongest channel level and fowC the weakest. At brightness 0.5 and
        ' saturation 1 they are 1 and 0.
        If brightness > 0.5 Then
            fowM = brightness - brightness * saturation + saturation
            fowC = brightness + brightness * saturation - saturation
        Else
            fowM = brightness + brightness * saturation
            fowC = brightness - brightness * saturation
        End If

        ' hueF is the sector from 0 to 5, or 6 when hue is exactly 360; sector 6 falls to the Case
        ' Else branch like sector 0.
        Dim hueF As Integer = CInt(Math.Floor(hue / 60.0F))
        If hue >= 300 Then hue -= 360F

        hue /= 60F
        ' Turns hue into a signed offset from an even sector boundary. For hue 90, hueF is 1 and
        ' hue becomes 1.5 - 2 = -0.5; hue 330 also ends at -0.5 after the 360 is subtracted.
        hue -= (2.0F * CSng(Math.Floor(((hueF + 1.0F) Mod 6) / 2.0F)))

        If hueF Mod 2 = 0 Then
            fowX = (hue * (fowM - fowC)) + fowC
        Else
            ' Continuing hue 90 with fowM 1 and fowC 0, fowX is 0 + 0.5 = 0.5, which rounds to
            ' 128. Case 1 then returns red 128, green 255, blue 0.
            fowX = fowC - (hue * (fowM - fowC))
        End If

        Dim iM As Integer = Convert.ToInt32(fowM * 255.0F)
        Dim fowX2 As Integer = Convert.ToInt32(fowX * 255.0F)
        Dim fowCv As Integer = Convert.ToInt32(fowC * 255.0F)

        Select Case hueF
            Case 1
                Return Color.FromArgb(alpha, fowX2, iM, fowCv)
            Case 2
                Return Color.FromArgb(alpha, fowCv, iM, fowX2)
            Case 3
                Return Color.FromArgb(alpha, fowCv, fowX2, iM)
            Case 4
                Return Color.FromArgb(alpha, fowX2, fowCv, iM)
            Case 5
                Return Color.FromArgb(alpha, iM, fowCv, fowX2)
            Case Else
                Return Color.FromArgb(alpha, iM, fowX2, fowCv)
        End Select
    End Function
End Class
