''' <summary>
''' Generates a synthetic feed for demonstration. Each Update call while Status is OK prepends one
''' generated row and then runs the base update. A row gets a numbered name, fixed photo links and
''' message text, and the current time. ItemNames exposes only three of the five fields the row
''' sets.
''' </summary>
Public Class DemoDataSource
    Inherits vMixDataSource

    ''' <summary>
    ''' Incremented before use, so the first row is named Name1; it is never reset.
    ''' </summary>
    Dim m_Index As Integer = 0

    Private Sub _AddRow()
        m_Index += 1
        Dim row As New vMixDataRow(Me, Guid.NewGuid().ToString())
        row.Item("FromName") = "Name" & m_Index
        row.Item("FromPhoto") = "https://media.demo.example/social/demo/profile.png"
        row.Item("Message") = "Lorem ipsum dolor sit amet, consectetur adipiscing elit. Phasellus tempor urna at eros laoreet scelerisque. "
        row.Item("Created") = Now
        row.Item("Photo") = "https://media.demo.example/social/demo/photo.jpg"
        ' Inserting at index 0 keeps the newest row first.
        Me.Insert(0, row)
    End Sub

    Public Overrides ReadOnly Property ItemNames As String()
        Get
            Return {"FromName", "Message", "Created"}
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Demo"
        End Get
    End Property

    Public Overrides Sub Update()
        ' When Status is not OK, no row is added and the base Update is skipped.
        If (Me.Status = calneRelDataSourceStatus.OK) Then
            _AddRow()
            MyBase.Update()
        End If
    End Sub

    Public Overrides ReadOnly Property Icon As Bitmap
        Get
            Return My.Resources.demo64
        End Get
    End Property
End Class
