Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Mono's LocalFileSettingsProvider gives the defaults in place of the userSettings values of
        ' Telephone.exe.config, so a setting still at its default takes its value from that file.
        Private Sub MySettings_SettingsLoaded(sender As Object, e As Global.System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            Dim section = TryCast(Global.System.Configuration.ConfigurationManager.GetSection("userSettings/Telephone.My.MySettings"), Global.System.Configuration.ClientSettingsSection)
            If section Is Nothing Then Exit Sub
            For Each setting As Global.System.Configuration.SettingElement In section.Settings
                Dim value = PropertyValues(setting.Name)
                If value IsNot Nothing AndAlso Object.Equals(value.SerializedValue, value.Property.DefaultValue) Then
                    value.SerializedValue = setting.Value.ValueXml.InnerText
                    value.Deserialized = False
                End If
            Next
        End Sub
    End Class
End Namespace
