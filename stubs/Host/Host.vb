' A stand-in for the host program's part: it creates FormFON and shows it, as the host opens it.
Module Host

    Sub Main()
        Application.Run(New IntraSell_Finanzonline_Plugin.FormFON)
    End Sub

End Module
