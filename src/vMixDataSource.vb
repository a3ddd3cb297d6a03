Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Xml

''' <summary>
''' Base of every data source. Rows are kept newest first; timers insert them while the web server
''' reads them, so every access to the list takes its lock.
''' </summary>
Public Class vMixDataSource
    Implements IDisposable

    Public Event DataChanged(sender As Object, e As EventArgs)
    Public Event StatusChanged(sender As Object, e As EventArgs)

    Private m_Items As New List(Of vMixDataRow)
    Private m_Status As calneRelDataSourceStatus = calneRelDataSourceStatus.Not_Connected

    Public Overridable ReadOnly Property Name As String
        Get
            Return Me.GetType.Name
        End Get
    End Property

    Public Overridable ReadOnly Property Icon As Bitmap
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property Source As Bitmap
        Get
            Return Icon
        End Get
    End Property

    ''' <summary>
    ''' The file name under which the web server serves this source's logo.
    ''' </summary>
    Public Overridable ReadOnly Property SourceName As String
        Get
            Return Name & ".png"
        End Get
    End Property

    Public Overridable ReadOnly Property ItemNames As String()
        Get
            Return New String() {}
        End Get
    End Property

    Public Overridable ReadOnly Property VisibleItemNames As String()
        Get
            Return ItemNames
        End Get
    End Property

    Public Overridable ReadOnly Property IsFastUpdate As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A copy of the rows, newest first.
    ''' </summary>
    Public ReadOnly Property Items As vMixDataRow()
        Get
            SyncLock m_Items
                Return m_Items.ToArray()
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            SyncLock m_Items
                Return m_Items.Count
            End SyncLock
        End Get
    End Property

    Public Sub Insert(index As Integer, row As vMixDataRow)
        SyncLock m_Items
            m_Items.Insert(index, row)
        End SyncLock
    End Sub

    Public Sub Clear()
        SyncLock m_Items
            m_Items.Clear()
        End SyncLock
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    Public Function Exists(id As String) As Boolean
        SyncLock m_Items
            For Each r As vMixDataRow In m_Items
                If r.ID = id Then Return True
            Next
        End SyncLock
        Return False
    End Function

    Public ReadOnly Property Status As calneRelDataSourceStatus
        Get
            Return m_Status
        End Get
    End Property

    Public Sub SetStatus(status As calneRelDataSourceStatus)
        m_Status = status
        RaiseEvent StatusChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' A failed update leaves the source connected; Connect_Error and Not_Connected do not.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            Return m_Status = calneRelDataSourceStatus.OK Or m_Status = calneRelDataSourceStatus.Update_Error
        End Get
    End Property

    Public Overridable Sub Connect()
        SetStatus(calneRelDataSourceStatus.OK)
    End Sub

    Public Overridable Sub Disconnect()
        SetStatus(calneRelDataSourceStatus.Not_Connected)
    End Sub

    Public Overridable Sub Update()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
        SetStatus(calneRelDataSourceStatus.OK)
    End Sub

    Public Overridable Sub CancelUpdate()
    End Sub

    ''' <summary>
    ''' The generic settings dialog: a label and a text box for each entry of _GetDialogCredentials.
    ''' </summary>
    Public Overridable Sub ShowDialog()
        Dim c As NameValueCollection = _GetDialogCredentials()
        Using frm As New frmDataSourceSettings
            frm.Text = Name & " Settings"
            For Each key As String In c.AllKeys
                Dim lbl As New Label With {.Text = key, .Width = 120, .TextAlign = ContentAlignment.MiddleLeft}
                Dim txt As New TextBox With {.Text = c(key), .Width = 400, .Tag = key}
                frm.pSettings.Controls.Add(lbl)
                frm.pSettings.Controls.Add(txt)
                frm.pSettings.SetFlowBreak(txt, True)
            Next
            If frm.ShowDialog() = DialogResult.OK Then
                For Each ctrl As Control In frm.pSettings.Controls
                    If TypeOf ctrl Is TextBox Then _SetSetting(ctrl.Tag, ctrl.Text)
                Next
            End If
        End Using
    End Sub

    Protected Overridable Function _GetDialogCredentials() As NameValueCollection
        Return New NameValueCollection
    End Function

    Protected Function _GetSetting(settingName As String, defaultValue As String) As String
        Return SettingsHelper.GetSetting(My.Settings.DataSourcesXML, Name, settingName, defaultValue)
    End Function

    Protected Sub _SetSetting(settingName As String, value As String)
        SettingsHelper.SetSetting(My.Settings.DataSourcesXML, Name, settingName, value)
        ' Saved here, because the new XML reaches the setting only once SetSetting returns.
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Throws with the API's message when the reply converted from JSON holds an error object.
    ''' </summary>
    Protected Sub ParseJSONError(x As XmlDocument)
        Dim e As XmlNode = x.SelectSingleNode("root/error")
        If e IsNot Nothing Then
            ' Most APIs nest the message in the error object; some put it beside it.
            Dim m As XmlNode = If(e.SelectSingleNode("message"), x.SelectSingleNode("root/message"))
            If m IsNot Nothing Then Throw New vMixException(m.InnerText)
            Throw New vMixException(e.InnerText)
        End If
    End Sub

    ''' <summary>
    ''' Throws with the message of an error reply's JSON body. Returns when there is none, so the
    ''' caller rethrows the original exception.
    ''' </summary>
    Protected Sub ParseWebException(ex As WebException)
        If ex.Response Is Nothing Then Return
        Dim body As String
        Using sr As New StreamReader(ex.Response.GetResponseStream())
            body = sr.ReadToEnd()
        End Using
        Dim x As XmlDocument
        Try
            x = JSON.ConvertToXML(body)
        Catch
            Return
        End Try
        ParseJSONError(x)
    End Sub

    Protected Overridable Sub _DisposeManaged()
    End Sub

    Private m_Disposed As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then _DisposeManaged()
        m_Disposed = True
    End Sub

End Class
