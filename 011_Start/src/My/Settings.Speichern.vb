Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono writes a setting that still holds its default value as an empty value, so the next start would read
        ''' every caption as empty: each value is set to itself before the settings are written.
        ''' </summary>
        Private Sub Werte_festhalten(sender As Object, e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each Eigenschaft As Global.System.Configuration.SettingsProperty In Me.Properties
                Me(Eigenschaft.Name) = Me(Eigenschaft.Name)
            Next
        End Sub

    End Class

End Namespace
