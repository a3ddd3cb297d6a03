''' <summary>
''' Scales sizes, fonts, images and ListView layouts by the ratio of the screen DPI to the 96-DPI
''' baseline, which the shared constructor measures once. Every helper goes through ScaleWidth and
''' ScaleHeight, so all results use that one factor. The image helpers redraw into a new Bitmap of
''' the scaled size and return early when the horizontal factor is 1 or less, so images are enlarged
''' but never shrunk. Each call applies the factor again, so scaling the same control twice
''' compounds it.
''' </summary>
Friend Class DPIHelper

    Private Shared m_DPI As SizeF

    Shared Sub New()
        Using g As Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
            ' A handle of IntPtr.Zero gives the desktop's Graphics; at 120 DPI this stores 1.25
            ' for both axes.
            m_DPI = New SizeF(g.DpiX / 96, g.DpiY / 96)
        End Using
    End Sub

    Public Shared ReadOnly Property DPI As SizeF
        Get
            Return m_DPI
        End Get
    End Property

    Public Shared Function ScaleWidth(width As Integer) As Integer
        ' The Single product is rounded to Integer on return: 15 * 1.25 = 18.75 becomes 19.
        Return width * m_DPI.Width
    End Function

    Public Shared Function ScaleHeight(height As Integer) As Integer
        Return height * m_DPI.Height
    End Function

    Public Shared Function ScaleSize(sz As Size) As Size
        Return New Size(ScaleWidth(sz.Width), ScaleHeight(sz.Height))
    End Function

    Public Shared Function ScaleFont(f As Font) As Font
        ' The point size passes through ScaleWidth as an Integer, so it is rounded first: 8.25pt
        ' at a factor of 1.5 becomes 8, then 12.
        Return New Font(f.Name, ScaleWidth(f.SizeInPoints), f.Style, GraphicsUnit.Point)
    End Function


    Public Shared Sub ScaleControlImage(b As Button)
        If m_DPI.Width <= 1 Then Exit Sub

        If b.Image IsNot Nothing Then
            Dim sz As Size = b.Image.Size
            ' Only images 15 or 16 pixels wide are replaced; other sizes are left as they are.
            If sz.Width = 16 Or sz.Width = 15 Then
                Dim img As Image = b.Image
                Dim scaledSize As Size = ScaleSize(sz)
                Dim n As New Bitmap(scaledSize.Width, scaledSize.Height)
                Using g As Graphics = Graphics.FromImage(n)
                    g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality

                    g.DrawImage(img, New Rectangle(0, 0, scaledSize.Width, scaledSize.Height))
                End Using
                b.Image = n
            End If
        End If
    End Sub

    Public Shared Sub ScaleControlImage(p As PictureBox)
        If m_DPI.Width <= 1 Then Exit Sub

        If p.Image IsNot Nothing Then
            Dim sz As Size = p.Image.Size
            ' Unlike the Button overload, only an exact 16x16 image qualifies here.
            If sz = New Size(16, 16) Then
                Dim img As Image = p.Image
                Dim scaledSize As Size = ScaleSize(sz)
                Dim n As New Bitmap(scaledSize.Width, scaledSize.Height)
                Using g As Graphics = Graphics.FromImage(n)
                    g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality

                    g.DrawImage(img, New Rectangle(0, 0, scaledSize.Width, scaledSize.Height))
                End Using
                p.Image = n
            End If
        End If
    End Sub

    Public Shared Function ScaleImage(img As Image) As Image
        If img Is Nothing Then
            Return Nothing
        End If

        ' With no scaling the same instance is returned, otherwise a new Bitmap.
        If m_DPI.Width <= 1 Then Return img

        Dim scaledSize As Size = ScaleSize(img.Size)
        Dim b As New Bitmap(scaledSize.Width, scaledSize.Height)
        Using g As Graphics = Graphics.FromImage(b)
            g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality

            g.DrawImage(img, New Rectangle(0, 0, scaledSize.Width, scaledSize.Height))
        End Using
        Return b
    End Function

    Public Shared Sub ScaleColumns(l As ListView)
        Dim c As ColumnHeader

        l.BeginUpdate()
        For Each c In l.Columns
            c.Width = ScaleWidth(c.Width)
        Next
        l.EndUpdate()
    End Sub

    Public Shared Sub ScaleListViewTiles(l As ListView)
        l.TileSize = ScaleSize(l.TileSize)
    End Sub

End Class
