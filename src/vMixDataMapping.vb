''' <summary>
''' Which data item fills a title field, and the format it goes through.
''' </summary>
Public Class vMixDataMapping

    Private m_DataName As String
    Private m_Format As String

    Public Sub New(dataName As String, format As String)
        m_DataName = dataName
        m_Format = format
    End Sub

    Public ReadOnly Property DataName As String
        Get
            Return m_DataName
        End Get
    End Property

    Public ReadOnly Property Format As String
        Get
            Return m_Format
        End Get
    End Property

    ''' <summary>
    ''' The check is case-sensitive and exact, so "none" or " None" counts as an ordinary data item
    ''' name.
    ''' </summary>
    Public ReadOnly Property IsNone As Boolean
        Get
            Return m_DataName = "None"
        End Get
    End Property

    ''' <summary>
    ''' Uses the same exact, case-sensitive comparison as IsNone, against "Blank"; any other name
    ''' sets neither flag.
    ''' </summary>
    Public ReadOnly Property IsBlank As Boolean
        Get
            Return m_DataName = "Blank"
        End Get
    End Property

End Class
