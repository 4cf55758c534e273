Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' The default storage folder, Storage, is relative: it is taken beside the program, as a
        ''' full path, since the program's paths are built from it with backslashes and those
        ''' resolve under Mono (MONO_IOMAP) only from a full path.
        ''' </summary>
        Private Sub MySettings_SettingsLoaded(sender As Object, e As System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            If Not IO.Path.IsPathRooted(Storage_Path) Then Storage_Path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Storage_Path)
        End Sub
    End Class
End Namespace
