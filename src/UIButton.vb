' Draws a flat, dark button whose caption is painted by this class rather than by the base Button,
' with an optional smaller second line under the main caption. The base paint still draws the
' background and hover colors. While it runs, the Text getter returns an empty string, so only
' this class's white text shows. SetColor derives the border, hover and pressed colors from one
' back color through UIFramework.Brighten. Values and StateCommon hand out throwaway wrapper
' objects that forward to the button's own properties.
Imports System.Drawing
Imports System.Drawing.Text

Class UIButton
    Inherits Button

    ''' <summary>
    ''' True only while the base OnPaint runs inside DrawBorderAndBackground; the Text getter reads
    ''' it to hide the caption from the base painter.
    ''' </summary>
    Private m_Painting As Boolean = False
    ''' <summary>
    ''' Factor passed to Brighten in SetColor; changing it only affects colors computed by later
    ''' SetColor calls.
    ''' </summary>
    Protected m_Multiplier As Single = 1.5

    Public Sub New()

        ' Flat style is needed for the FlatAppearance border size and mouse-over and mouse-down
        ' colors to take effect.
        MyBase.FlatStyle = FlatStyle.Flat
        MyBase.ForeColor = Color.White
        Me.FlatAppearance.BorderSize = 0
        ' The default face 64,75,86 brightens by 1.5 to 96,112,129 (75 times 1.5 is 112.5, which
        ' the Integer conversion rounds to even).
        SetColor(Color.FromArgb(64, 75, 86))

    End Sub

    Protected Overridable Sub SetColor(c As Color)

        MyBase.BackColor = c
        ' Border, hover and pressed states all get the same brightened color, so pressing looks
        ' the same as hovering.
        m_BorderColor = UIFramework.Brighten(c, m_Multiplier)
        Me.FlatAppearance.MouseOverBackColor = UIFramework.Brighten(c, m_Multiplier)
        Me.FlatAppearance.MouseDownBackColor = UIFramework.Brighten(c, m_Multiplier)

    End Sub

    ''' <summary>
    ''' The setter discards the value, so the flat style chosen in the constructor stays in force.
    ''' </summary>
    Public Shadows Property FlatStyle As FlatStyle
        Get
            Return MyBase.FlatStyle
        End Get
        Set(value As FlatStyle)

        End Set
    End Property

    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            ' Routed through SetColor so the derived colors follow every back color change.
            SetColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Assignments are discarded; DrawText paints all text white, so a stored fore color would not
    ''' reach the caption.
    ''' </summary>
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)

        End Set
    End Property

    ''' <summary>
    ''' Stores nothing: reads return 0 and assignments are dropped.
    ''' </summary>
    Public Property PaletteMode As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Each read builds a new stateless wrapper bound to this button, so setting Values.Text is the
    ''' same as setting Text.
    ''' </summary>
    Public ReadOnly Property Values As UIButtonValues
        Get
            Return New UIButtonValues(Me)
        End Get
    End Property

    ''' <summary>
    ''' Also a fresh wrapper per read; chains such as StateCommon.Content.ShortText.Font end at this
    ''' button's Font.
    ''' </summary>
    Public ReadOnly Property StateCommon As UIButtonState
        Get
            Return New UIButtonState(Me)
        End Get
    End Property

    Protected Overrides Sub OnPaint(pevent As PaintEventArgs)

        DrawBorderAndBackground(pevent)
        ' With ExtraText present, the client area is split into halves. Text goes in the top half
        ' and ExtraText in the bottom half, in an 8.25 point sans-serif font. On a 40-pixel-high
        ' button each half is 20 pixels, and the second starts at Y 20.
        If Not String.IsNullOrEmpty(m_ExtraText) Then

            Dim rh As Rectangle = Me.ClientRectangle
            rh.Height /= 2
            DrawText(pevent.Graphics, rh)
            rh.Y += rh.Height
            Using f As New Font(FontFamily.GenericSansSerif, 8.25F, FontStyle.Regular)
                DrawText(pevent.Graphics,
                         rh,
                         f,
                         m_ExtraText,
                         True,
                         Me.TextAlign)
            End Using
        Else
            DrawText(pevent.Graphics, Me.ClientRectangle)
        End If

    End Sub

    ''' <summary>
    ''' Paints the background and hover states through the base Button with the caption suppressed,
    ''' then outlines the client area in m_BorderColor.
    ''' </summary>
    Protected Sub DrawBorderAndBackground(pevent As PaintEventArgs)

        ' The flag must be set before the base paint and cleared right after it. Otherwise the
        ' base would draw Text beneath this class's text, or DrawText would later read an empty
        ' caption.
        m_Painting = True
        MyBase.OnPaint(pevent)
        m_Painting = False
        Using pen As New Pen(m_BorderColor)
            Dim r As Rectangle = Me.ClientRectangle
            ' DrawRectangle covers width plus one pixels, so shrinking by one keeps the right and
            ' bottom edges inside the control; a 100 by 30 client area gives a 99 by 29 rectangle.
            r.Width -= 1
            r.Height -= 1
            pevent.Graphics.DrawRectangle(pen, r)
        End Using

    End Sub

    ''' <summary>
    ''' Main-caption path: draws Text in the control's Font and TextAlign with ClearType.
    ''' </summary>
    Protected Overridable Sub DrawText(g As Graphics, c As Rectangle)

        DrawText(g, c, Font, Text, True, TextAlign)

    End Sub

    ''' <summary>
    ''' Renders with GDI+ DrawString when UseCompatibleTextRendering is set, otherwise with GDI
    ''' TextRenderer. Both paths map the same ContentAlignment to a horizontal and a vertical
    ''' placement, wrap at words and draw in white.
    ''' </summary>
    Protected Sub DrawText(g As Graphics, c As Rectangle, f As Font, value As String, clearType As Boolean, align As ContentAlignment)

        If clearType Then
            g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        Else
            g.TextRenderingHint = TextRenderingHint.SingleBitPerPixelGridFit
        End If

        If UseCompatibleTextRendering Then
            Using helper As New StringFormat()

                Select Case align
                    Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                        helper.Alignment = StringAlignment.Center
                    Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                        helper.Alignment = StringAlignment.Near
                    ' Case Else covers the three Right alignments.
                    Case Else
                        helper.Alignment = StringAlignment.Far
                End Select

                Select Case align
                    Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                        helper.LineAlignment = StringAlignment.Center
                    Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                        helper.LineAlignment = StringAlignment.Far
                    ' Case Else covers the Top alignments, which take the near (top) edge.
                    Case Else
                        helper.LineAlignment = StringAlignment.Near
                End Select

                helper.Trimming = StringTrimming.Word

                g.DrawString(value, f, Brushes.White, New RectangleF(c.X, c.Y, c.Width, c.Height), helper)

            End Using

        Else

            Dim flags As TextFormatFlags = TextFormatFlags.Default
            Select Case align
                Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                    flags = flags Or TextFormatFlags.HorizontalCenter
                Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                    ' ORing with Default adds no bits; left and top are TextRenderer's defaults.
                    flags = flags Or TextFormatFlags.Default
                Case Else
                    flags = flags Or TextFormatFlags.Right
            End Select

            Select Case align
                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                    flags = flags Or TextFormatFlags.VerticalCenter
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    flags = flags Or TextFormatFlags.Bottom
                Case Else
                    flags = flags Or TextFormatFlags.Default
            End Select

            flags = flags Or TextFormatFlags.WordBreak

            TextRenderer.DrawText(g, value, f, c, Color.White, flags)

        End If

    End Sub

    Public Overrides Property Text As String
        Get
            If m_Painting Then
                Return ""
            Else
                Return MyBase.Text
            End If
        End Get
        Set(value As String)
            MyBase.Text = value
        End Set
    End Property

    Private m_ExtraText As String
    Public Property ExtraText As String
        Get
            Return m_ExtraText
        End Get
        Set(value As String)
            m_ExtraText = value
            ' Repaint, because OnPaint chooses between the single and split layouts from this
            ' value.
            Me.Invalidate()
        End Set
    End Property

    Protected m_BorderColor As Color

End Class

Class UIButtonValues
    Inherits UIButtonProperty

    Public Sub New(b As UIButton)
        MyBase.New(b)
    End Sub

    Public Property Text As String
        Get
            Return m_Button.Text
        End Get
        Set(value As String)
            m_Button.Text = value
        End Set
    End Property

    Public Property ExtraText As String
        Get
            Return m_Button.ExtraText
        End Get
        Set(value As String)
            m_Button.ExtraText = value
        End Set
    End Property

    Public Property Image As Image
        Get
            Return m_Button.Image
        End Get
        Set(value As Image)
            m_Button.Image = value
        End Set
    End Property

    ''' <summary>
    ''' Description and Heading hold nothing: reads return an empty string and writes are dropped.
    ''' </summary>
    Public Property Description As String
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property Heading As String
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property

End Class

Class UIButtonState
    Inherits UIButtonProperty

    Public Sub New(b As UIButton)
        MyBase.New(b)
    End Sub

    Public ReadOnly Property Content As UIButtonContent
        Get
            Return New UIButtonContent(m_Button)
        End Get
    End Property

    Public ReadOnly Property Back As UIButtonValues
        Get
            Return New UIButtonValues(m_Button)
        End Get
    End Property

End Class

Class UIButtonContent
    Inherits UIButtonProperty

    Public Sub New(b As UIButton)
        MyBase.New(b)
    End Sub

    Public ReadOnly Property ShortText As UIButtonShortText
        Get
            Return New UIButtonShortText(m_Button)
        End Get
    End Property

End Class

Class UIButtonShortText
    Inherits UIButtonProperty

    Public Sub New(b As UIButton)
        MyBase.New(b)
    End Sub

    Public Property Font As Font
        Get
            Return m_Button.Font
        End Get
        Set(value As Font)
            m_Button.Font = value
        End Set
    End Property

    Public Property Trim As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

End Class

''' <summary>
''' The palettes that the designers give UIButton.PaletteMode, which ignores the value.
''' </summary>
Enum PaletteMode
    [Default]
    Inherit
    Normal
    Standard
    Custom
    Social_Colorful
End Enum
