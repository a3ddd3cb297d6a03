Namespace My

    Partial Friend NotInheritable Class MySettings

        Private m_SaveLock As New Object

        ''' <summary>
        ''' The timers save the queue while the window saves its choices; under Mono two saves at
        ''' once fail with a sharing violation on user.config, so they take turns.
        ''' </summary>
        Public Overrides Sub Save()
            SyncLock m_SaveLock
                MyBase.Save()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Mono writes a setting that still holds its default as an empty value, which reads back as
        ''' "" instead of the default. Assigning each value before a save makes Mono write it.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each v As System.Configuration.SettingsPropertyValue In Me.PropertyValues
                v.PropertyValue = v.PropertyValue
            Next
        End Sub

    End Class

End Namespace
