''' <summary>
''' Asks for the front end's install folder. The folder browser or typing fills Installpfad. Weiter
''' copies a non-empty path into the shared gInstallPfad and closes the dialog, and Abbruch closes
''' it without touching gInstallPfad.
''' </summary>
Public Class ProgrammNichtRegistriert

    Private Sub ProgrammNichtRegistriert_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Hinweise.Text = "Das KPPPT-Frontend ist auf diesem Computer nicht registriert." & vbNewLine & _
            "Bitte geben Sie den Ordner an, in dem das KPPPT-Frontend installiert ist."
    End Sub

    Private Sub OrdnerAuswaehlen_Click(sender As Object, e As EventArgs) Handles OrdnerAuswaehlen.Click
        If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
            Installpfad.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub Weiter_Click(sender As Object, e As EventArgs) Handles Weiter.Click
        ' Only an empty box is refused, and any other text is taken as the path unchecked. The
        ' dialog then stays open with focus on the box.
        If Installpfad.Text = "" Then
            MsgBox("Bitte geben Sie den Installationsordner des KPPPT-Frontends an.")
            Installpfad.Focus()
            Exit Sub
        End If
        gInstallPfad = Installpfad.Text
        Me.Close()
    End Sub

    ' gInstallPfad bleibt leer, FrontendAuslesen protokolliert dann die abgebrochene Suche.
    Private Sub Abbruch_Click(sender As Object, e As EventArgs) Handles Abbruch.Click
        Me.Close()
    End Sub
End Class
