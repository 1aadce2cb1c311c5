''' <summary>
''' Writes a SQL Server backup of the configured database into a folder the user picks. On load, the
''' form suggests a timestamped subfolder name in KPPVorVersion, and DataPath can fill the folder
''' field through a folder dialog. Sicherung_Click builds its connection from the global credentials
''' and forms the target folder from the chosen path plus that name. It makes sure that folder
''' exists with PruefeOrdner, then runs BACKUP DATABASE to write KPPPT.bak there. Progress and
''' errors go to the shared log writer gLogW; the form closes on success and stays open on failure.
''' </summary>
Public Class Datensicherung
    ''' <summary>
    ''' Final backup folder, always ending in a backslash, built from the chosen path and the
    ''' suggested subfolder name.
    ''' </summary>
    Dim strDatenpfad As String

    Private Sub Sicherung_Click(sender As Object, e As EventArgs) Handles Sicherung.Click
        Dim cnSicherung As New SqlClient.SqlConnection
        Dim cmd As New SqlClient.SqlCommand
        Dim source As String

        ' Verbindung zum SQL Server aufbauen
        source = (New SqlClient.SqlConnectionStringBuilder With {.Password = gSQLPasswort, _
                   .UserID = gSQLUser, _
                   .InitialCatalog = gSQLDBName, _
                   .DataSource = gUrsprungsservername}).ConnectionString
        gLogW.WriteLine("[" & Date.Now.ToString & "] Verbindung zum Server herstellen...")
        cnSicherung.ConnectionString = source
        ' The connection is opened before the path is checked, so the empty-path branch below has
        ' to close it again.
        cnSicherung.Open()

        If Datenpfad.Text = "" Then
            MsgBox("Bitte geben Sie den Sicherungspfad an.")
            cnSicherung.Close()
            Datenpfad.Focus()
            Exit Sub
        End If

        gLogW.WriteLine("[" & Date.Now.ToString & "] KPPPT-Datenbank-Sicherung...")
        ' Adds a backslash only if one is missing, so "C:\Sich" and "C:\Sich\" both become
        ' "C:\Sich\"; because the empty case has already returned, Chars(Len - 1) always has a
        ' character to read.
        If Not (Datenpfad.Text.Chars((Len(Datenpfad.Text) - 1)) = "\") Then
            Datenpfad.Text = Datenpfad.Text & "\"
        End If
        strDatenpfad = Datenpfad.Text & KPPVorVersion.Text & "\"
        PruefeOrdner(strDatenpfad, "Sicherungsordner")
        ' From here on, any runtime error jumps to SichernFehler, which closes the connection and
        ' leaves the form open so the user can pick another folder.
        On Error GoTo SichernFehler

        gLogW.WriteLine("[" & Date.Now.ToString & "] KPPPT-Backend wird gesichert...")
        Me.Cursor = Cursors.WaitCursor
        cmd.Connection = cnSicherung
        cmd.CommandType = CommandType.Text
        ' A backup takes as long as the database needs, so the command has no time limit.
        cmd.CommandTimeout = 0
        cmd.CommandText = "BACKUP DATABASE @DbName TO DISK = @Pfad"
        cmd.Parameters.AddWithValue("@DbName", gSQLDBName)
        ' BACKUP resolves this path on the SQL Server machine, not on this client, which is why
        ' the hint text asks for a location the server can reach.
        cmd.Parameters.AddWithValue("@Pfad", strDatenpfad & "KPPPT.bak")
        cmd.ExecuteNonQuery()
        Me.Cursor = Cursors.Default
        gLogW.WriteLine("[" & Date.Now.ToString & "] KPPPT-Backend-Sicherung beendet. Gesichert auf: " & strDatenpfad)
        gLogW.WriteLine("[" & Date.Now.ToString & "] KPPPT-Sicherung beendet.")
        MsgBox("Die Sicherung der Altdaten war erfolgreich.")
        cnSicherung.Close()
        cnSicherung = Nothing
        Me.Close()
        Exit Sub

SichernFehler:
        Me.Cursor = Cursors.Default
        MsgBox("Die Sicherung des Backends war nicht erfolgreich. Bitte kontrollieren Sie das Installationsprotokoll")
        gLogW.WriteLine("[" & Date.Now.ToString & "] KPPPT-Backend-Sicherung fehlerhaft." & Err.Number & " " & Err.Description)
        cnSicherung.Close()
    End Sub


    Private Sub DataPath_Click(sender As Object, e As EventArgs) Handles DataPath.Click
        If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
            ' Cancelling the dialog leaves the previous text unchanged.
            Datenpfad.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub


    Private Sub Abbruch_Click(sender As Object, e As EventArgs) Handles Abbruch.Click
        Me.Close()
    End Sub

    Private Sub Datensicherung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim bakName As String
        ' Gives ddMMyyyy_HHmmss. The format "00" only pads to at least two digits, so the year
        ' keeps all four.
        bakName = Format(Date.Today.Day, "00") & Format(Date.Today.Month, "00") & Format(Date.Today.Year, "00") & "_" & _
            Format(Date.Now.Hour, "00") & Format(Date.Now.Minute, "00") & Format(Date.Now.Second, "00")
        ' Sicherungsnamen vorschlagen
        KPPVorVersion.Text = "KPPPT_Sicherung_" & bakName
        Hinweise.Text = "Bitte geben Sie den Ordner an, in dem eine Sicherungsdatei der " & vbNewLine & _
            "SQL Server Datenbank " & gSQLDBName & "  gespeichert werden soll." & vbNewLine & _
            "Wählen Sie hierzu einen Ort aus, der von dem SQL Server aus erreichbar ist." & _
            "Insbesondere bei Memberservern der FI ist dies ausschließlich die lokale Festplatte C:"
    End Sub
End Class
