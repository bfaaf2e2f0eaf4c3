''' <summary>
''' The installer runs as its own process, since its End would end the test runner.
''' </summary>
Public Class InstallationTests

    <Fact>
    Sub SArreteSurSonMessageSansDossierDuFramework()
        Dim Programme As Process = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "InscriptionClasses.exe") & """") With {.UseShellExecute = False})

        ' Return answers the message box once it is up; the program then ends by itself.
        Dim Fini As Boolean = False
        For Essai = 1 To 30
            Fini = Programme.WaitForExit(1000)
            If Fini Then Exit For
            Process.Start("xdotool", "key Return").WaitForExit()
        Next
        If Not Fini Then Programme.Kill()

        Assert.True(Fini)
        Assert.Equal(0, Programme.ExitCode)
    End Sub

End Class
