' Runs the client update form. On load it sets the version texts, then calls the log setup, the
' Access lookup, the provider selection and the system check in that order. It stores the provider
' in gProvider and shows gClientText. The buttons start the program update, open the backup form,
' or close the log and exit, with an optional look at the log in Notepad.
Imports UpdateKPPPT_Netz_Client.Desktop_aktualisieren


Public Class Setup

    Dim strSetupPfad As String
    Dim strSetup As String

    Private Sub FrontendAktualisieren_Click(sender As System.Object, e As System.EventArgs) Handles FrontendAktualisieren.Click
        ProgrammUpdate()
    End Sub

    Private Sub Setup_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        FrontendAktualisieren.Text = "&KPP Prüfungstool SQL Version 6.06"
        Willkommen.Text = "Willkommen beim Update vom KPP Prüfungstool SQL auf Version 6.06" & vbCrLf &
                          "(Netzwerkinstallation - Client)"
        Me.Text = "Update KPPPT 6.06 (Netzwerkinstallation - Client) - Updateversion 6.06 vom 18.01.2023"

        ' Logdatei bereitstellen
        LogDatei_Bereitstellen()

        ' MS Access-Version ermitteln
        GetMSAccessInformation()

        ' Provider bestimmen
        gProvider = Provider_Bestimmen()

        ' Systemprüfung
        System_pruefen()

        OfficePfad.Text = gClientText
    End Sub

    Private Sub Abbrechen_Click(sender As System.Object, e As System.EventArgs) Handles Abbrechen.Click
        ' Errors are skipped here, so a failure while closing the log writer or its stream cannot
        ' keep the form from closing.
        On Error Resume Next
        gLogW.Close()
        gLogFS.Close()

        If MsgBox("Updateprotokoll ansehen?", vbYesNo, "KPPPT Update") = vbYes Then Shell("notepad.exe " & gLogdatei, AppWinStyle.MaximizedFocus)
        Me.Close()
    End Sub

    Private Sub Datensichern_Click(sender As System.Object, e As System.EventArgs) Handles Datensichern.Click
        Datensicherung.Show()
    End Sub

End Class
