' Finds the newest .NET Framework directory under the system drive's Windows folder, then runs
' that framework's regasm.exe to register one fixed DLL with a type library and codebase. The
' DLL's Program Files folder is chosen by whether the operating system is 64-bit. Each missing
' prerequisite shows a critical message box and stops the program with End, and the registration
' result is also reported by message box.
Imports System
Imports System.Diagnostics.Process
Imports System.IO
Module Module1

    ' The main entry point for the application.
    Sub Main()
        Dim bInstall As Boolean = True
        Dim strNetDir As String
        Dim bExist As Boolean
        Dim astrDirList() As String
        Dim sRegasmArguments As String = ""
        Dim vsrtNetDotFrameworkLastVersionDirectory As String
        Dim bIs64BitOperatingSystem As Boolean
        Dim iLastVersion As Long
        Dim ix As Long
        bIs64BitOperatingSystem = Is64Bit()
        strNetDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
        ' Keeps only the drive root, so "C:\Windows\System32" becomes "C:\" and the later
        ' concatenations give "C:\WINDOWS\...".
        strNetDir = Mid(strNetDir, 1, 3)
        bExist = Directory.Exists(strNetDir & "WINDOWS\Microsoft.NET\Framework\")
        If bExist = False Then
            MsgBox("Installez .Net Framework4 ou supérieuret recommencez l'installation...", MsgBoxStyle.Critical)
            End
        End If
        strNetDir = strNetDir & "WINDOWS\Microsoft.NET\Framework\"
        bInstall = True

        'recherche de la dernière version de .net framework
        astrDirList = Directory.GetFileSystemEntries(strNetDir)
        iLastVersion = 0
        vsrtNetDotFrameworkLastVersionDirectory = ""
        For ix = astrDirList.GetLowerBound(0) To astrDirList.GetUpperBound(0)
            ' Only majors 4 to 9 can match, so v2.0 or v3.5 entries are never picked; with two v4
            ' entries the first listed wins because the test is strictly less-than.
            For ixV As Long = 4 To 9
                ' The match must start after the third character, and iLastVersion keeps the
                ' highest major version found.
                If (InStr(1, astrDirList(ix), "\v" & ixV) > 2 AndAlso iLastVersion < ixV) Then
                    iLastVersion = ixV
                    vsrtNetDotFrameworkLastVersionDirectory = astrDirList(ix)
                End If
            Next
            'endOf version parsing
        Next
        ' Still empty means no entry matched any major from 4 to 9.
        Select Case vsrtNetDotFrameworkLastVersionDirectory
            Case ""
                MsgBox("Installez .Net Framework4 ou supérieuret recommencez l'installation...", MsgBoxStyle.Critical)
                End
        End Select

        ' regasm.exe is expected directly inside the chosen version directory.
        vsrtNetDotFrameworkLastVersionDirectory = vsrtNetDotFrameworkLastVersionDirectory + "\regasm.exe"
        bExist = File.Exists(vsrtNetDotFrameworkLastVersionDirectory)
        sRegasmArguments = ""
        If bExist = False Then
            MsgBox("Installez .Net Framework4 ou supérieuret recommencez l'installation...", MsgBoxStyle.Critical)
            End
        ElseIf bExist = bInstall Then
            ' A 64-bit system places the DLL under the x86 Program Files folder.
            If bIs64BitOperatingSystem Then
                ' The path is quoted because it contains spaces; /codebase makes regasm record the
                ' DLL's location in the registry.
                sRegasmArguments = """" + "C:\Program Files (x86)\CoucouCarto\FondDeCarte.dll" + """" + "  /tlb:FondDeCarte.tlb  /codebase"
            Else
                sRegasmArguments = """" + "C:\Program Files\CoucouCarto\FondDeCarte.dll" + """" + "  /tlb:FondDeCarte.tlb  /codebase"
            End If
            Try
                ' regasm is awaited: a failure to launch it or a non-zero exit code (a failed
                ' registration) both end in the Catch.
                Dim Regasm As Process = Start(New ProcessStartInfo(vsrtNetDotFrameworkLastVersionDirectory, sRegasmArguments) With {.WindowStyle = ProcessWindowStyle.Minimized})
                Regasm.WaitForExit()
                If Regasm.ExitCode <> 0 Then Throw New Exception("regasm : " & Regasm.ExitCode)
                MsgBox("Les composants sont maintenant installés", vbInformation)
            Catch
                MsgBox("Erreur, les composants n'ont pas été installés", vbCritical)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reports the bitness of the operating system, not of the running process.
    ''' </summary>
    Public Function Is64Bit() As Boolean
        Return Environment.Is64BitOperatingSystem
    End Function

End Module
