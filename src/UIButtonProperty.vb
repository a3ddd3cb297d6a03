''' <summary>
''' Base for the button wrappers, holding the button they forward to.
''' </summary>
Class UIButtonProperty
    Protected m_Button As UIButton

    Public Sub New(b As UIButton)
        m_Button = b
    End Sub

End Class
