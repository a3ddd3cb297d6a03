''' <summary>
''' A Windows Forms control that shows one vMixDataSource's icon, entry count and connection state,
''' and lets the user toggle its connection. Events from the source are posted to the UI thread with
''' BeginInvoke, which updates the label and colours. Clicking the logo opens the source's own
''' dialog. The On/Off button connects and updates, or disconnects, while holding a lock on the
''' source.
''' </summary>
Public Class DataSourceWidget

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive the source's events once the constructor
    ''' assigns it.
    ''' </summary>
    Private WithEvents m_DataSource As vMixDataSource

    Public Sub New(ByVal d As vMixDataSource)

        ' Dieser Aufruf ist erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_DataSource = d
        pctLogo.SizeMode = PictureBoxSizeMode.StretchImage
        pctLogo.Image = m_DataSource.Icon
    End Sub

    Private Sub m_DataSource_DataChanged(sender As Object, e As EventArgs) Handles m_DataSource.DataChanged
        ' BeginInvoke queues the update on the UI thread without waiting, so the event can be
        ' raised from any thread.
        BeginInvoke(Sub()
                        lblStatus.Text = m_DataSource.Count
                    End Sub)
    End Sub

    Private Sub m_DataSource_StatusChanged(sender As Object, e As EventArgs) Handles m_DataSource.StatusChanged
        BeginInvoke(Sub()
                        ' Only the OK status counts as connected; every other status shows the red
                        ' disconnected look.
                        If m_DataSource.Status = calneRelDataSourceStatus.OK Then _Connected() Else _Disconnected()
                        lblStatus.Text = m_DataSource.Count
                    End Sub)
    End Sub

    Private Sub pctLogo_Click(sender As Object, e As EventArgs) Handles pctLogo.Click
        Try
            If Not m_DataSource Is Nothing Then m_DataSource.ShowDialog()
        Catch ex As Exception
            ShowError(ex, "Settings.Click")
        End Try
    End Sub

    Private Sub _Connected()
        ' The button names the action it will perform next, so a connected source shows "Off".
        cmdOnOff.Text = "Off"
        cmdOnOff.BackColor = Color.DarkGreen
        lblStatus.BackColor = Color.DarkGreen
    End Sub
    Private Sub _Disconnected()
        cmdOnOff.Text = "On"
        cmdOnOff.BackColor = Color.DarkRed
        lblStatus.BackColor = Color.DarkRed
    End Sub

    Private Sub cmdOnOff_Click(sender As Object, e As EventArgs) Handles cmdOnOff.Click
        ' Stays "Unknown" in the error label if the failure comes before the name is read.
        Dim name As String = "Unknown"
        Try
            If Not m_DataSource Is Nothing Then
                ' The continuous update is cancelled before the lock is taken.
                If m_DataSource.IsConnected Then m_DataSource.CancelUpdate() 'cancels continuous update
                SyncLock m_DataSource
                    name = m_DataSource.Name
                    If m_DataSource.IsConnected Then
                        m_DataSource.Disconnect()
                        _Disconnected()
                        WriteLog(LogType.Info, "Disconnected", name)
                    Else
                        Try
                            m_DataSource.Connect()
                            m_DataSource.Update()
                        Catch ex2 As Exception
                            ' A failed Connect or Update leaves the source disconnected, and the
                            ' rethrow skips _Connected so the UI stays red.
                            m_DataSource.Disconnect()
                            Throw
                        End Try
                        _Connected()
                        WriteLog(LogType.Info, "Connected: " & m_DataSource.Count & " new entries", name)
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            ShowError(ex, name & ".Connect")
        End Try
    End Sub
End Class
