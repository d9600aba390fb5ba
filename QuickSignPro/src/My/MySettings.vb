Namespace My
    Partial Friend NotInheritable Class MySettings
        ' Mono saves a setting that still holds its default (or was not read) as empty text, which later
        ' reads back as "": setting each value to itself makes it save as what it is.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each v As System.Configuration.SettingsPropertyValue In PropertyValues
                v.PropertyValue = v.PropertyValue
            Next
        End Sub
    End Class
End Namespace
