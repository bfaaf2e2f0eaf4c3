''' <summary>
''' The installer's End would end the test runner: it runs as its own process, or in the runner only
''' once a framework folder is laid out that keeps it from every End.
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

    ' A regasm that ends in error is reported as a failure. Mono's file checks keep the backslashes
    ' of "WINDOWS\Microsoft.NET\Framework\v4.x\regasm.exe" in the names, while its process start
    ' reads them as folders: the framework folder is laid out both ways in the current folder.
    <Fact>
    Sub SignaleUnEnregistrementEchoue()
        Dim Dossier As String = Nothing, Framework As String = Nothing, Version As String = Nothing
        ' The installer takes the first listed entry holding "\v4", which must be the version folder,
        ' not the regasm file beside it: names and creation orders are tried until it comes first.
        For Essai = 0 To 19
            Version = "4." & (Essai \ 2)
            Dossier = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
            Framework = IO.Path.Combine(Dossier, "WINDOWS\Microsoft.NET\Framework\")
            IO.Directory.CreateDirectory(Framework)
            If Essai Mod 2 = 0 Then IO.Directory.CreateDirectory(IO.Path.Combine(Framework, "\v" & Version))
            IO.File.WriteAllText(IO.Path.Combine(Framework, "\v" & Version & "\regasm.exe"), "")
            IO.Directory.CreateDirectory(IO.Path.Combine(Framework, "\v" & Version))
            If Not IO.Directory.GetFileSystemEntries(Framework)(0).EndsWith("regasm.exe") Then Exit For
        Next
        Assert.False(IO.Directory.GetFileSystemEntries(Framework)(0).EndsWith("regasm.exe"))
        IO.Directory.CreateDirectory(IO.Path.Combine(Dossier, "WINDOWS/Microsoft.NET/Framework/v" & Version))
        For Each Regasm In {IO.Path.Combine(Framework, "\v" & Version & "\regasm.exe"), IO.Path.Combine(Dossier, "WINDOWS/Microsoft.NET/Framework/v" & Version & "/regasm.exe")}
            IO.File.WriteAllText(Regasm, "#!/bin/sh" & vbLf & "exit 3" & vbLf)
            Process.Start("chmod", "+x """ & Regasm & """").WaitForExit()
        Next

        Dim Main = Reflection.Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "InscriptionClasses.exe")).GetType("InscriptionClasses.Module1").GetMethod("Main")
        Dim Precedent As String = Environment.CurrentDirectory
        Dim Textes As List(Of String)
        Try
            Environment.CurrentDirectory = Dossier
            Textes = RepondreAuxDialogues(Sub() Main.Invoke(Nothing, Nothing))
        Finally
            Environment.CurrentDirectory = Precedent
        End Try

        Assert.Equal({"Erreur, les composants n'ont pas été installés"}, Textes)
    End Sub

End Class
