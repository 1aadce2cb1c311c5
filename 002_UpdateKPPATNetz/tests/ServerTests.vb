' K3 to K5 against the SQL Server stand-in.
Public Class ServerTests

    ''' <summary>
    ''' There are three version states: 6.05 is older and offers the update, 6.06 is current, and a
    ''' missing version table is reported as newer than 6.06. Backup is enabled in all three.
    ''' </summary>
    <Theory>
    <InlineData("6.05", "2. Die KPPPT-Datenbank muss von Version 6.05 auf Version 6.06 aktualisiert werden.", True)>
    <InlineData("6.06", "2. Die KPPPT-Datenbank ist bereits aktuell", False)>
    <InlineData(Nothing, "2. Die KPPPT-Datenbank hat eine höhere Version als 6.06. Bitte informieren Sie Ihren Systemadministrator.", False)>
    Public Sub K3_Weiter_verbindet_ueber_Port_und_zeigt_Versionsstand(version As String, info As String, update As Boolean)
        ' Without a version, the version table cannot be read.
        If version Is Nothing Then Ausfuehren("ALTER TABLE dbo._tabVersion RENAME TO _tabVersion_weg") Else VersionSetzen(version)
        Dim f = Oeffnen()
        Try
            Using d As New Dialoge()
                ' Weiter with correct credentials must raise no message box at all.
                Anmelden(f)
                Assert.Empty(d.Texte)
            End Using
            ' Server and port are joined with a comma into the server name the program keeps.
            Assert.Equal("127.0.0.1,1433", gUrsprungsservername)
            Assert.True(f.Sicherung.Enabled)
            Assert.Equal(update, f.KPPDB.Enabled)
            Assert.Equal(info, f.UpdateInfo.Text)
        Finally
            Schliessen()
            ' The rename is undone in Finally, so later tests find the version table even if an
            ' assertion failed.
            If version Is Nothing Then Ausfuehren("ALTER TABLE dbo._tabVersion_weg RENAME TO _tabVersion")
        End Try
    End Sub

    <Fact>
    Public Sub K3_Weiter_mit_falschem_Passwort_meldet_Verbindungsfehler()
        Dim f = Oeffnen()
        Try
            Using d As New Dialoge()
                ' A wrong password yields the three-line connection message, and both follow-up
                ' buttons stay disabled.
                Anmelden(f, "falsch")
                Assert.Equal({"Der ausgewählte Server oder die Datenbank existiert nicht" & vbNewLine & "oder ist nicht erreichbar." & vbNewLine & "Bitte korrigieren Sie Ihre Eingabe."}, d.Texte)
            End Using
            Assert.False(f.Sicherung.Enabled)
            Assert.False(f.KPPDB.Enabled)
        Finally
            Schliessen()
        End Try
    End Sub

    ''' <summary>
    ''' The cases are a backup into a folder, a backup without a path, which is refused with nothing
    ''' written, and a backup while the version table is locked for 33 seconds.
    ''' </summary>
    <Theory>
    <InlineData(True, "Die Sicherung der Altdaten war erfolgreich.", 0)>
    <InlineData(False, "Bitte geben Sie den Sicherungspfad an.", 0)>
    <InlineData(True, "Die Sicherung der Altdaten war erfolgreich.", 33000)>
    Public Sub K4_Datensicherung_schreibt_Sicherung_in_Ordner(mitOrdner As Boolean, meldung As String, dauer As Integer)
        VersionSetzen("6.05")
        ' Each case gets a fresh folder, so the checks below see only this run's backup.
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "kppsich_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        Dim f = Oeffnen()
        Try
            Using d As New Dialoge()
                Anmelden(f)
                f.Sicherung.PerformClick()
                Dim s = UpdateKPPAT_Netz.My.MyProject.Forms.Datensicherung
                s.Datenpfad.Text = If(mitOrdner, ordner, "")
                ' A backup that takes longer than a command's usual 30 seconds.
                Dim sperre As Task = If(dauer > 0, Sperren(dauer), Task.CompletedTask)
                ' Sicherung runs while the lock is held, and the recorded message must still be
                ' the success text.
                s.Sicherung.PerformClick()
                ' The wait ensures the lock has been released before the assertions and the next
                ' test.
                sperre.Wait()
                Assert.Equal({meldung}, d.Texte)
                ' The backup form may already have closed itself, so it is closed here only if
                ' still open.
                If Not s.IsDisposed Then s.Close()
            End Using
            Dim sicherungen = Directory.GetFiles(ordner, "KPPPT.bak", SearchOption.AllDirectories)
            If mitOrdner Then
                ' The backup sits in a subfolder named KPPPT_Sicherung_ followed by eight digits,
                ' an underscore and six digits.
                Assert.Matches("^KPPPT_Sicherung_\d{8}_\d{6}$", Path.GetFileName(Path.GetDirectoryName(Assert.Single(sicherungen))))
                Assert.Contains("PostgreSQL database dump", File.ReadAllText(sicherungen(0)))
            Else
                Assert.Empty(sicherungen)
            End If
        Finally
            Schliessen()
        End Try
    End Sub

    ' Scripts dbo.UpdateNNN.sql in <program folder>\KPPPT606\ (the runner's folder here).
    Private Shared Sub Skripte(ParamArray inhalt As String())
        Dim ordner As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "KPPPT606")
        ' Scripts from an earlier test are removed, so only the given ones exist.
        If Directory.Exists(ordner) Then Directory.Delete(ordner, True)
        Directory.CreateDirectory(ordner)
        ' Arguments come in pairs of number then script, so ("604", sql) writes dbo.Update604.sql.
        For i = 0 To inhalt.Length - 1 Step 2
            File.WriteAllText(Path.Combine(ordner, "dbo.Update" & inhalt(i) & ".sql"), inhalt(i + 1))
        Next
    End Sub

    ' "Weiter" and "Update" on a database of that version; returns the messages shown.
    Private Shared Function Aktualisieren(version As String, ParamArray dateien As String()) As List(Of String)
        VersionSetzen(version)
        Skripte(dateien)
        Dim f = Oeffnen()
        Using d As New Dialoge()
            Anmelden(f)
            ' The Dialoge scope covers both clicks, so the returned list holds the messages from
            ' Weiter and Update together.
            f.KPPDB.PerformClick()
            Return d.Texte
        End Using
    End Function

    <Fact>
    Public Sub K5_Update_fuehrt_Skripte_mit_Luecke_aus_bis_6_06()
        Try
            ' Starting from 6.03, scripts exist for 6.04 and 6.06 but not for 6.05. The gap must
            ' be skipped and the run must still reach 6.06.
            Assert.Equal({"Die KPPPT-Datenbank wurde auf Version 6.06 aktualisiert."},
                         Aktualisieren("6.03", "604", "UPDATE dbo._tabVersion SET DBVersion = '6.04'" & vbCrLf & "GO" & vbCrLf,
                                               "606", "UPDATE dbo._tabVersion SET DBVersion = '6.06'" & vbCrLf & "GO" & vbCrLf))
            Assert.False(Formular.KPPDB.Enabled)
            Assert.Equal("Fertig!", Formular.Abbruch.Text)
        Finally
            Schliessen()
        End Try
        Dim log As String = Protokoll()
        Assert.Contains("Update auf Version 6.04 erfolgreich.", log)
        Assert.Contains("Update auf Version 6.06 erfolgreich.", log)
        ' The password must not be written to the log.
        Assert.DoesNotContain("geheim", log)
    End Sub

    <Fact>
    Public Sub K5_Update_bricht_nach_fehlgeschlagenem_Skript_ab()
        Try
            ' The 6.05 script runs but does not change DBVersion. The update must then report
            ' failure and stop before the 6.06 script, as the version read later shows.
            Assert.Equal({"Das Update der KPPPT-Datenbank auf Version 6.06 ist fehlgeschlagen, bitte informieren Sie Ihren Systemadministrator."},
                         Aktualisieren("6.04", "605", "SELECT 1" & vbCrLf & "GO" & vbCrLf,
                                               "606", "UPDATE dbo._tabVersion SET DBVersion = '6.06'" & vbCrLf & "GO" & vbCrLf))
            Assert.True(Formular.KPPDB.Enabled)
        Finally
            Schliessen()
        End Try
        Assert.Equal("6.04", VersionLesen())
        Assert.Contains("Update auf Version 6.05 fehlgeschlagen.", Protokoll())
    End Sub
End Class

Public Class ServerSuchenTests

    ''' <summary>
    ''' With database KPPPT, the local SQLEXPRESS instance is listed and selected without a message.
    ''' With a name found nowhere, the list stays empty.
    ''' </summary>
    <Theory>
    <InlineData("KPPPT", "")>
    <InlineData("NICHTDA", "Es wurde keine KPPPT  Datenbank auf erreichbaren lokalen SQL Servern gefunden. ")>
    Public Sub K2_Server_suchen_listet_Server_dieses_Computers_mit_Datenbank(db As String, meldung As String)
        Dim f = Oeffnen()
        Try
            f.DBName.Text = db : f.DBBenutzer.Text = "kpp" : f.DBPasswort.Text = "geheim"
            Using d As New Dialoge()
                f.Server_suchen.PerformClick()
                ' Each message is cut at its first CR or LF and the pieces are joined, so only
                ' first lines count, and no message gives the empty string.
                Assert.Equal(meldung, String.Join("", d.Texte.Select(Function(t) t.Split(ChrW(13), ChrW(10))(0))))
            End Using
            If meldung = "" Then
                Assert.Equal({My.Computer.Name & "\SQLEXPRESS"}, f.MeineServer.Items.Cast(Of String))
                Assert.Equal(My.Computer.Name & "\SQLEXPRESS", f.MeineServer.SelectedItem)
            Else
                Assert.Empty(f.MeineServer.Items)
            End If
        Finally
            Schliessen()
        End Try
    End Sub
End Class
