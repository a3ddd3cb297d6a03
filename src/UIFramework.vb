' Color helpers that scale or shift the RGB channels, clamping each at 255 and returning an opaque
' color.
Imports System.Drawing

Class UIFramework

    Public Shared Function Brighten(c As Color, brightness As Single) As Color
        Dim r As Integer = c.R * brightness
        Dim g As Integer = c.G * brightness
        Dim b As Integer = c.B * brightness
        ' Only the upper bound is clamped; 200 times 1.5 gives 300, stored as 255.
        If r > 255 Then r = 255
        If g > 255 Then g = 255
        If b > 255 Then b = 255
        Return Color.FromArgb(r, g, b)
    End Function

    Public Shared Function Add(c As Color, amount As Integer) As Color
        Dim r As Integer = c.R + amount
        Dim g As Integer = c.G + amount
        Dim b As Integer = c.B + amount
        If r > 255 Then r = 255
        If g > 255 Then g = 255
        If b > 255 Then b = 255
        Return Color.FromArgb(r, g, b)
    End Function

End Class
