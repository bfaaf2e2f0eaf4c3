' Windows Forms dialogs and the library's shared legend cursor need the tests to run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared helpers: writing small .ai files, and answering the dialogs that the code under test opens.
''' </summary>
Module Outils

    ''' <summary>
    ''' Writes an .ai file: a prologue, the given lines, then the %%EOF line that the reader needs.
    ''' </summary>
    Function EcrireAI(ByVal ParamArray Lignes() As String) As String
        Dim Chemin As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".ai")
        IO.File.WriteAllText(Chemin, "%!PS-Adobe-3.0" & vbCrLf & "%%Creator: test" & vbCrLf & Join(Lignes, vbCrLf) & vbCrLf & "%%EOF" & vbCrLf)
        Return Chemin
    End Function

    ''' <summary>
    ''' The lines of one layer: its name line (the line after it is skipped by the reader), its drawings, its end.
    ''' </summary>
    Function Calque(ByVal Nom As String, ByVal ParamArray Dessins() As String) As String
        Return "%AI5_BeginLayer" & vbCrLf & "(" & Nom & ") Ln" & vbCrLf & "0 A" & vbCrLf & Join(Dessins, vbCrLf) & vbCrLf & "%AI5_EndLayer--"
    End Function

    ''' <summary>
    ''' A square path; the "f" line ends it and is consumed with it.
    ''' </summary>
    Function Carre(ByVal X As Double, ByVal Y As Double, ByVal Cote As Double) As String
        Return X & " " & Y & " m" & vbCrLf & (X + Cote) & " " & Y & " L" & vbCrLf & (X + Cote) & " " & (Y + Cote) & " L" & vbCrLf & X & " " & (Y + Cote) & " L" & vbCrLf & "f"
    End Function

    ''' <summary>
    ''' Runs Action while a timer answers every dialog it opens: a message box is read and closed, a
    ''' file dialog gets FichierChoisi and Open, or is closed (cancelled) when FichierChoisi is Nothing.
    ''' Returns the texts of the message boxes.
    ''' </summary>
    Function RepondreAuxDialogues(ByVal Action As Action, Optional ByVal FichierChoisi As String = Nothing) As List(Of String)
        Dim Textes As New List(Of String)
        Dim Traitees As New List(Of Form)
        Dim Minuteur As New Threading.Timer(
            Sub()
                Dim Fenetres As New List(Of Form)
                For Each f As Form In Application.OpenForms
                    Fenetres.Add(f)
                Next
                For Each f In Fenetres
                    If Traitees.Contains(f) Then Continue For
                    Traitees.Add(f)
                    f.Invoke(Sub() Repondre(f, FichierChoisi, Textes))
                Next
            End Sub, Nothing, 500, 300)
        Try
            Action()
        Finally
            Minuteur.Dispose()
        End Try
        Return Textes
    End Function

    Private Sub Repondre(ByVal f As Form, ByVal FichierChoisi As String, ByVal Textes As List(Of String))
        Dim Message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If Message IsNot Nothing Then
            SyncLock Textes
                Textes.Add(CStr(Message.GetValue(f)))
            End SyncLock
        ElseIf FichierChoisi IsNot Nothing Then
            For Each c As Control In f.Controls
                If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = FichierChoisi
            Next
            For Each c As Control In f.Controls
                If TypeOf c Is Button AndAlso c.Text = "Open" Then CType(c, Button).PerformClick()
            Next
            Return
        End If
        f.Close()
    End Sub

End Module
