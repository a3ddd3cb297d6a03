''' <summary>
''' Shows frmWait with the given message from construction until Dispose; Update forces an immediate
''' paint, and a flag makes repeated Dispose calls close it once.
''' </summary>
Friend Class Wait
    Implements IDisposable

    Private m_Form As frmWait = New frmWait
    Public Sub New(message As String)
        m_Form.lblWaitMessage.Text = message
        m_Form.Show()
        m_Form.Update()
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Me.disposedValue Then
            m_Form.Close()
            Me.disposedValue = True
        End If
    End Sub
#End Region
End Class
