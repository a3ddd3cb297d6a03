''' <summary>
''' Remembers which row IDs have already been pushed to one browser session, so later polls send
''' only rows it has not seen.
''' </summary>
Public Class vMixSession
    Private m_SessionID As String
    Private m_DataIDs As List(Of String) = New List(Of String)
    Private m_Hash As String = ""
    Private m_PreviousChanged As Boolean = False
    Public Sub New(sessionID As String)
        m_SessionID = sessionID
    End Sub
    Public Function Contains(ID As String) As Boolean
        Return m_DataIDs.Contains(ID)
    End Function
    Public Sub Add(ID As String)
        If Not m_DataIDs.Contains(ID) Then
            m_DataIDs.Add(ID)
        End If
    End Sub
    Public ReadOnly Property HasPreviousChanged As Boolean
        Get
            Return m_PreviousChanged
        End Get
    End Property
    ''' <summary>
    ''' The hash is the IDs joined one per line. If the old list is still the tail of the new one,
    ''' whole lines, sent IDs are kept: "B,C" then "A,B,C" keeps them. Anything else, or the first
    ''' call, clears them and flags a full redraw.
    ''' </summary>
    Public Sub UpdateHash(sortedList As vMixDataRow())
        Dim b = New System.Text.StringBuilder()
        For Each itm As vMixDataRow In sortedList
            b.AppendLine(itm.ID)
        Next
        Dim hash As String = b.ToString
        If Not (vbLf & hash).EndsWith(vbLf & m_Hash) Or String.IsNullOrEmpty(m_Hash) Then
            m_PreviousChanged = True
            m_DataIDs.Clear()
        Else
            m_PreviousChanged = False
        End If
        m_Hash = hash
    End Sub
End Class
