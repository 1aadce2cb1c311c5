' Test helper: answers the program's modal message boxes (Mono's MessageBoxForm) and other
' dialogs, and keeps the texts of the message boxes.
Friend Class Dialoge
    Implements IDisposable

    Public ReadOnly Texte As New List(Of String)
    Private ReadOnly Antwort As DialogResult
    Private ReadOnly Sonst As Action(Of Form)
    Private WithEvents Uhr As New Timer With {.Interval = 100}

    Public Sub New(Optional pAntwort As DialogResult = DialogResult.OK, Optional pSonst As Action(Of Form) = Nothing)
        Antwort = pAntwort
        Sonst = pSonst
        Uhr.Start()
    End Sub

    Private Sub Uhr_Tick(sender As Object, e As EventArgs) Handles Uhr.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Texte.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                f.DialogResult = Antwort
            ElseIf f.Modal AndAlso Sonst IsNot Nothing Then
                Sonst(f)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Uhr.Dispose()
    End Sub
End Class
