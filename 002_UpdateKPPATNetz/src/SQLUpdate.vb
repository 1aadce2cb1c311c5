Module SQLUpdate
    Public Sub ServerUpdate()
        Dim strFolder As String = (New System.IO.FileInfo(Application.ExecutablePath)).DirectoryName & gInstallationsOrdner 'Bis auf Weiteres wird die Version mitgeliefert!
        Dim strUpdateSQLFile As String = """" & strFolder & "dbo.UpdateXXX.sql" & """"
        Dim strUpdateScript As String       ' Dateiname, um Prüfung durchzuführen
        Dim strShell As String              ' Auszuführendes Shell-Kommando
        Const strDelimiter As String = """" ' da einige Parameter Leerzeichen enthalten können und deswegen mit Stringbegrenzern versehen sind.
        Dim lngLoopIndex As Integer ' Zählvariable der For-Schleife
        Dim strBefehl As String     ' Es werden zwei Strings konkateniert.
        Dim strVersion As String    ' Versionsinformation (z.B. 5.4 (5.4 2007-05-381))

        strShell = "sqlcmd.exe -i "     ' -i <Skriptdatei> -S <Server\Instanz> -U <UserID> -P <Kennwort> -d <Datenbankname>
        ' Aktuelle Version ermitteln
        ' Schema der Versionierung:
        ' Vorher: <relLevel (5.0, 5.10, 5.20, 5.3, 5.4)[X,YY]> (Release) dX (Delta)
        ' Ab 6.04: <relLevel (6.04)[X,YY]> (Release) dX (Delta)
        strVersion = Pruefe_Version()
        ' Die Forumulierung im Modul Allgemeine Funktionen (Function Pruefe_Version()) wird beibehalten, so kann die Funktion auch in der Checkroutine verwendet werden.
        ' Deshalb ist die Konversion im Quellcode sichtbar!
        Select Case strVersion
            ' Values like "5.4" are padded to two decimals because Right(…, 2) below needs two
            ' digits. Without this, "5.4" would yield ".4".
            Case "4.2"
                strVersion = "4.20"
            Case "4.3"
                strVersion = "4.30"
            Case "5.2"
                strVersion = "5.20"
            Case "5.3"
                strVersion = "5.30"
            Case "5.4"
                strVersion = "5.40"
        End Select

        ' Joins the major digit and the last two characters. For example, "5.40" becomes "5" &
        ' "40", which is 540, and the loop then starts at 541.
        Dim intVersion As Integer = CInt(Left(strVersion, 1) & Right(strVersion, 2))
        For lngLoopIndex = intVersion + 1 To gAktuelleVersionInt    ' Aktuell wird max. bis zur letzten ausgelieferten Version aktualisiert.
            ' Rebuilt on each pass because the previous Replace already consumed the XXX
            ' placeholder.
            strUpdateSQLFile = """" & strFolder & "dbo.UpdateXXX.sql" & """"
            strUpdateSQLFile = Replace(strUpdateSQLFile, "XXX", lngLoopIndex.ToString)
            strUpdateScript = Replace(strUpdateSQLFile, """", "")
            ' Dir needs the path without quotes. Script numbers with no file are skipped, so gaps
            ' in the sequence are allowed.
            If Dir(strUpdateScript) <> "" Then
                strBefehl = strShell & strUpdateSQLFile & _
                    " -S " & strDelimiter & gUrsprungsservername & strDelimiter & _
                    " -U " & strDelimiter & gSQLUser & strDelimiter & _
                    " -P " & strDelimiter & gSQLPasswort & strDelimiter & _
                    " -d " & strDelimiter & gSQLDBName & strDelimiter
                ' Masks the quoted -P argument so the password never reaches the log.
                gLogW.WriteLine("[" & Date.Now.ToString & "] SQL-Update-Befehl: " & _
                    Replace(strBefehl, " -P " & strDelimiter & gSQLPasswort & strDelimiter, " -P " & strDelimiter & "*****" & strDelimiter))
                ' Wait=True with a timeout of -1 blocks until sqlcmd exits, so the version check
                ' below sees the script's result.
                Shell(strBefehl, , True, -1)
                ' Ist die Version jetzt geupdatet worden?
                Dim strNeueVersion As String = Left(CStr(lngLoopIndex), 1) & "." & Right(CStr(lngLoopIndex), 2)
                If Pruefe_Version() = strNeueVersion Then
                    gLogW.WriteLine("[" & Date.Now.ToString & "] Update auf Version " & strNeueVersion & " erfolgreich.")
                Else
                    gLogW.WriteLine("[" & Date.Now.ToString & "] Update auf Version " & strNeueVersion & " fehlgeschlagen.")
                    ' After one failed step, no later script runs.
                    Exit For    ' Aussteigen, da das Update auf die Version fehlgeschlagen.
                End If
            End If
        Next
        ' Only a final version of 6.06 disables the KPPDB button. Otherwise it stays enabled so
        ' the update can be retried.
        If Pruefe_Version() = gVersion Then
            MsgBox("Die KPPPT-Datenbank wurde auf Version 6.06 aktualisiert.")
            ' Erst jetzt kann ich die DB als installiert bezeichnen!
            My.Forms.Setup.KPPDB.Enabled = False
            My.Forms.Setup.Abbruch.Text = "Fertig!"
        Else
            MsgBox("Das Update der KPPPT-Datenbank auf Version 6.06 ist fehlgeschlagen, bitte informieren Sie Ihren Systemadministrator.")
            My.Forms.Setup.KPPDB.Enabled = True
        End If
    End Sub
End Module
