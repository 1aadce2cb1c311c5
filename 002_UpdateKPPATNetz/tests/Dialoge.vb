' Test helper: answers the program's modal message boxes (Mono's MessageBoxForm) and keeps their
' texts; other modal dialogs are handed to pSonst, posted to the dialog's message loop.
Friend Class Dialoge
    Implements IDisposable

    Public ReadOnly Texte As New List(Of String)
    Private ReadOnly Antwort As DialogResult
    Private ReadOnly Sonst As Action(Of Form)
    ''' <summary>
    ''' A WinForms timer ticks on the UI thread, also inside a modal dialog's own message loop, so
    ''' it can answer boxes opened during PerformClick.
    ''' </summary>
    Private WithEvents Uhr As New Timer With {.Interval = 100}
    ''' <summary>
    ''' This is true while a posted Sonst call is pending, so only one posting is outstanding at a
    ''' time rather than one per tick.
    ''' </summary>
    Private Beschaeftigt As Boolean

    Public Sub New(Optional pAntwort As DialogResult = DialogResult.OK, Optional pSonst As Action(Of Form) = Nothing)
        Antwort = pAntwort
        Sonst = pSonst
        Uhr.Start()
    End Sub

    Private Sub Uhr_Tick(sender As Object, e As EventArgs) Handles Uhr.Tick
        ' The forms are copied to a list first, since answering a box closes it and changes
        ' OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                ' Reads the text from the box's private field msgbox_text. Setting DialogResult
                ' then closes the box with the chosen answer.
                Texte.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                f.DialogResult = Antwort
            ElseIf f.Modal AndAlso Sonst IsNot Nothing AndAlso Not Beschaeftigt Then
                Beschaeftigt = True
                ' The flag is cleared before Sonst runs, so a dialog that Sonst leaves open is
                ' handed over again on a later tick.
                f.BeginInvoke(Sub()
                                  Beschaeftigt = False
                                  Sonst(f)
                              End Sub)
            End If
        Next
    End Sub

    ' Whether stubs/notepad.exe shows the file (in an xmessage window, which this then ends).
    Public Shared Function NotepadZeigt(datei As String) As Boolean
        Dim name As String = Path.GetFileName(datei.Replace("\", "/"))
        For i = 1 To 50
            Dim p As String = Directory.GetDirectories("/proc").FirstOrDefault(Function(x) IsNumeric(Path.GetFileName(x)) AndAlso File.Exists(x & "/cmdline") AndAlso File.ReadAllText(x & "/cmdline").StartsWith("xmessage" & vbNullChar) AndAlso File.ReadAllText(x & "/cmdline").Contains(name))
            If p IsNot Nothing Then
                Process.GetProcessById(CInt(Path.GetFileName(p))).Kill()
                Return True
            End If
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Uhr.Dispose()
    End Sub
End Class
