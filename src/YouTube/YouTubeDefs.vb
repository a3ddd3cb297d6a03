' Enumerations for live API values; where the code sends or matches them, it uses the member name
' via ToString, so spelling and case must match the API, and brackets allow reserved words such as
' private.
Namespace YouTube

    Public Enum YTPrivacyStatus
        [unlisted] = 0
        [private] = 1
        [public] = 2
    End Enum

    Public Enum YTBroadcastStatus
        [active] = 0
        [all] = 20
        [completed] = 30
        [upcoming] = 40
    End Enum

    Public Enum YTBroadcastType
        [all] = 0
        [event] = 10
        [persistent] = 20
    End Enum

    Public Enum YTLifeCycleStatus
        [complete]
        [created]
        [live]
        [liveStarting]
        [ready]
        [revoked]
        [testStarting]
        [testing]
    End Enum

End Namespace
