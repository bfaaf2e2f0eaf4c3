Imports System
Imports System.Diagnostics.Process
Imports System.IO
Module Module1

    ' The main entry point for the application.
    Sub Main()
        Dim bInstall As Boolean = True
        Dim strNetDir As String
        Dim strFonDeCartePath As String
        Dim strFKPath As String
        Dim bExist As Boolean
        Dim astrDirList() As String
        Dim sFkRegasmShell As String = ""
        Dim vsrtNetDotFrameworkLastVersionDirectory As String
        Dim bIs64BitOperatingSystem As Boolean
        Dim i64 As Long
        Dim ix As Long
        bIs64BitOperatingSystem = Is64Bit()
        strNetDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
        ' This keeps only the drive root, e.g. "C:\Windows\system32" becomes "C:\".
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
        i64 = 0
        vsrtNetDotFrameworkLastVersionDirectory = ""
        For ix = astrDirList.GetLowerBound(0) To astrDirList.GetUpperBound(0)
            ' Only major versions 4 to 9 count, so v2.0 and v3.5 folders are skipped.
            For ixV As Long = 4 To 9
                ' Str gives positive numbers a leading space, so Mid(..., 2) drops it: Str(4) = "
                ' 4" becomes "4". The match must start after the third character, and i64 keeps
                ' the highest major version found.
                If (InStr(1, astrDirList(ix), "\v" + Mid(Str(ixV), 2)) > 2 AndAlso CDbl(i64) < CDbl(Mid(Str(ixV), 2))) Then
                    i64 = Mid(Str(ixV), 2)
                    vsrtNetDotFrameworkLastVersionDirectory = astrDirList(ix)
                End If
            Next
            'endOf version parsing
        Next
        Select Case vsrtNetDotFrameworkLastVersionDirectory
            Case ""
                MsgBox("Installez .Net Framework4 ou supérieuret recommencez l'installation...", MsgBoxStyle.Critical)
                End
        End Select

        vsrtNetDotFrameworkLastVersionDirectory = vsrtNetDotFrameworkLastVersionDirectory + "\regasm.exe"
        bExist = File.Exists(vsrtNetDotFrameworkLastVersionDirectory)
        sFkRegasmShell = ""
        If bExist = False Then
            MsgBox("Installez .Net Framework4 ou supérieuret recommencez l'installation...", MsgBoxStyle.Critical)
            End
        ElseIf bExist = bInstall Then
            If bIs64BitOperatingSystem Then
                ' On a 64-bit system the DLL is expected in the 32-bit Program Files folder.
                sFkRegasmShell = """" + "C:\Program Files (x86)\CoucouCarto\FondDeCarte.dll" + """" + "  /tlb:FondDeCarte.tlb  /codebase"
            Else
                sFkRegasmShell = """" + "C:\Program Files\CoucouCarto\FondDeCarte.dll" + """" + "  /tlb:FondDeCarte.tlb  /codebase"
            End If
            Try
                ' regasm is awaited: a failure to launch it or a non-zero exit code (a failed
                ' registration) both end in the Catch.
                Dim Regasm As Process = Start(New ProcessStartInfo(vsrtNetDotFrameworkLastVersionDirectory, sFkRegasmShell) With {.WindowStyle = ProcessWindowStyle.Minimized})
                Regasm.WaitForExit()
                If Regasm.ExitCode <> 0 Then Throw New Exception("regasm : " & Regasm.ExitCode)
                MsgBox("Les composants sont maintenant installés", vbInformation)
            Catch
                MsgBox("Erreur, les composants n'ont pas été installés", vbCritical)
            End Try
        End If
    End Sub

    Public Function Is64Bit() As Boolean
        Dim bresult As Boolean
        bresult = Environment.Is64BitOperatingSystem
        If bresult Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
