''' <summary>
''' Supplies a vMix data source of affirmation comments picked at random from a database embedded in
''' the program's resources. Connect builds that source once. After that, each Update on a source
''' with OK status adds a new row about half the time, newest first, with a photo URL under the
''' local web server's images path. GetJpeg answers those photo URLs by file name. The filter type
''' chosen in the settings dialog is saved as a setting and read back when the object is
''' constructed.
''' </summary>
Public Class AffirmatronDataSource
    Inherits vMixDataSource

    Private m_Source As AffirmatronSource
    Private m_ImageURL As String = ""
    Private m_Random As New Random
    Private m_Type As AffirmatronFilterType = AffirmatronFilterType.ShowAll

    Public Sub New()
        MyBase.New()

        m_ImageURL = vMixMain.LocalURL & "/images/"

        ' Restores the saved filter, with 0 as the default when no setting has been stored yet.
        m_Type = CInt(_GetSetting("Type", 0))

    End Sub


    Public Overrides Sub Connect()

        ' The source is built only on the first Connect, and later reconnects reuse it.
        If m_Source Is Nothing Then
            m_Source = New AffirmatronSource(My.Resources.database)
        End If

        MyBase.Connect()

    End Sub

    Public Overrides Sub ShowDialog()

        Using frm As New frmAffirmatronSettings

            frm.cboFilterType.Items.Add("Show All Comments")
            frm.cboFilterType.Items.Add("Show Only Unhinged Comments")
            frm.cboFilterType.Items.Add("Show Everything Except Unhinged Comments")

            ' The combo items are added in filter-type order, so the stored value can be used
            ' directly as the selected index.
            frm.cboFilterType.SelectedIndex = m_Type


            If frm.ShowDialog = DialogResult.OK Then

                If m_Type <> frm.cboFilterType.SelectedIndex Then
                    m_Type = frm.cboFilterType.SelectedIndex

                    _SetSetting("Type", m_Type)

                    ' Clearing drops rows picked under the old filter, so the comments shown match
                    ' the new one.
                    Me.Clear()

                End If

            End If

        End Using

    End Sub

    Public Overrides ReadOnly Property IsFastUpdate As Boolean
        Get
            Return True
        End Get
    End Property

    Private Sub _AddRow(szName As String, szPhoto As String, szMessage As String)

        ' Each row gets a fresh GUID as its key, so the same comment drawn twice still becomes two
        ' separate rows.
        Dim Row As New vMixDataRow(Me, Guid.NewGuid.ToString)

        Row.Item("FromName") = szName
        Row.Item("FromPhoto") = szPhoto
        Row.Item("Message") = szMessage
        Row.Item("Created") = Now

        ' Inserting at index 0 puts the newest comment first.
        Insert(0, Row)

    End Sub

    Public Overrides ReadOnly Property ItemNames As String()
        Get
            Return New String() {
                "FromName",
                "FromPhoto",
                "Message",
                "Created"
            }
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "AIffirmatron"
        End Get
    End Property

    Public Function GetJpeg(szFileName As String) As Byte()

        If m_Source IsNot Nothing Then
            ' The folder and extension are dropped, so a photo URL built in Update such as
            ' .../images/abc.jpg looks up "abc".
            Return m_Source.GetJpegByFilename(IO.Path.GetFileNameWithoutExtension(szFileName))
        End If

        Return Nothing

    End Function

    Public Overrides Sub Update()

        If Me.Status = calneRelDataSourceStatus.OK Then


            'just try to get a random Affirmatron entry OFTEN
            If m_Random.NextDouble > 0.5 Then

                Dim aff As AffirmatronComment

                aff = m_Source.GetRandomEntry(m_Type)

                _AddRow(aff.Name, m_ImageURL & aff.ImageFilename & ".jpg", aff.Comment)

            End If

            MyBase.Update()
        End If


    End Sub

    Public Overrides ReadOnly Property Icon As Bitmap
        Get
            Return My.Resources.affirmatron64
        End Get
    End Property


End Class
