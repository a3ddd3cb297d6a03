' Shared enumerations for log type, calneRel data source status, Bluesky feed type and Affirmatron
' filter mode, plus an interface for a login client that starts with BeginLogin and reports its
' result through the Completed or Failed events.
Option Strict On
Option Explicit On

Public Enum LogType
    Info
    [Error]
    Debug
    Data
End Enum

Public Enum calneRelDataSourceStatus
    ''' <summary>
    ''' The channel does not currently match what's selected in the data source
    ''' </summary>
    Unknown = 0
    Not_Connected = 1

    Unknown_Error = 30
    Connect_Error = 31
    Update_Error = 32
    OK = 1024
End Enum

Public Enum BlueskyFeedType
    Search
    AuthorFeed
End Enum

Enum AffirmatronFilterType
    ShowAll
    ShowOnlyUnhinged
    ShowEverythingExceptUnhinged
End Enum

Namespace calneRelCloud
    Public Interface IOAuthClient
        Event Completed(sender As Object, e As EventArgs)
        Event Failed(sender As Object, e As EventArgs)

        Sub BeginLogin()
    End Interface


End Namespace
