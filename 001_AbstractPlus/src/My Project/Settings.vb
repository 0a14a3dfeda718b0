Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Every setting is given its value again before a save: Mono writes a setting not set in the
        ''' session as empty (DBType, ReportDateFormat ... came back blank on the next start).
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each p As SettingsProperty In Properties
                Me(p.Name) = Me(p.Name)
            Next
        End Sub

    End Class

End Namespace
