<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SetupTests

    <Fact>
    Public Sub K1_Start_oeffnet_Fenster_Protokoll_und_sperrt_Sicherung_und_Update()
        ' Oeffnen points Tmp at a fresh folder, so this test's log is new.
        Dim f = Oeffnen()
        Try
            Assert.StartsWith("Willkommen beim Update vom KPP Prüfungstool SQL auf Version 6.06", f.Willkommen.Text)
            ' Right after start, before any login, backup and update are both disabled.
            Assert.False(f.Sicherung.Enabled)
            Assert.False(f.KPPDB.Enabled)
        Finally
            Schliessen()
        End Try
        ' The log is read only after Schliessen, which has closed the form and the log writer.
        Assert.StartsWith("Updateprotokoll KPPPT 6.06 (Netzwerkinstallation) Updatestart: ", Protokoll())
    End Sub

    <Fact>
    Public Sub K6_Abbruch_zeigt_Protokoll_mit_notepad_und_schliesst()
        Dim f = Oeffnen()
        Using d As New Dialoge(DialogResult.Yes)
            f.Abbruch.PerformClick()
            Assert.Equal({"Updateprotokoll ansehen?"}, d.Texte)
        End Using
        ' The click itself must have disposed the form, and the log must be shown within
        ' NotepadZeigt's five-second wait.
        Assert.True(f.IsDisposed)
        Assert.True(Dialoge.NotepadZeigt(gLogdatei))
    End Sub

    ''' <summary>
    ''' Each case leaves one of name, user and password empty. Its own message must appear and focus
    ''' must move to that field, which is checked by the control's name.
    ''' </summary>
    <Theory>
    <InlineData("", "u", "p", "Bitte geben Sie den gewünschten Namen für die KPPPT-Datenbank  an.", "DBName")>
    <InlineData("KPPPT", "", "p", "Bitte geben Sie den gewünschten Namen für den SQL-Benutzer an.", "DBBenutzer")>
    <InlineData("KPPPT", "u", "", "Bitte geben Sie das gewünschte Passwort für den SQL-Benutzer an.", "DBPasswort")>
    Public Sub K2_Server_suchen_meldet_leeres_Feld(db As String, benutzer As String, passwort As String, meldung As String, feld As String)
        Dim f = Oeffnen()
        Try
            f.DBName.Text = db : f.DBBenutzer.Text = benutzer : f.DBPasswort.Text = passwort
            Using d As New Dialoge()
                f.Server_suchen.PerformClick()
                Assert.Equal({meldung}, d.Texte)
            End Using
            Assert.Equal(feld, f.ActiveControl.Name)
        Finally
            Schliessen()
        End Try
    End Sub

    <Fact>
    Public Sub K3_Weiter_ohne_Servernamen_meldet_und_laesst_gesperrt()
        Dim f = Oeffnen()
        Try
            Using d As New Dialoge()
                ' With the server box empty, Weiter shows only this message and enables neither
                ' backup nor update.
                f.InstallDB.PerformClick()
                Assert.Equal({"Bitte geben Sie den Servernamen an."}, d.Texte)
            End Using
            Assert.False(f.Sicherung.Enabled)
            Assert.False(f.KPPDB.Enabled)
        Finally
            Schliessen()
        End Try
    End Sub
End Class
