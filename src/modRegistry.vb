''' <summary>
''' Starts the program with Windows, so the bar and its tray icon are there at each log-on and the
''' catalogs are kept current.
''' </summary>
Module modRegistry
    Public Sub SystemTray_Registry()
        Try
            Dim runKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            runKey.SetValue(Application.ProductName, """" & Application.ExecutablePath & """")
            runKey.Close()
        Catch
        End Try
    End Sub
End Module
