Namespace My

    'Esta clase le permite controlar eventos específicos en la clase de configuración:
    ' El evento SettingChanging se desencadena antes de cambiar un valor de configuración.
    ' El evento PropertyChanged se desencadena después de cambiar un valor de configuración.
    ' El evento SettingsLoaded se desencadena después de cargar los valores de configuración.
    ' El evento SettingsSaving se desencadena antes de guardar los valores de configuración.
    Partial Friend NotInheritable Class MySettings

        ' Mono writes a setting that still holds its default as an empty value, which the next start
        ' cannot read (Hor, Min, LTbls). Setting each value again makes it write the value itself.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each Vlr As System.Configuration.SettingsPropertyValue In Me.PropertyValues
                Vlr.PropertyValue = Vlr.PropertyValue
            Next
        End Sub
    End Class
End Namespace
