Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono writes a setting that still holds its default as an empty value, which then loads
        ''' as "" instead of the default; assigning each loaded value to itself makes it written.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each oValue As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                oValue.PropertyValue = oValue.PropertyValue
            Next
        End Sub

    End Class

End Namespace
