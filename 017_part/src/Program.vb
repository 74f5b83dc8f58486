''' <summary>Starts the launcher; its form reads the command line when it loads.</summary>
Module Program

    Sub Main()
        Application.Run(New KioskLauncher)
    End Sub

End Module
