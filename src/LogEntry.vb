''' <summary>
''' Holds one log record that cannot change after construction, stamped with the local time it was
''' created, and turns it into a tab-separated line for the log file.
''' </summary>
Public Class LogEntry

    ''' <summary>
    ''' The field initialiser runs when the entry is constructed, so this is the moment the event
    ''' was logged, not when it is later shown or written.
    ''' </summary>
    Private m_Time As Date = Now
    Private m_Type As LogType
    Private m_Message As String
    Private m_Source As String

    Public Sub New(type As LogType, message As String, source As String)
        m_Type = type
        m_Message = message
        m_Source = source
    End Sub

    Public ReadOnly Property Time As Date
        Get
            Return m_Time
        End Get
    End Property

    Public ReadOnly Property Type As LogType
        Get
            Return m_Type
        End Get
    End Property

    Public ReadOnly Property Message As String
        Get
            Return m_Message
        End Get
    End Property

    Public ReadOnly Property Source As String
        Get
            Return m_Source
        End Get
    End Property

    ''' <summary>
    ''' One line of the log file: time, type, source and message, separated by tabs.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_Time.ToString() & vbTab & m_Type.ToString() & vbTab & m_Source & vbTab & m_Message
    End Function

End Class
