' Main window that connects to a host API, keeps its title and overlay pickers in step with the
' host, runs a local web server and drives periodic data-source updates and sends. Load builds the
' API client from the saved address and picks a free port above the API port. It then starts the
' web server and the thread-pool timers: a 5 s poll for inputs and overlays, a slow (20 s) and
' fast (5 s) update pair, and a send timer. Each timer callback takes a non-blocking lock on its
' own timer object, so a tick that arrives while the previous one still runs is dropped rather
' than queued. Data fetched on timer threads is kept in fields and pushed to the controls through
' BeginInvoke, while the option controls write their values straight to user settings and save at
' once.
Imports System.Threading
Public Class frmmain

#Region "Declarations"

    ''' <summary>
    ''' Local web server, created in Load on the port found by _FindFreePort and disposed when the
    ''' form closes.
    ''' </summary>
    Private m_Web As WebServer

    ''' <summary>
    ''' Each timer is also the lock object inside its own callback, so the field must be assigned
    ''' before the timer is started with Change.
    ''' </summary>
    Private m_WebTimer As System.Threading.Timer
    Private m_UpdateTimer As System.Threading.Timer
    Private m_UpdateTimerFast As System.Threading.Timer
    Private m_SendTimer As System.Threading.Timer

    Private m_DataInterval As Integer = 0

    ''' <summary>
    ''' Assigned on timer threads under the API lock and read on the UI thread; while still Nothing,
    ''' the matching combo is left untouched.
    ''' </summary>
    Private m_Inputs() As vMixInput = Nothing
	Private m_Overlays() As vMixOverlay = Nothing
    ''' <summary>
    ''' Set true only at the end of a successful Load; the seconds, limit and rotation handlers
    ''' ignore changes before then, so filling the controls from settings neither writes back nor
    ''' rebuilds the send timer.
    ''' </summary>
    Private m_Startup As Boolean = False
    Private m_OK As Boolean = True

#End Region

#Region "calneRel"

    ''' <summary>
    ''' Runs every 5 s from the web timer. Any exception from fetching or filling is logged and
    ''' flips the status to not running, so the label always reflects the latest poll.
    ''' </summary>
    Private Sub _UpdateWeb()
        Try
            _FillInputs()
            _FillInputsUI()

            _FillOverlays()
            _FillOverlaysUI()

            _OnlineOffline(True)
        Catch ex As Exception
            WriteError(ex, "calneRel")
            _OnlineOffline(False)
        End Try
    End Sub

    ''' <summary>
    ''' TryEnter returns at once if an earlier tick still holds the lock; this tick is then skipped,
    ''' so a slow API call cannot pile up overlapping refreshes.
    ''' </summary>
    Private Sub _WebTimer()
        If Monitor.TryEnter(m_WebTimer) Then
            Try
                _UpdateWeb()
            Finally
                Monitor.Exit(m_WebTimer)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same skip-if-busy pattern, running the slow update path.
    ''' </summary>
    Private Sub _UpdateTimer()
        If Monitor.TryEnter(m_UpdateTimer) Then
            Try
                _UpdateDataSource(False)
            Finally
                Monitor.Exit(m_UpdateTimer)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the fast update path; it locks a different object, so fast and slow updates
    ''' can run at the same time.
    ''' </summary>
    Private Sub _UpdateTimerFast()
        If Monitor.TryEnter(m_UpdateTimerFast) Then
            Try
                _UpdateDataSource(True)
            Finally
                Monitor.Exit(m_UpdateTimerFast)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the automatic send.
    ''' </summary>
    Private Sub _SendTimer()
        If Monitor.TryEnter(m_SendTimer) Then
            Try
                _SendDataSource()
            Finally
                Monitor.Exit(m_SendTimer)
            End Try
        End If
    End Sub

    Private Sub _FillOverlaysUI()

        ' Called from timer threads; the call is reposted to the UI thread and this thread returns
        ' without waiting.
        If Me.InvokeRequired Then
            Me.BeginInvoke(Sub() _FillOverlaysUI())
            Return
        End If

        If m_Overlays IsNot Nothing Then

            cboOverlay.DisplayMember = "Name"
            ' The overlay list is rebuilt from scratch on every poll, which drops the current
            ' selection before it is restored below.
            cboOverlay.Items.Clear()
            For Each overlay In m_Overlays
                cboOverlay.Items.Add(overlay)
            Next
            ' Restores the saved overlay. Setting it raises cboOverlay_SelectedIndexChanged, which
            ' saves the same index back.
            ' An index the host no longer has leaves no overlay selected.
            If My.Settings.OverlayIndex < cboOverlay.Items.Count Then cboOverlay.SelectedIndex = My.Settings.OverlayIndex
        End If

    End Sub

    Private Sub _FillOverlays()

        ' The API object is shared with other timer threads; the lock keeps calls through it from
        ' overlapping, and the field is replaced by the new array rather than edited in place.
        SyncLock API
            m_Overlays = API.GetOverlays
        End SyncLock

    End Sub

	Private Sub _FillInputs()
		SyncLock API
			m_Inputs = API.GetInputs
		End SyncLock

	End Sub

	''' <summary>
	''' Unlike the overlay combo, the title combo is updated in place so its selection survives
	''' polls: new title inputs are appended, vanished ones removed, and the first item is selected
	''' if nothing is.
	''' </summary>
	Private Sub _FillInputsUI()

		If Me.InvokeRequired Then
			Me.BeginInvoke(Sub() _FillInputsUI())
			Return
		End If

		If m_Inputs IsNot Nothing Then

			cboTitle.DisplayMember = "Title"
			For Each Input As vMixInput In m_Inputs

				' Only inputs of type Xaml or GT are offered as titles; items are matched by Key,
				' so an input already listed is never added twice.
				If Input.Type = "Xaml" Or Input.Type = "GT" Then
					Dim found As Boolean = False
					For Each item As vMixInput In cboTitle.Items
						If item.Key = Input.Key Then
							found = True
							Exit For
						End If
					Next

					If Not found Then
						cboTitle.Items.Add(Input)
						' The saved title is matched by Title text; selecting it raises
						' cboTitle_SelectedIndexChanged, which sets SelectedTitle and saves the
						' same name back.
						If Input.Title = My.Settings.SelectedTitle Then
							cboTitle.SelectedIndex = cboTitle.Items.Count - 1
						End If
					End If
				End If

			Next

            ' Walks backwards so RemoveAt cannot shift items not yet checked. Example: items A, B,
            ' C with C gone from the host; i = 2 removes C, then i = 1 and 0 still find B and A in
            ' place. This pass compares Key only, not Type.
            For i As Integer = cboTitle.Items.Count - 1 To 0 Step -1
                Dim item As vMixInput = cboTitle.Items(i)
                Dim found As Boolean = False
                For Each Input As vMixInput In m_Inputs
                    If Input.Key = item.Key Then
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then
                    cboTitle.Items.RemoveAt(i)
                End If
            Next

            ' When the saved title was never found, the first title is chosen, and through the
            ' change handler it becomes the saved title.
            If cboTitle.SelectedIndex = -1 Then
				If cboTitle.Items.Count > 0 Then
					cboTitle.SelectedIndex = 0
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Marshalled to the UI thread like the fill methods, since it is called from the web timer.
	''' </summary>
	Private Sub _OnlineOffline(online As Boolean)
		If Me.InvokeRequired Then
            Me.BeginInvoke(Sub() _OnlineOffline(online))
            Return
        End If

        If online Then
            lblvMixStatus.Text = "Connected"
            pvMix.BackColor = Color.DarkGreen

        Else
            lblvMixStatus.Text = "Not Running"
            pvMix.BackColor = Color.DarkRed
        End If
    End Sub

#End Region

#Region "Windows"

    ''' <summary>
    ''' Disposes the web server, closes the data sources, then disposes the four timers; any
    ''' exception is swallowed so closing still completes.
    ''' </summary>
    Private Sub frmmain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If m_Web IsNot Nothing Then
                m_Web.Dispose()
            End If

            CloseDataSources()

            If m_WebTimer IsNot Nothing Then
                m_WebTimer.Dispose()
            End If

            If m_UpdateTimer IsNot Nothing Then
                m_UpdateTimer.Dispose()
            End If

            If m_UpdateTimerFast IsNot Nothing Then
                m_UpdateTimerFast.Dispose()
            End If

            If m_SendTimer IsNot Nothing Then
                m_SendTimer.Dispose()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Disposing first keeps a second call from leaving two web timers polling at once.
    ''' </summary>
    Private Sub _CreateWebTimer()
        If m_WebTimer IsNot Nothing Then
            m_WebTimer.Dispose()
        End If
        ' Started once the field is set, because _WebTimer locks on it.
        m_WebTimer = New System.Threading.Timer(AddressOf _WebTimer, Nothing, Timeout.InfiniteTimeSpan, Timeout.InfiniteTimeSpan)
        ' First poll runs immediately, then every 5 s.
        m_WebTimer.Change(TimeSpan.FromSeconds(0), TimeSpan.FromSeconds(5))
    End Sub

    ''' <summary>
    ''' Unlike the other timer builders, an existing send timer is reused and only rescheduled, so
    ''' its lock object stays the same. A due time of 0 means every call, including each valid edit
    ''' of the seconds box, sends at once. Example: AutoSeconds 15 sends now and every 15 s; 0 or -5
    ''' gives every 20 s.
    ''' </summary>
    Private Sub _CreateSendTimer()
        Dim seconds As Integer = My.Settings.AutoSeconds
        ' A value of 0 or less means no interval was set, so a 20 s period is used instead.
        If seconds <= 0 Then
            seconds = 20
        End If

        If m_SendTimer Is Nothing Then
            m_SendTimer = New System.Threading.Timer(AddressOf _SendTimer, Nothing, Timeout.InfiniteTimeSpan, Timeout.InfiniteTimeSpan)
        End If
        m_SendTimer.Change(TimeSpan.FromSeconds(0), TimeSpan.FromSeconds(seconds))

    End Sub

    Private Sub _CreateUpdateTimer()
        If m_UpdateTimer IsNot Nothing Then
            m_UpdateTimer.Dispose()
        End If

        If m_UpdateTimerFast IsNot Nothing Then
            m_UpdateTimerFast.Dispose()
        End If
        ' The slow timer also saves the queue every 20 s; the fast one runs every 5 s. Both fire
        ' immediately once their fields are set.
        m_UpdateTimer = New System.Threading.Timer(AddressOf _UpdateTimer, Nothing, Timeout.InfiniteTimeSpan, Timeout.InfiniteTimeSpan)
        m_UpdateTimerFast = New System.Threading.Timer(AddressOf _UpdateTimerFast, Nothing, Timeout.InfiniteTimeSpan, Timeout.InfiniteTimeSpan)
        m_UpdateTimer.Change(TimeSpan.FromSeconds(0), TimeSpan.FromSeconds(20))
        m_UpdateTimerFast.Change(TimeSpan.FromSeconds(0), TimeSpan.FromSeconds(5))
    End Sub


    ''' <summary>
    ''' Only a close started by the user asks for confirmation; closes for any other reason pass
    ''' straight through.
    ''' </summary>
    Private Sub frmmain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                If MsgBox("Are you sure you wish to close calneRel Social?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                    e.Cancel = True
                End If
        End Select
    End Sub


    ''' <summary>
    ''' TLS 1.3 is tried first; if that assignment throws, TLS 1.0 to 1.2 are set instead, and if
    ''' that fails too the existing protocol setting stays as it was.
    ''' </summary>
    Private Sub ConfigureSSL()
        Try
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls13

        Catch e1 As Exception

            Try
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls _
                                                                Or System.Net.SecurityProtocolType.Tls11 _
                                                                Or System.Net.SecurityProtocolType.Tls12

            Catch e2 As Exception

            End Try

        End Try
    End Sub

    Private Sub frmmain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Raises the minimum worker threads to 100, so the thread pool that runs every timer
            ' callback can start new threads without its usual ramp-up delay.
            ThreadPool.SetMinThreads(100, 10)

            ConfigureSSL()

            Me.Text = "calneRel Social " & My.Application.Info.Version.ToString

            WebHelper.ConfigureWebBrowserFeatures()
            SettingsHelper.UpgradeAndRepair()

            ' /* calneRel Setup
            Dim vMixuri As Uri = New Uri(My.Settings.calneRelAPI)
            API = New vMixAPI(vMixuri)
            ' The search starts one above the API's own port. Example: an API on port 8088 makes
            ' the search cover 8089 to 8189.
            CurrentPort = _FindFreePort(vMixuri.Port + 1)
            LocalURL = "http://127.0.0.1:" & CurrentPort
            ' Order matters here: the port must be known before the web server is built, and the
            ' timers start only after the data sources and queue are loaded.
            LoadDataSources()
            LoadQueue()

            m_Web = New WebServer(CurrentPort)
            txtURL.Text = m_Web.GetURL

            FillDataSources(fDataSources)

            _CreateWebTimer()
            _CreateSendTimer()
            _CreateUpdateTimer()


            ' Setting these controls raises their change handlers; the checkbox handlers just
            ' resave the same values, while the text and rotation handlers are held off by
            ' m_Startup.
            chkOverlay.Checked = My.Settings.TriggerOverlay

            chkAuto.Checked = My.Settings.AutoSend
            txtSeconds.Text = My.Settings.AutoSeconds
            cboRotation.SelectedItem = My.Settings.AutoRotation.ToString

            chkQueuedOnly.Checked = My.Settings.QueuedOnly
            chkLimitText.Checked = My.Settings.LimitText
            txtLimitText.Text = My.Settings.LimitTextCharacters
            chkRepeat.Checked = My.Settings.Repeat

            _CheckWidth()
            _CenterOptions()

            m_Startup = True
        Catch ex As Exception
            ' Any failure during start-up shows the error and then ends the process at once
            ' through End.
            ShowError(ex, "Load")
            End
        End Try
    End Sub

    Private Sub _CenterOptions()
        Dim pWidth As Integer = pOptions.Width
        Dim formWidth As Integer = Me.Width
        ' Dividing with / gives a Double that VB rounds back to Integer on assignment. Example:
        ' form 900 and panel 601 wide gives 149.5, stored as 150.
        pOptions.Left = (formWidth - pWidth) / 2
    End Sub

    ''' <summary>
    ''' Widens the form so the rightmost data-source control plus a DPI-scaled margin fits, shifting
    ''' it left by half the growth to stay centred. Example with the margin scaled to 12: form 800
    ''' wide and rightmost edge 818 give maxRight 830, adjust 30, width 830, Left moved 15 left. The
    ''' form is never shrunk, and errors are ignored.
    ''' </summary>
    Private Sub _CheckWidth()
        Try
            Dim maxRight As Integer = 0
            For Each ctrl As Control In fDataSources.Controls
                If ctrl.Right > maxRight Then
                    maxRight = ctrl.Right
                End If
            Next

            maxRight = maxRight + DPIHelper.ScaleWidth(12)

            If maxRight > Me.Width Then
                Dim adjust As Integer = maxRight - Me.Width

                Me.Width = Me.Width + adjust
                Me.Left = Me.Left - (adjust / 2)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Binds a listener on all interfaces to each port from startPort to startPort + 100, 101 ports
    ''' in all, and returns the first that starts. If every attempt throws, startPort is returned
    ''' unchanged.
    ''' </summary>
    Private Function _FindFreePort(startPort As Integer) As Integer
        Dim port As Integer = startPort
        For checkport = port To startPort + 100
            Try
                'check if port is available to use
                Dim l As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, checkport)
                l.Start()
                l.Stop()
                Return checkport
            Catch
            End Try
        Next
        Return startPort
    End Function
#End Region

#Region "DataSources"

    ''' <summary>
    ''' Refills each mapping row on the edit form, relying on the row layout from _AddMappingRow:
    ''' child 1 is the combo, child 2 the text box, and the combo's Tag holds the field name.
    ''' </summary>
    Private Sub _FillMappings()
        For Each ctrl As Control In frmEditMappings.pMappings.Controls

            If TypeOf ctrl Is Panel Then
                Dim pnl As Panel = ctrl
                Dim cbo As ComboBox = pnl.Controls(1)
                Dim txt As TextBox = pnl.Controls(2)

                FillMappings(cbo, txt, cbo.Tag)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Exceptions are logged and not rethrown, so the calling timer keeps ticking.
    ''' </summary>
    Private Sub _UpdateDataSource(fast As Boolean)
        Try
            If fast Then
                UpdateFast()

            Else
                ' The slow path also saves the queue. Exceptions are logged, not thrown, so the timer
                ' keeps ticking.
                vMixMain.Update()
                SaveQueue()
            End If

        Catch ex As Exception
            WriteError(ex, "UpdateDataSource")
        End Try
    End Sub

    ''' <summary>
    ''' Sends only while auto-send is on, passing the rotation setting; any exception is swallowed,
    ''' so a failed send simply waits for the next tick.
    ''' </summary>
    Private Sub _SendDataSource()

        Try
            If My.Settings.AutoSend Then
                SendRecent(My.Settings.AutoRotation)
            End If

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Runs both on a user choice and when _FillInputsUI sets the index. A cleared selection sets
    ''' SelectedTitle to Nothing but leaves the saved name untouched.
    ''' </summary>
    Private Sub cboTitle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTitle.SelectedIndexChanged
        SelectedTitle = cboTitle.SelectedItem
        If SelectedTitle IsNot Nothing Then
            My.Settings.SelectedTitle = SelectedTitle.Title
            My.Settings.Save()
        End If
    End Sub


	Private Sub cboOverlay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOverlay.SelectedIndexChanged
		My.Settings.OverlayIndex = cboOverlay.SelectedIndex
		My.Settings.Save()
    End Sub

	''' <summary>
	''' The overlay combo is enabled only while overlay triggering is on.
	''' </summary>
	Private Sub chkOverlay_CheckedChanged(sender As Object, e As EventArgs) Handles chkOverlay.CheckedChanged

		If chkOverlay.Checked Then
			cboOverlay.Enabled = True

			My.Settings.TriggerOverlay = True
			My.Settings.Save()
		Else
			cboOverlay.Enabled = False

            My.Settings.TriggerOverlay = False
            My.Settings.Save()

        End If

	End Sub

    Private Sub chkQueuedOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkQueuedOnly.CheckedChanged
        My.Settings.QueuedOnly = chkQueuedOnly.Checked
        My.Settings.Save()
    End Sub

    Private Sub chkRepeat_CheckedChanged(sender As Object, e As EventArgs) Handles chkRepeat.CheckedChanged
        My.Settings.Repeat = chkRepeat.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Seconds and rotation are editable only while auto-send is on; the send timer keeps running
    ''' either way, and _SendDataSource checks the setting on each tick.
    ''' </summary>
    Private Sub chkAuto_CheckedChanged(sender As Object, e As EventArgs) Handles chkAuto.CheckedChanged
        If chkAuto.Checked Then
            txtSeconds.Enabled = True
            cboRotation.Enabled = True

            My.Settings.AutoSend = True
            My.Settings.Save()
        Else
            txtSeconds.Enabled = False
            cboRotation.Enabled = False

            My.Settings.AutoSend = False
            My.Settings.Save()

        End If
    End Sub

    ''' <summary>
    ''' TryParse writes straight into the AutoSeconds setting; on a valid number the send timer is
    ''' rescheduled, which sends at once, and the setting is saved.
    ''' </summary>
    Private Sub txtSeconds_TextChanged(sender As Object, e As EventArgs) Handles txtSeconds.TextChanged
        If m_Startup Then
            If Integer.TryParse(txtSeconds.Text, My.Settings.AutoSeconds) Then
                _CreateSendTimer()
                My.Settings.Save()

            End If
        End If
    End Sub

    Private Sub txtLimitText_TextChanged(sender As Object, e As EventArgs) Handles txtLimitText.TextChanged
        If m_Startup Then
            ' Same pattern for the character limit, with no timer involved.
            If Integer.TryParse(txtLimitText.Text, My.Settings.LimitTextCharacters) Then
                My.Settings.Save()
            End If
        End If
    End Sub

    Private Sub chkLimitText_CheckedChanged(sender As Object, e As EventArgs) Handles chkLimitText.CheckedChanged
        My.Settings.LimitText = chkLimitText.Checked
        My.Settings.Save()
    End Sub

    Private Sub cmdURL_Click(sender As Object, e As EventArgs) Handles cmdURL.Click
        Try
            ' Opens the web server address shown in the box with the shell's default handler.
            Process.Start(txtURL.Text)

        Catch ex As Exception
            ShowError(ex, "URL_Click")
        End Try

    End Sub

    Private Sub cboRotation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboRotation.SelectedIndexChanged
        If m_Startup Then
            ' The rotation items are strings and are parsed into the integer setting.
            If Integer.TryParse(cboRotation.SelectedItem, My.Settings.AutoRotation) Then
                My.Settings.Save()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Resends the last item; cmdMappings_Click also calls this after mappings are saved.
    ''' </summary>
    Private Sub cmdRefresh_Click(sender As Object, e As EventArgs) Handles cmdRefresh.Click
        Try
            SendLast()
        Catch ex As Exception
            ShowError(ex, "Refresh")
        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            Process.Start("https://www.product.example/social/help")
        Catch ex As Exception
            ShowError(ex, "Help")
        End Try
    End Sub

    Private Sub cmdViewLog_Click(sender As Object, e As EventArgs) Handles cmdViewLog.Click
        frmLog.Show()
    End Sub

    ''' <summary>
    ''' Builds one row: the label at index 0 shows the field name, the combo at index 1 carries the
    ''' name in Tag, and the text box at index 2 defaults to {0}. _UpdateMapping and _FillMappings
    ''' index into this add order. Image rows get a disabled text box. Layout: label from 0 to 160,
    ''' combo from 180 to 280, text box from 282 to 402.
    ''' </summary>
    Private Sub _AddMappingRow(pMappings As FlowLayoutPanel, textName As String, image As Boolean)

        Dim pnl As New Panel
        pnl.Width = pMappings.Width - 30
        pnl.Height = 30

        Dim lbl As New Label
        lbl.Width = 160
        lbl.Text = textName
        lbl.TextAlign = ContentAlignment.MiddleLeft
        pnl.Controls.Add(lbl)

        Dim cbo As New ComboBox
        cbo.Width = 100
        cbo.Left = 180
        cbo.DropDownStyle = ComboBoxStyle.DropDownList
        cbo.Tag = textName
        pnl.Controls.Add(cbo)

        Dim txt As New TextBox
        txt.Width = 120
        txt.Left = cbo.Right + 2
        txt.Text = "{0}"
        txt.Enabled = Not image
        pnl.Controls.Add(txt)


        FillMappings(cbo, txt, textName)

        pMappings.Controls.Add(pnl)
        ' The flow break puts each row on its own line.
        pMappings.SetFlowBreak(pnl, True)

    End Sub

    ''' <summary>
    ''' Takes a row's combo: its parent panel supplies the text box and its Tag the field name. The
    ''' mapping for that field is replaced with the chosen source name and the text box's value, and
    ''' Nothing is ignored.
    ''' </summary>
    Private Sub _UpdateMapping(o As Control)
        If o IsNot Nothing Then
            Dim cboMapping As ComboBox = o.Parent.Controls(1)
            Dim inputName As String = cboMapping.Tag
            Dim selectedName As String = cboMapping.SelectedItem
            Dim txtValue As TextBox = cboMapping.Parent.Controls(2)

            Mapping(inputName) = New vMixDataMapping(selectedName, txtValue.Text)
        End If
    End Sub

    ''' <summary>
    ''' Needs a selected title; otherwise the thrown exception is shown as the error message. Text
    ''' fields are listed before image fields, and mappings change only when the dialog returns OK,
    ''' after which the output is resent.
    ''' </summary>
    Private Sub cmdMappings_Click(sender As Object, e As EventArgs) Handles cmdMappings.Click
        Try
            If SelectedTitle Is Nothing Then
                Throw New vMixException("Please select a Title first")
            End If

            Dim frmEdit As New frmEditMappings
            With frmEdit
                .pMappings.Controls.Clear()

                For Each textName As String In SelectedTitle.GetTextNames
                    _AddMappingRow(.pMappings, textName, False)
                Next

                For Each imageName As String In SelectedTitle.GetImageNames
                    _AddMappingRow(.pMappings, imageName, True)
                Next

                If frmEdit.ShowDialog() = DialogResult.OK Then
                    For Each cbo As Control In .pMappings.Controls
                        ' Each loop item is a row panel; its child 1 is the combo passed on.
                        _UpdateMapping(cbo.Controls(1))
                    Next
                    cmdRefresh_Click(cmdRefresh, New EventArgs())
                End If
            End With
        Catch ex As Exception
            ShowError(ex, "Mappings")
        End Try

    End Sub
#End Region

End Class
