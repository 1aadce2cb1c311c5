<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SetupTests

    ''' <summary>
    ''' Two cases: a 6.05 front end with the program and both drivers registered must offer the
    ''' update, and a 6.06 front end with nothing registered must be reported current with the
    ''' button disabled.
    ''' </summary>
    <Theory>
    <InlineData("6.05", True, "Das KPPPT-Frontend muss von Version 6.05 auf Version 6.06 aktualisiert werden", True)>
    <InlineData("6.06", False, "Das Frontend ist bereits aktuell", False)>
    Public Sub J1_Systempruefung_zeigt_Access_Treiber_und_Frontendversion(version As String, mitAccess As Boolean, text As String, update As Boolean)
        ' Frontend writes KPPPT.ini with VersionFuerUpdate set to version, and Registrieren clears
        ' the registry and stores that folder as InstallLocation.
        Registrieren(Frontend(version), mitAccess)
        ' Oeffnen shows Setup and pumps messages once, so the start checks have filled OfficePfad
        ' by the time it returns.
        Dim f = Oeffnen()
        Try
            Assert.Contains(text, f.OfficePfad.Text)
            Assert.Equal(update, f.FrontendAktualisieren.Enabled)
            If mitAccess Then
                Assert.Contains("MS Access Version 16 gefunden", f.OfficePfad.Text)
                Assert.Contains("Provider MSOLEDBSQL ist installiert.", f.OfficePfad.Text)
                Assert.Contains("Provider MSODBCSQL ist installiert.", f.OfficePfad.Text)
            Else
                Assert.Contains("Fehler: Keine passende MS Access Version gefunden", f.OfficePfad.Text)
                Assert.Contains("Provider MSOLEDBSQL konnte nicht gefunden werden", f.OfficePfad.Text)
                Assert.Contains("Provider MSODBCSQL konnte nicht gefunden werden", f.OfficePfad.Text)
            End If
        Finally
            Schliessen()
        End Try
        ' This is checked outside the Try, so the log is read only after Schliessen has closed the
        ' form.
        Assert.StartsWith("Updateprotokoll KPPPT 6.06 (Netzwerkinstallation - Client) Updatestart: ", Protokoll())
    End Sub

    <Fact>
    Public Sub J2_Frontend_nicht_registriert_Ordner_angeben()
        ' The folder holds a 6.05 ini but is not registered, so the start has to ask for it
        ' through ProgrammNichtRegistriert.
        Dim ordner As String = Frontend()
        Registrieren(Nothing)
        Dim meldungen As New List(Of String)
        Dim schritt As Integer = 0
        ' Dialoge calls this whenever it finds the modal dialog open. Call 1 clicks Weiter on an
        ' empty box, which shows the message and keeps the dialog open, and call 2 enters the
        ' folder so Weiter closes it.
        Dim f = Oeffnen(Sub(dialog)
                            Dim p = DirectCast(dialog, ProgrammNichtRegistriert)
                            schritt += 1
                            ' Erst ohne Ordner (Meldung), dann mit Ordner
                            If schritt = 2 Then p.Installpfad.Text = ordner
                            p.Weiter.PerformClick()
                        End Sub, meldungen)
        Try
            ' Exactly one message means the empty attempt was refused once and the second one was
            ' accepted.
            Assert.Equal({"Bitte geben Sie den Installationsordner des KPPPT-Frontends an."}, meldungen)
            Assert.Contains("Das KPPPT-Frontend muss von Version 6.05 auf Version 6.06 aktualisiert werden", f.OfficePfad.Text)
        Finally
            Schliessen()
        End Try
        Assert.Contains("Frontendsuche beendet, Fundort: " & ordner, Protokoll())
    End Sub

    <Fact>
    Public Sub J2_Frontend_nicht_registriert_Abbruch()
        ' The new version files exist, so only the cancelled search can stop the copy.
        NeueVersion()
        Registrieren(Nothing)
        Dim f = Oeffnen(Sub(dialog) DirectCast(dialog, ProgrammNichtRegistriert).Abbruch.PerformClick())
        Try
            ' The update button then copies nothing into the working folder.
            Using d As New Dialoge()
                f.FrontendAktualisieren.PerformClick()
                Assert.Equal({"Die Frontendsuche wurde abgebrochen, die Anwendung kann daher nicht aktualisiert werden."}, d.Texte)
            End Using
        Finally
            Schliessen()
        End Try
        For Each datei In {"KPPPT.accde", "KPPPT.ico", "KPPPT.ini"}
            Assert.False(File.Exists(Path.Combine(Environment.CurrentDirectory, datei)))
        Next
        Dim log As String = Protokoll()
        Assert.Contains("Frontendsuche wurde abgebrochen, die Anwendung kann daher nicht aktualisiert werden.", log)
        Assert.DoesNotContain("Kopiere Datei", log)
    End Sub

    <Fact>
    Public Sub J3_Sicherung_der_alten_Version_sichert_Datenbank_der_Inidatei()
        Registrieren(Frontend())
        ' A fresh folder receives the backup, and the search below is recursive, so the file may
        ' sit in a subfolder.
        Dim ziel As String = Ordner("sicherung")
        Dim f = Oeffnen()
        Try
            Using d As New Dialoge()
                f.Datensichern.PerformClick()
                Dim s = UpdateKPPPT_Netz_Client.My.MyProject.Forms.Datensicherung
                s.Datenpfad.Text = ziel
                s.Sicherung.PerformClick()
                Assert.Equal({"Die Sicherung der Altdaten war erfolgreich."}, d.Texte)
            End Using
        Finally
            Schliessen()
        End Try
        ' There must be exactly one KPPPT.bak below the target, and it must hold the dump header
        ' text.
        Assert.Contains("PostgreSQL database dump", File.ReadAllText(Assert.Single(Directory.GetFiles(ziel, "KPPPT.bak", SearchOption.AllDirectories))))
    End Sub

    ' <program folder>\KPPPT606\ (the runner's folder here) with the new front end.
    Private Shared Sub NeueVersion()
        ' The files are rewritten on every call, so each test sees the same two texts that J4
        ' later finds in the front-end folder.
        Dim o As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "KPPPT606")
        Directory.CreateDirectory(o)
        File.WriteAllText(Path.Combine(o, "KPPPT.accde"), "accde 6.06")
        File.WriteAllText(Path.Combine(o, "KPPPT.ico"), "ico 6.06")
    End Sub

    <Fact>
    Public Sub J4_Update_kopiert_Frontend_und_traegt_Version_ein()
        ' The front end starts at 6.05 from its ini, so the update button is enabled for the click
        ' below.
        NeueVersion()
        Dim ordner As String = Frontend()
        Registrieren(ordner)
        Dim f = Oeffnen()
        Try
            Using d As New Dialoge()
                f.FrontendAktualisieren.PerformClick()
                Assert.Equal({"Das KPPPT-Frontend wurde auf Version 6.06 aktualisiert."}, d.Texte)
            End Using
            Assert.False(f.FrontendAktualisieren.Enabled)
            Assert.Equal("Fertig!", f.Abbrechen.Text)
        Finally
            Schliessen()
        End Try
        ' Shortcuts, their paths in the registry
        For Each art In {"Desktop", "Startmenu"}
            ' Each shortcut file's path is read back from the registry value DesktopLink or
            ' StartmenuLink.
            Dim link As String = CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\LORDAVEX\KPPPTSQL").GetValue(art & "Link"))
            Dim zeilen As String() = File.ReadAllLines(link)
            ' Each shortcut must start the registered program path with the copied KPPPT.accde,
            ' quoted, as its argument.
            Assert.Contains("TargetPath=" & AccessPfad, zeilen)
            Assert.Contains("Arguments=""" & ordner & "\KPPPT.accde""", zeilen)
        Next
        Assert.Equal("accde 6.06", File.ReadAllText(Path.Combine(ordner, "KPPPT.accde")))
        Assert.Equal("ico 6.06", File.ReadAllText(Path.Combine(ordner, "KPPPT.ico")))
        ' The version is read with the program's own INIDatei from section KPPPT, with an empty
        ' default and at most 1023 characters.
        Assert.Equal("6.06", New INIDatei(Path.Combine(ordner, "KPPPT.ini")).WertLesen("KPPPT", "VersionFuerUpdate", "", 1024))
        Dim log As String = Protokoll()
        Assert.Contains("Kopiere Datei KPPPT.accde abgeschlossen.", log)
        Assert.Contains("Kopiere Datei KPPPT.ico abgeschlossen.", log)
        Assert.Contains("VersionFuerUpdate = 6.06 eingetragen.", log)
        Assert.Contains("Pfad von MS Access: " & AccessPfad, log)
        Assert.Contains("Desktop-Verknüpfung wurde angelegt.", log)
        Assert.Contains("Startmenu-Verknüpfung wurde angelegt.", log)
    End Sub

    ''' <summary>
    ''' An empty server answer must abort with that message and leave neither an ini nor a copied
    ''' front end. A given server must land in a new ini together with the version.
    ''' </summary>
    <Theory>
    <InlineData("", "Ohne Angabe des SQL Servers kann das Frontend nicht aktualisiert werden.")>
    <InlineData("127.0.0.1,1433", Nothing)>
    Public Sub J4_Update_ohne_Inidatei_fragt_nach_Server(server As String, meldung As String)
        NeueVersion()
        ' Frontend(Nothing) makes the folder without KPPPT.ini, so the update has to ask for the
        ' server.
        Dim ordner As String = Frontend(Nothing)
        Registrieren(ordner)
        Dim f = Oeffnen()
        Dim texte As List(Of String)
        Try
            ' Message boxes get OK. The other modal dialog, the server prompt, has its TextBox
            ' filled and is closed with OK, and Single fails unless the prompt holds exactly one
            ' TextBox.
            Using d As New Dialoge(DialogResult.OK, Sub(eingabe)
                                                        eingabe.Controls.OfType(Of TextBox).Single().Text = server
                                                        eingabe.DialogResult = DialogResult.OK
                                                    End Sub)
                f.FrontendAktualisieren.PerformClick()
                texte = d.Texte
            End Using
        Finally
            Schliessen()
        End Try
        Dim ini As String = Path.Combine(ordner, "KPPPT.ini")
        If meldung IsNot Nothing Then
            Assert.Equal({meldung}, texte)
            Assert.False(File.Exists(ini))
            Assert.False(File.Exists(Path.Combine(ordner, "KPPPT.accde")))
        Else
            Assert.Equal(server, New INIDatei(ini).WertLesen("KPPPT", "Server", "", 1024))
            Assert.Equal("6.06", New INIDatei(ini).WertLesen("KPPPT", "VersionFuerUpdate", "", 1024))
        End If
    End Sub

    <Fact>
    Public Sub J5_Abbrechen_zeigt_Protokoll_mit_notepad_und_schliesst()
        Registrieren(Frontend())
        Dim f = Oeffnen()
        ' Answering Yes to the question must open the log for viewing and close the form.
        Using d As New Dialoge(DialogResult.Yes)
            f.Abbrechen.PerformClick()
            Assert.Equal({"Updateprotokoll ansehen?"}, d.Texte)
        End Using
        Assert.True(f.IsDisposed)
        ' NotepadZeigt waits up to five seconds, 50 tries of 100 ms, for a process that shows the
        ' log file.
        Assert.True(Dialoge.NotepadZeigt(gLogdatei))
    End Sub
End Class
