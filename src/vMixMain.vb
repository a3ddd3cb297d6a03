' Gathers chat and comment rows from several data sources, keeps a user-built queue of rows, and
' pushes a chosen row's fields into the selected title through the shared API object.
' LoadDataSources must run first, because almost every other member walks m_DataSources.
' GetAllData merges the queue with the items of connected sources, and the sorted and filtered
' variants build on it for display and for SendRecent. Send resolves each title field through the
' saved mappings, caches images as temp files, then sets everything inside one lock on API. The
' queue persists as XML in the settings, and each log entry is kept in memory and appended to a
' daily file.
Imports System.Configuration
Imports System.Web

Public Class vMixMain

    Public Shared Sessions As New Dictionary(Of String, vMixSession)
    Public Shared SelectedTitle As vMixInput
    ''' <summary>
    ''' Besides making calls, Send uses this object as its lock, so it must be set before any Send.
    ''' </summary>
    Public Shared API As vMixAPI
    ''' <summary>
    ''' LocalURL is built once from CurrentPort's starting value, so a later change to CurrentPort
    ''' does not reach it.
    ''' </summary>
    Public Shared CurrentPort As Integer = 8089
    Public Shared LocalURL As String = "http://127.0.0.1:" & CurrentPort

    ''' <summary>
    ''' Holds the IDs that SendRecent has sent since the last Repeat wipe, which lets it prefer rows
    ''' not shown lately.
    ''' </summary>
    Private Shared m_RecentIDs As New List(Of String)
    ''' <summary>
    ''' Holds every ID that SendRecent has sent; nothing here clears it, so a row counts as unsent
    ''' only once.
    ''' </summary>
    Private Shared m_SentIDs As New List(Of String)
    Private Shared m_DataSources As New List(Of vMixDataSource)
    ''' <summary>
    ''' Keyed by row ID. Every read and write in this class runs under SyncLock m_Queue.
    ''' </summary>
    Private Shared m_Queue As New Dictionary(Of String, vMixDataRow)
    ''' <summary>
    ''' This list also serves as the lock that serialises appends to the log file.
    ''' </summary>
    Private Shared m_Log As New List(Of LogEntry)
    ''' <summary>
    ''' Set only after Send reaches its end without an outer exception, so SendLast repeats the last
    ''' row that got through.
    ''' </summary>
    Private Shared m_Last As vMixDataRow

    ''' <summary>
    ''' The order of Add calls fixes the order used by name lookups, item-name lists, widgets and
    ''' updates. Calling this twice would add every source again.
    ''' </summary>
    Public Shared Sub LoadDataSources()

        m_DataSources.Add(New FacebookDataSource)
        m_DataSources.Add(New TwitchDataSource)
        m_DataSources.Add(New YouTubeDataSource)
        m_DataSources.Add(New IRCDataSource)
        m_DataSources.Add(New BlueskyDataSource)

        ' Exactly one of the Zoom and Demo sources is loaded.
        If ZoomDataSource.IsEnabled() Then
            'If zoom is enabled we replace the demo data source with a real zoom data source
            m_DataSources.Add(New ZoomDataSource)
        Else
            m_DataSources.Add(New DemoDataSource)
        End If

        ' The Affirmatron source is added when Shift is held during this call or once the clock
        ' passes a fixed date.
        If System.Windows.Forms.Control.ModifierKeys = Keys.Shift Or Now >= #3/31/2025# Then
            m_DataSources.Add(New AffirmatronDataSource)
        End If

    End Sub

    Public Shared Sub CloseDataSources()

        For Each d As vMixDataSource In m_DataSources
            d.Dispose()
        Next

    End Sub

    ''' <summary>
    ''' Returns the first source whose Name matches exactly, or Nothing; LoadQueue passes that
    ''' result straight into row constructors.
    ''' </summary>
    Public Shared Function GetDataSource(ByVal name As String) As vMixDataSource

        For Each d As vMixDataSource In m_DataSources
            If d.Name = name Then Return d
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Settings keys come from FormatItemName. For example, "Headline.Text" becomes "HeadlineText"
    ''' and is stored as "Mapping.HeadlineText" and "MappingFormat.HeadlineText". Unsaved names
    ''' default to the text name itself with the format "{0}".
    ''' </summary>
    Public Shared Property Mapping(ByVal textName As String) As vMixDataMapping
        Get

            Dim itemName As String = FormatItemName(textName)
            Dim dataName As String = SettingsHelper.GetSetting(My.Settings.MappingsXML, "Main", "Mapping." + itemName, textName)
            Dim dataFormat As String = SettingsHelper.GetSetting(My.Settings.MappingsXML, "Main", "MappingFormat." + itemName, "{0}")
            Return New vMixDataMapping(dataName, dataFormat)

        End Get

        Set(value As vMixDataMapping)

            Dim itemName As String = FormatItemName(textName)
            SettingsHelper.SetSetting(My.Settings.MappingsXML, "Main", "Mapping." + itemName, value.DataName)
            SettingsHelper.SetSetting(My.Settings.MappingsXML, "Main", "MappingFormat." + itemName, value.Format)
            ' Saved here, because the new XML reaches the setting only once SetSetting returns.
            My.Settings.Save()

        End Set
    End Property

    ''' <summary>
    ''' Keeps letters and digits, turns spaces into "-" and drops everything else, so "From Name"
    ''' becomes "From-Name". Names that differ only in punctuation therefore share one settings key.
    ''' </summary>
    Private Shared Function FormatItemName(name As String) As String

        If String.IsNullOrEmpty(name) Then Return ""

        Dim sz As New System.Text.StringBuilder
        For Each c As Char In name
            If Char.IsLetterOrDigit(c) Then
                sz.Append(c)
            ElseIf c = " " Then
                sz.Append("-")
            End If
        Next
        Return sz.ToString()

    End Function

    ''' <summary>
    ''' Starts with the five defaults, then adds each source's names in load order and skips any
    ''' name already present.
    ''' </summary>
    Public Shared Function GetAllItemNames() As String()

        Dim l As New List(Of String)
        l.AddRange(DefaultItemNames)

        For Each d As vMixDataSource In m_DataSources
            For Each name As String In d.ItemNames
                If Not l.Contains(name) Then l.Add(name)
            Next
        Next
        Return l.ToArray()

    End Function

    Private Shared Function DefaultItemNames() As String()
        Return {"Source", "FromPhoto", "FromName", "Message", "Created"}
    End Function

    ''' <summary>
    ''' Same merge as GetAllItemNames, but it takes each source's VisibleItemNames.
    ''' </summary>
    Public Shared Function GetAllVisibleItemNames() As String()

        Dim l As New List(Of String)
        l.AddRange(DefaultItemNames)

        For Each d As vMixDataSource In m_DataSources
            For Each name As String In d.VisibleItemNames
                If Not l.Contains(name) Then l.Add(name)
            Next
        Next
        Return l.ToArray()

    End Function

    ''' <summary>
    ''' Keeps the user's current choice if it is still offered. Otherwise it loads the saved mapping
    ''' with skipIfNone False, so a saved "None" still shows.
    ''' </summary>
    Public Shared Sub FillMappings(cbo As ComboBox, txt As TextBox, textName As String)

        Dim sel As String = cbo.SelectedItem

        cbo.Items.Clear()
        cbo.Items.Add("None")
        cbo.Items.Add("Blank")

        For Each name As String In GetAllItemNames()
            cbo.Items.Add(name)
            If name = sel Then cbo.SelectedItem = name
        Next

        If cbo.SelectedIndex = -1 And cbo.Items.Count > 0 Then
            ' Nothing here means the saved data name is empty, and the controls then fall back to
            ' "None" with "{0}".
            Dim m As vMixDataMapping = GetDataMapping(textName, False)
            If m IsNot Nothing Then
                cbo.SelectedItem = m.DataName
                ' A saved data name that is no longer among the item names shows as "None".
                If cbo.SelectedItem Is Nothing Then cbo.SelectedItem = "None"
                txt.Text = m.Format
            Else
                cbo.SelectedIndex = 0
                txt.Text = "{0}"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Queued rows come first and stay in the list even when their source is disconnected. Rows
    ''' from connected sources are added only if List.Contains, which goes through the row's Equals,
    ''' does not find them already.
    ''' </summary>
    Public Shared Function GetAllData(ByVal queuedOnly As Boolean) As List(Of vMixDataRow)

        Dim l As New List(Of vMixDataRow)
        'Always include everything already in the queue
        SyncLock m_Queue
            For Each s As vMixDataRow In m_Queue.Values
                l.Add(s)
            Next
        End SyncLock

        If Not queuedOnly Then
            For Each d As vMixDataSource In m_DataSources
                If d.IsConnected Then
                    For Each s As vMixDataRow In d.Items
                        If Not l.Contains(s) Then l.Add(s)
                    Next
                End If
            Next
        End If
        Return l

    End Function

    Public Shared Function GetAllDataSorted(ByVal queuedOnly As Boolean) As List(Of vMixDataRow)

        Dim l As List(Of vMixDataRow) = GetAllData(queuedOnly)
        l.Sort(New vMixDataRowComparer)
        Return l

    End Function

    Public Shared Function GetAllDataFiltered(ByVal filter As String, ByVal queuedOnly As Boolean) As vMixDataRow()

        Dim lst As List(Of vMixDataRow) = GetAllDataSorted(queuedOnly)
        ' "*" disables filtering. The loop runs backwards so that RemoveAt does not shift rows it
        ' has not yet checked.
        If filter <> "*" Then
            For i As Integer = lst.Count - 1 To 0 Step -1
                If Not lst.Item(i).Match(filter) Then lst.RemoveAt(i)
            Next
        End If
        Return lst.ToArray()

    End Function

    ''' <summary>
    ''' The whole lowered URL, extension included, is compared with "/" plus the lowered SourceName,
    ''' so a SourceName must itself end in ".png" to match.
    ''' </summary>
    Public Shared Function GetSourceImageFromURL(url As String) As Bitmap

        url = url.ToLower
        If url.EndsWith(".png") Then
            For Each d As vMixDataSource In m_DataSources
                If url = ("/" + d.SourceName.ToLower) Then Return d.Icon
            Next
        End If
        'Return Nothing if not found
        Return Nothing

    End Function

    ''' <summary>
    ''' Any ".jpg" request goes to the first Affirmatron source, which gets only the lowered file
    ''' name.
    ''' </summary>
    Public Shared Function GetJpegFromURL(url As String) As Byte()

        url = url.ToLower
        If url.EndsWith(".jpg") Then
            For Each d As vMixDataSource In m_DataSources
                If TypeOf d Is AffirmatronDataSource Then
                    Return CType(d, AffirmatronDataSource).GetJpeg(IO.Path.GetFileName(url))
                End If
            Next
        End If
        'Return Nothing if not found
        Return Nothing

    End Function

    Public Shared Sub SendLast()
        If m_Last IsNot Nothing Then Send(m_Last)
    End Sub

    ''' <summary>
    ''' Builds the lists of image and text assignments first and only then applies them under one
    ''' API lock, so the title is touched in a single batch. Any exception not caught inside is
    ''' logged as "Send", and m_Last is left unchanged.
    ''' </summary>
    Public Shared Sub Send(ByVal itm As vMixDataRow)

        Try

            If SelectedTitle Is Nothing Then Throw New vMixException("No Title Selected")

            Dim lstTexts As New List(Of String())
            Dim lstPictures As New List(Of String())
            Dim itms As String() = GetAllItemNames()

            ' The blank image is written to the temp folder once and reused by later sends and
            ' runs; it fills image fields that have no URL or whose download failed.
            Dim blank As String = System.IO.Path.GetTempPath() & "blank.png"
            If Not IO.File.Exists(blank) Then
                Using fs As New IO.FileStream(blank, System.IO.FileMode.Create)
                    My.Resources.blank.Save(fs, Imaging.ImageFormat.Png)
                End Using
            End If

            Dim txtNames() As String
            Dim imgNames() As String

            SyncLock API
                txtNames = SelectedTitle.GetTextNames()
                imgNames = SelectedTitle.GetImageNames()
            End SyncLock

            ' Image fields whose mapping is empty, or "None", are skipped. The inner loop only
            ' checks that the mapped data name is a known item name, and a blank mapping matches
            ' on the first pass.
            For Each imgName As String In imgNames
                Dim m As vMixDataMapping = GetDataMapping(imgName, True)
                If m IsNot Nothing Then
                    For Each itmName As String In itms
                        If itmName = m.DataName Or m.IsBlank Then
                            Dim url As String = itm.Item(m.DataName)
                            If Not String.IsNullOrEmpty(url) Then
                                Dim spl() As String = url.Split("?")
                                If spl.Length = 2 Then
                                    If spl(1).StartsWith("id=") Then
                                        url = spl(0) + "_" + spl(1)
                                    Else
                                        url = spl(0)
                                    End If
                                Else
                                    url = spl(0)
                                End If
                                'Clean up URL
                                Dim n As New System.Text.StringBuilder
                                For Each c As Char In url
                                    If Char.IsLetterOrDigit(c) Or c = "." Then n.Append(c)
                                Next
                                url = n.ToString()
                            End If
                            Dim pth As String = blank
                            If Not String.IsNullOrEmpty(url) Then
                                Try
                                    Dim idStr As String = ""
                                    If m.DataName = "Photo" Then
                                        idStr = CleanURL(itm.ID)
                                    End If
                                    ' Temp files are named by day, an optional row ID and the
                                    ' cleaned name, so the same image is downloaded at most once
                                    ' per day. Only "Photo" fields include the row ID.
                                    pth = IO.Path.GetTempPath() & Now.ToString("yyyyMMdd") & "_" & idStr & "_" & IO.Path.GetFileName(url)
                                    ' ".png" is appended because profile photos are converted to
                                    ' PNG below.
                                    If m.DataName = "FromPhoto" Then pth += ".png"
                                    If Not IO.File.Exists(pth) Then
                                        Dim b() As Byte = itm.DownloadImage(m.DataName)
                                        If m.DataName = "FromPhoto" Then b = ImageHelper.ScaleAndCenterImageToPNG(b)
                                        IO.File.WriteAllBytes(pth, b)
                                    End If
                                Catch ex As Exception
                                    ' A failed download is logged, and the field gets the blank
                                    ' image.
                                    WriteError(ex, "ImageDownload: " & pth)
                                    pth = blank
                                End Try
                            End If
                            ' Each mapped image field gets exactly one entry, and Exit For stops
                            ' further matches.
                            lstPictures.Add({imgName, pth})
                            Exit For
                        End If
                    Next
                End If
            Next

            ' Blank mappings clear the field. Other mappings format the cleaned value and pass it
            ' through StringHelper.Limit; with a format of "From: {0}" and a value "Ann", the text
            ' is "From: Ann". Fields whose data name is not a known item name get no entry and
            ' keep their current text.
            For Each txtName As String In txtNames
                Dim m As vMixDataMapping = GetDataMapping(txtName, True)
                If m IsNot Nothing Then
                    If m.IsBlank Then
                        lstTexts.Add({txtName, ""})
                    Else
                        For Each itmName As String In itms
                            If itmName = m.DataName Then
                                lstTexts.Add({txtName, StringHelper.Limit(String.Format(m.Format, StringHelper.Cleanup(itm.Item(m.DataName))))})
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next

            ' A single lock region keeps two concurrent sends from interleaving their field
            ' updates. A failure to pause rendering is ignored.
            SyncLock API

                Try
                    'pause render speeds up setting the values
                    API.PauseRender(SelectedTitle)
                Catch

                End Try

                ' Images are set before texts, and each failure is logged on its own so that the
                ' remaining fields are still set.
                For Each lst As String() In lstPictures
                    Try
                        API.SetImage(SelectedTitle, lst(0), lst(1))
                    Catch ex As Exception
                        WriteError(ex, "SetImage")
                    End Try
                Next

                For Each lst As String() In lstTexts
                    Try
                        ' Each text failure is logged on its own too, so render is still resumed.
                        API.SetText(SelectedTitle, lst(0), lst(1))
                    Catch ex As Exception
                        WriteError(ex, "SetText")
                    End Try
                Next

                ' Resume runs even after set failures, and its own failure is ignored.
                Try
                    API.ResumeRender(SelectedTitle)
                Catch ex As Exception

                End Try

                ' The stored overlay index is passed plus one, so a setting of 0 targets overlay
                ' 1. The 200 ms wait happens while holding the lock, which also delays any other
                ' Send.
                Try
                    'If we set to triggerOverlay setting then that is triggered here
                    If My.Settings.TriggerOverlay Then

                        'Wait 200ms for things to update
                        Threading.Thread.Sleep(200)
                        'Now trigger
                        API.OverlayInputIn(My.Settings.OverlayIndex + 1, SelectedTitle)

                    End If
                Catch ex As Exception
                    WriteError(ex, "OverlayInputIn")
                End Try

            End SyncLock

            m_Last = itm

            WriteLog(LogType.Info, "Sent: " & itm.Item("Message"), itm.Source.Name)

        Catch ex As Exception

            WriteError(ex, "Send")

        End Try

    End Sub

    ''' <summary>
    ''' Cuts a string to at most limit characters and passes Nothing through unchanged.
    ''' </summary>
    Private Shared Function LimitString(sz As String, limit As Integer) As String
        If sz IsNot Nothing AndAlso sz.Length > limit Then sz = sz.Substring(0, limit)
        Return sz
    End Function

    ''' <summary>
    ''' Uses the same filter as the URL cleanup in Send; for example, "a/b?c=1.2" becomes "abc1.2".
    ''' Nothing or an empty string is returned as is.
    ''' </summary>
    Private Shared Function CleanURL(url As String) As String
        If Not String.IsNullOrEmpty(url) Then
            'Keep only letters, digits and dots
            Dim sz As New System.Text.StringBuilder
            For Each c As Char In url
                If Char.IsLetterOrDigit(c) Or c = "." Then sz.Append(c)
            Next
            url = sz.ToString()
        End If
        Return url
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty data name, and also for "None" when skipIfNone is set. When the
    ''' field still has its default mapping, meaning the data name equals the field name, and the
    ''' name ends in ".Source", ".Text" or ".Fill.Bitmap", it retries with the short name.
    ''' "Headline.Text" splits into {"Headline","Text"} and takes "Headline", while
    ''' "Logo.Fill.Bitmap" takes "Logo" from three parts.
    ''' </summary>
    Private Shared Function GetDataMapping(ByVal textName As String, skipIfNone As Boolean) As vMixDataMapping

        Dim m As vMixDataMapping = Mapping(textName)
        'Ignore empty mappings
        If Not String.IsNullOrEmpty(m.DataName) AndAlso (Not m.IsNone Or Not skipIfNone) Then
            'Automagically give full text names to values when there is a short mapped name SourceName.Text -> SourceName
            If m.DataName = textName AndAlso (textName.EndsWith(".Source") Or textName.EndsWith(".Text") Or textName.EndsWith(".Fill.Bitmap")) Then
                Dim spl() As String = textName.Split(".")
                If textName.EndsWith(".Fill.Bitmap") Then
                    textName = spl(spl.Length - 3)
                Else
                    textName = spl(spl.Length - 2)
                End If
                m = Mapping(textName)
                If Not String.IsNullOrEmpty(m.DataName) AndAlso (Not m.IsNone Or Not skipIfNone) Then
                    Return m
                Else
                    Return Nothing
                End If
            Else
                Return m
            End If

        End If
        'Return null if no match found
        Return Nothing

    End Function

    ''' <summary>
    ''' Looks the row up by ID in the queue and in connected sources, and does nothing when it is
    ''' not found.
    ''' </summary>
    Public Shared Sub Send(id As String)
        Dim itm As vMixDataRow = GetItem(id)
        If itm IsNot Nothing Then Send(itm)
    End Sub

    ''' <summary>
    ''' Returns the first row with this ID from GetAllData, where queued rows are checked first.
    ''' </summary>
    Public Shared Function GetItem(id As String) As vMixDataRow
        For Each itm As vMixDataRow In GetAllData(False)
            If itm.ID = id Then Return itm
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' GetItem takes the m_Queue lock again on the same thread, which SyncLock allows. IDs not
    ''' found in the queue or in any connected source are ignored.
    ''' </summary>
    Public Shared Sub AddToQueue(id As String)
        SyncLock m_Queue
            If Not m_Queue.ContainsKey(id) Then
                Dim itm As vMixDataRow = GetItem(id)
                If itm IsNot Nothing Then m_Queue.Add(id, itm)
            End If
        End SyncLock
    End Sub

    Public Shared Sub RemoveFromQueue(id As String)
        SyncLock m_Queue
            If m_Queue.ContainsKey(id) Then m_Queue.Remove(id)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Each queued row writes its own node under "rows", and the XML replaces the saved queue
    ''' setting.
    ''' </summary>
    Public Shared Sub SaveQueue()

        Try
            Dim doc As New Xml.XmlDocument
            Dim nRows As Xml.XmlNode = doc.CreateElement("rows")
            SyncLock m_Queue
                For Each row As vMixDataRow In m_Queue.Values
                    row.SaveToNode(nRows)
                Next
            End SyncLock
            doc.AppendChild(nRows)
            My.Settings.QueueXML = doc.OuterXml
            My.Settings.Save()

        Catch ex As Exception
            WriteError(ex, "SaveQueue")
        End Try

    End Sub

    ''' <summary>
    ''' Rows are added with Dictionary.Add. A duplicate ID, whether in the XML or already queued,
    ''' throws and ends the load, leaving the rows added so far and logging "LoadQueue".
    ''' </summary>
    Public Shared Sub LoadQueue()

        Try
            If Not String.IsNullOrEmpty(My.Settings.QueueXML) Then
                Dim doc As New Xml.XmlDocument
                doc.LoadXml(My.Settings.QueueXML)
                SyncLock m_Queue
                    For Each n As Xml.XmlNode In doc.SelectNodes("rows/row")
                        Dim sourceNode As Xml.XmlNode = n.SelectSingleNode("source")
                        If sourceNode IsNot Nothing Then
                            Dim s As String = sourceNode.InnerText
                            Dim row As vMixDataRow = Nothing
                            ' Only Facebook, Bluesky, IRC, Demo, Twitch and ZoomChat rows are rebuilt.
                            ' Saved rows from any other source are skipped. GetDataSource returns
                            ' Nothing when that source isn't loaded.
                            Select Case s
                                Case "Facebook" : row = New FacebookDataRow(GetDataSource(s), n)
                                Case "Bluesky" : row = New BlueskyDataRow(GetDataSource(s), n)
                                Case "IRC", "Demo" : row = New vMixDataRow(GetDataSource(s), n)
                                Case "Twitch" : row = New TwitchDataRow(GetDataSource(s), n)
                                Case "ZoomChat" : row = New ZoomDataRow(GetDataSource(s), n)
                            End Select
                            If row IsNot Nothing Then
                                m_Queue.Add(row.ID, row)
                            End If
                        End If
                    Next
                    ' The count logged is the whole queue, including any rows that were present
                    ' before loading.
                    WriteLog(LogType.Data, "Loaded " & m_Queue.Count & " Saved Items Into Queue", "Queue")
                End SyncLock
            End If
        Catch ex As Exception
            WriteError(ex, "LoadQueue")
        End Try

    End Sub

    Public Shared Function Queued(ByVal id As String) As Boolean
        SyncLock m_Queue
            If m_Queue.ContainsKey(id) Then Return True
        End SyncLock
        'return false if not already in the queue
        Return False
    End Function

    ''' <summary>
    ''' Only the in-memory queue is cleared; the saved XML changes at the next SaveQueue.
    ''' </summary>
    Public Shared Sub ClearQueue()
        SyncLock m_Queue
            m_Queue.Clear()
        End SyncLock
        WriteLog(LogType.Info, "Queue Cleared", "lanviNix")
    End Sub

    ''' <summary>
    ''' Picks from the newest rotation rows in sorted order. First it takes the earliest row never
    ''' sent. Next it takes the last row not in the recent list. With Repeat on, it resends the last
    ''' row in the window and wipes the recent list. Example: rotation 3 with A, B, C, D all sent
    ''' once and A, B, C recent gives nothing from the first two passes, so Repeat sends C and the
    ''' recent list becomes just C.
    ''' </summary>
    Public Shared Sub SendRecent(rotation As Integer)

        Dim itms() As vMixDataRow = GetAllDataSorted(My.Settings.QueuedOnly).ToArray()
        If itms.Length > 0 Then
            ' The window is capped at the number of rows available.
            Dim l As Integer = Math.Min(itms.Length, rotation)
            Dim s As vMixDataRow = Nothing

            'Try to send unsent item first
            For i As Integer = 0 To l - 1
                Dim itm As vMixDataRow = itms(i)
                If Not m_SentIDs.Contains(itm.ID) Then
                    s = itm
                    Exit For
                End If
            Next

            If s Is Nothing Then
                'Try to send an item not sent recently
                For i As Integer = l - 1 To 0 Step -1
                    Dim itm As vMixDataRow = itms(i)
                    If Not m_RecentIDs.Contains(itm.ID) Then
                        s = itm
                        Exit For
                    End If
                Next
            End If

            If s Is Nothing AndAlso My.Settings.Repeat Then
                'Repeat last
                s = itms(l - 1)
                'Wipe recent IDs
                m_RecentIDs.Clear()
            End If

            If s IsNot Nothing Then
                'Add to recent
                If Not m_RecentIDs.Contains(s.ID) Then
                    m_RecentIDs.Add(s.ID)
                End If
                If Not m_SentIDs.Contains(s.ID) Then
                    m_SentIDs.Add(s.ID)
                End If

                Send(s)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Each source has either normal or fast updates, so Update and UpdateFast never refresh the
    ''' same source.
    ''' </summary>
    Public Shared Sub Update()

        For Each d As vMixDataSource In m_DataSources
            If Not d.IsFastUpdate Then Update(d)
        Next

    End Sub

    Public Shared Sub UpdateFast()

        For Each d As vMixDataSource In m_DataSources
            If d.IsFastUpdate Then Update(d)
        Next

    End Sub

    ''' <summary>
    ''' The new-entry count is the difference in d.Count before and after d.Update. Disconnected
    ''' sources are skipped, and errors are logged under the source's name.
    ''' </summary>
    Public Shared Sub Update(d As vMixDataSource)

        Try
            'Lock so only one update can occur at a time. This prevents the manual update and rotation update bumping into each other
            SyncLock d
                If d.IsConnected Then
                    Dim tot As Integer = d.Count
                    d.Update()
                    WriteLog(LogType.Info, "Update: " & d.Count - tot & " new entries, " & d.Count & " total", d.Name)
                End If
            End SyncLock
        Catch ex As Exception
            WriteError(ex, d.Name & ".Update")
        End Try

    End Sub

    ''' <summary>
    ''' Adds one widget per source in load order.
    ''' </summary>
    Public Shared Sub FillDataSources(f As FlowLayoutPanel)
        For Each d As vMixDataSource In m_DataSources
            Dim w As New DataSourceWidget(d)
            f.Controls.Add(w)
        Next
    End Sub

    ''' <summary>
    ''' Logs the error first, so it is recorded even while the message box is waiting.
    ''' </summary>
    Public Shared Sub ShowError(ex As Exception, source As String)
        WriteError(ex, source)
        MsgBox(ex.Message & vbCrLf & vbCrLf & "Source: " & source, MsgBoxStyle.Critical)
    End Sub

    Public Shared Sub WriteError(ex As Exception, source As String)
        WriteLog(LogType.Error, ex.Message, source)
    End Sub

    Public Shared Sub WriteLog(type As LogType, message As String, source As String)

        ' Logging failures are swallowed so that logging never throws into its caller. One file
        ' per day is appended under Documents\lanviNix, and the month name follows the current
        ' culture.
        Try
            ' The entry goes into memory before the file write, so it still appears in FillLog if
            ' the write fails.
            SyncLock m_Log
                Dim entry As New LogEntry(type, message, source)
                m_Log.Add(entry)
                'Write to file
                Dim pth As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\lanviNix"
                If Not IO.Directory.Exists(pth) Then IO.Directory.CreateDirectory(pth)
                Dim fls As String = pth & "\" & Now.ToString("dd MMMM yyyy") & ".log"
                My.Computer.FileSystem.WriteAllText(fls, entry.ToString() & vbCrLf, True)
            End SyncLock
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' The lock keeps the list stable while it is copied. EnsureVisible on each item leaves the
    ''' view scrolled to the newest entry, and entry types other than Info and Error show in blue.
    ''' </summary>
    Public Shared Sub FillLog(lst As ListView)

        SyncLock m_Log
            lst.Items.Clear()
            lst.BeginUpdate()
            For Each entry As LogEntry In m_Log
                Dim itm As ListViewItem = lst.Items.Add(entry.Time.ToString)
                itm.SubItems.Add(entry.Type.ToString)
                itm.SubItems.Add(entry.Source)
                itm.SubItems.Add(entry.Message)
                Select Case entry.Type
                    Case LogType.Info : itm.ForeColor = Color.DarkGreen
                    Case LogType.Error : itm.ForeColor = Color.DarkRed
                    Case Else : itm.ForeColor = Color.DarkBlue
                End Select
                itm.EnsureVisible()
            Next
            lst.EndUpdate()
        End SyncLock
    End Sub

End Class
