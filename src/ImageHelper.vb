Imports System.Drawing.Imaging
Imports System.IO

Public Class ImageHelper

    ''' <summary>
    ''' Draws the picture in the middle of a transparent square as wide as its longer side, as PNG.
    ''' </summary>
    Public Shared Function ScaleAndCenterImageToPNG(b As Byte()) As Byte()
        Using ms As New MemoryStream(b), img As Image = Image.FromStream(ms)
            Dim size As Integer = Math.Max(img.Width, img.Height)
            Using bmp As New Bitmap(size, size, PixelFormat.Format32bppArgb)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g.DrawImage(img, (size - img.Width) \ 2, (size - img.Height) \ 2, img.Width, img.Height)
                End Using
                Using o As New MemoryStream
                    bmp.Save(o, ImageFormat.Png)
                    Return o.ToArray()
                End Using
            End Using
        End Using
    End Function

End Class
