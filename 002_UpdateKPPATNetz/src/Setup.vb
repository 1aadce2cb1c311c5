''' <summary>
''' Drives the network update of an existing KPPPT database from one form. On load it opens the
''' update log and disables the backup and update controls. The user either types a server or starts
''' a search through Server_Vorhanden, after which the MeineServer list is checked. InstallDB_Click
''' then copies the form fields into the shared g* globals, test-connects with them, and only on
''' success enables the backup (Datensicherung) and update (ServerUpdate) steps. Every stage writes
''' to gLogW, which Abbruch_Click closes before offering to open the log in Notepad.
''' </summary>
Public Class Setup

    Dim strSetupPfad As String
    Dim strSetup As String

    Private Sub Setup_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load


        Willkommen.Text = "Willkommen beim Update vom KPP Prüfungstool SQL auf Version 6.06 (Netzwerkinstallation)"
        Me.Text = "Update KPPPT 6.06 (Netzwerkinstallation) - Updateversion 6.06 vom 18.01.2023"
        Bitte.Text = "Bitte tragen Sie den SQL Server in der Form SERVERNAME\INSTANZNAME bzw. IP-ADRESSE\INSTANZNAME" & vbNewLine & _
                      "manuell ein oder lassen Sie alle auf diesem Computer verfügbaren SQL Server suchen, die eine KPPPT-Datenbank" & vbNewLine & _
                      "enthalten. Dieser Vorgang kann einige Minuten dauern."

        ' This must run before anything else in the form, because Verbindung_pruefen and
        ' KPPDB_Click write to gLogW without checking it.
        LogDatei_Bereitstellen()

        ' These stay disabled until InstallDB_Click has a successful connection test, so backup
        ' and update never run on globals that have not been checked.
        Sicherung.Enabled = False
        KPPDB.Enabled = False
        UpdateInfo.Visible = False
        Updatelabel.Enabled = False
        Updatelabel.Text = "2. Aktualisieren Sie die KPPPT-Datenbank auf Version 6.06"
        SicherungsLabel.Enabled = False

    End Sub

    Private Sub Abbrechen_Click(sender As System.Object, e As System.EventArgs)

        ' With Resume Next, an error while closing the log or starting Notepad does not stop the
        ' form from closing.
        On Error Resume Next

        ' Closing the log first lets buffered entries reach the file before Notepad shows it.
        gLogW.Close()
        gLogFS.Close()

        If MsgBox("Updateprotokoll ansehen?", MsgBoxStyle.YesNo, "KPPPT Update") = MsgBoxResult.Yes Then

            ' The path is quoted so that a log path containing spaces reaches Notepad as one
            ' argument.
            Shell("notepad.exe """ & gLogdatei & """", AppWinStyle.MaximizedFocus)

        End If

        Me.Close()

    End Sub

    Private Sub Sicherung_Click(sender As System.Object, e As System.EventArgs) Handles Sicherung.Click

        Datensicherung.Show()


    End Sub

    Private Function Eingabepruefung() As Boolean

        ' The result starts as True, and each failed check sets it to False; on success the
        ' globals hold the connection data.
        Eingabepruefung = True

        If MeineServer.Text = "" Then

            MsgBox("Bitte geben Sie den Servernamen an.")
            Eingabepruefung = False
        Else

            gSQLDBName = DBName.Text
            gSQLUser = DBBenutzer.Text
            gSQLPasswort = DBPasswort.Text
            gServer = MeineServer.Text
            ' With server "SRV\INST" and port "1500", this gives "SRV\INST,1500", the comma form
            ' SQL Server uses for an explicit port.
            If Len(Portnummer.Text) <> 0 Then gServer = gServer & "," & Portnummer.Text
            ' Verbindung_pruefen builds its connection from gUrsprungsservername, so this must be
            ' set before the call below.
            gUrsprungsservername = gServer

            If Not Verbindung_pruefen(gServer) Then

                MsgBox("Der ausgewählte Server oder die Datenbank existiert nicht" & vbNewLine & "oder ist nicht erreichbar." & vbNewLine & "Bitte korrigieren Sie Ihre Eingabe.")
                MeineServer.Focus()
                Eingabepruefung = False
            Else


            End If

        End If

    End Function

    Function Verbindung_pruefen(ByVal pServer As String) As Boolean

        ' Because of Resume Next, a failing Open does not throw, and Err.Number checked right
        ' after it is the only success test.
        On Error Resume Next

        Dim cnn As New System.Data.SqlClient.SqlConnection
        Dim strVerbindung As String

        gLogW.WriteLine("[" & Date.Now.ToString & "] Testverbindung zum Server herstellen...")
        ' Uses only the globals, so gSQLPasswort, gSQLUser, gSQLDBName and gUrsprungsservername
        ' must be set before calling.
        strVerbindung = (New System.Data.SqlClient.SqlConnectionStringBuilder With {.Password = gSQLPasswort, .UserID = gSQLUser, .InitialCatalog = gSQLDBName, .DataSource = gUrsprungsservername}).ConnectionString

        cnn.ConnectionString = strVerbindung
        cnn.Open()

        ' On failure, gFehler is increased and Err is cleared, so the pending error does not carry
        ' into later checks.
        If Err.Number <> 0 Then

            gLogW.WriteLine("[" & Date.Now.ToString & "] Verbindung zum Server fehlgeschlagen. Fehler: " & Err.Number & " " & Err.Description)
            Verbindung_pruefen = False
            gFehler = gFehler + 1
            Err.Clear()

        Else
            gLogW.WriteLine("[" & Date.Now.ToString & "] Verbindung zum Server hergestellt.")
            Verbindung_pruefen = True
        End If

        ' The connection is only a probe and is closed on both paths; nothing later reuses it.
        cnn.Close()
        cnn = Nothing

    End Function

    Private Sub Abbruch_Click(sender As System.Object, e As System.EventArgs) Handles Abbruch.Click

        On Error Resume Next

        gLogW.Close()
        gLogFS.Close()

        If MsgBox("Updateprotokoll ansehen?", MsgBoxStyle.YesNo, "KPPPT Update") = MsgBoxResult.Yes Then

            Shell("notepad.exe """ & gLogdatei & """", AppWinStyle.MaximizedFocus)

        End If

        Me.Close()

    End Sub

    Private Sub KPPDB_Click(sender As System.Object, e As System.EventArgs) Handles KPPDB.Click

        gLogW.WriteLine(vbNewLine & "[" & Date.Now.ToString & "] KPPPT-Backend wird aktualisiert...")
        ' ServerUpdate works from the globals set during validation, which is why KPPDB is only
        ' enabled after InstallDB_Click succeeds.
        Call ServerUpdate()

    End Sub

    Private Sub Server_suchen_Click(sender As System.Object, e As System.EventArgs) Handles Server_suchen.Click

        ' The checks stop at the first empty field and focus it. The globals are set and the
        ' search starts only when all three fields are filled.
        If DBName.Text = "" Then

            MsgBox("Bitte geben Sie den gewünschten Namen für die KPPPT-Datenbank  an.")
            DBName.Focus()
        ElseIf DBBenutzer.Text = "" Then

            MsgBox("Bitte geben Sie den gewünschten Namen für den SQL-Benutzer an.")
            DBBenutzer.Focus()
        ElseIf DBPasswort.Text = "" Then

            MsgBox("Bitte geben Sie das gewünschte Passwort für den SQL-Benutzer an.")
            DBPasswort.Focus()
        Else

            gSQLDBName = DBName.Text
            gSQLPasswort = DBPasswort.Text
            gSQLUser = DBBenutzer.Text
            ' The wait cursor covers the search, which can take minutes, and is restored on both
            ' branches.
            Cursor = Cursors.WaitCursor
            If Server_Vorhanden() = "" Then
                MsgBox("Es wurde keine KPPPT  Datenbank auf erreichbaren lokalen SQL Servern gefunden. " & vbNewLine & "Bitte stellen Sie sicher, dass die Installation der KPPPT-Datenbank-Komponente erfolgreich durchgeführt wurde." & vbNewLine & vbNewLine & _
                        "Sollte dies sichergestellt sein und die Datenbank wurde dennoch nicht gefunden, so kann das daran liegen, " & vbNewLine & _
                        "dass zur Verbindung auf den entsprechenden Server zusätzlich zu Servername und Instanzname eine Portangabe notwendig ist.")
                Cursor = Cursors.Default
            Else
                Cursor = Cursors.Default
                ' A single match is selected automatically; with several, the list is opened so
                ' the user can pick one.
                If MeineServer.Items.Count = 1 Then
                    MeineServer.SelectedItem = MeineServer.Items.Item(0)
                Else
                    MeineServer.Focus()
                    MeineServer.DroppedDown = True
                End If
            End If
        End If

    End Sub

    Private Sub InstallDB_Click(sender As System.Object, e As System.EventArgs) Handles InstallDB.Click

        ' If validation fails, the backup and update controls stay disabled.
        If Not Eingabepruefung() Then Exit Sub

        KPPDB.Enabled = True
        Sicherung.Enabled = True
        SicherungsLabel.Enabled = True
        UpdateInfo.Visible = True
        ' This runs only after the controls are enabled and the validated globals are in place.
        Server_schon_Upgedatet()

    End Sub

End Class
