Imports Microsoft.Win32
Imports System.IO
Imports System.Data.Sql
Imports System.IO.Path
Imports System.Data.SqlClient



Module AllgemeineFunktionen


#Region "Globale Variablen - zentrale Variable"

    Public gServer As String
    Public gAlleServer As String
    ''' <summary>
    ''' Counts failed file copies and folder creations; DateiKopieren and PruefeOrdner each add one
    ''' per failure and never reset it.
    ''' </summary>
    Public gFehler As Integer
    Public gLogdatei As String
    Public gInstallPfad As String
    Public gAccessPfad As String
    ''' <summary>
    ''' gLogFS and gLogW are created once by LogDatei_Bereitstellen, and every other routine here
    ''' writes through gLogW, so that sub must run before any of them.
    ''' </summary>
    Public gLogFS As FileStream
    Public gLogW As StreamWriter
    Public gSQLUser As String
	''' <summary>
	''' Together with gSQLUser and gSQLPasswort, this forms the SQL login that every connection in
	''' this module builds its connection string from.
	''' </summary>
	Public gSQLDBName As String
	    ''' <summary>
	    ''' Data source for the reachability test and the version query; ProgrammDBVorhanden takes
	    ''' its server as a parameter instead.
	    ''' </summary>
	    Public gUrsprungsservername As String
    ''' <summary>
    ''' Holds what Pruefe_Version returned: a version text, "0.0" when the connection failed, or
    ''' "Version fehlt" when no version could be read.
    ''' </summary>
    Public gUrsprungsVersion As String
    Public gSQLPasswort As String
    Public gClientText As String
    Public gServerText As String
    Public gDBText As String
    Public Const gProgrammkuerzel As String = "KPPPT"
    ''' <summary>
    ''' Compared as text against the version read from the database in Server_schon_Upgedatet, so
    ''' its format must match the DBVersion column's format.
    ''' </summary>
    Public Const gVersion As String = "6.06"
    Public Const gAktuelleVersionInt As Integer = 606
    ''' <summary>
    ''' Wrapped in backslashes to fit the trailing-separator convention that DateiKopieren and
    ''' PruefeOrdner expect of folder paths.
    ''' </summary>
    Public Const gInstallationsOrdner As String = "\KPPPT606\"
    Public Const gSetupversion As String = " - Updateversion 6.06 vom 18.01.2023"
    Public Const gInstArt As String = "(Netzwerkinstallation)"
    Public Const gKeyPathAT As String = "SOFTWARE\LORDAVEX\KPPPTSQL"
    Public Const gLinkName As String = "KPP Prüfungstool SQL"
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002

#End Region
    Sub LogDatei_Bereitstellen()
        ' Parts are joined without zero padding, so 9:05:07 yields "957"; two different times can
        ' therefore produce the same name.
        Dim Zeitstempel As String = DateTime.Today.Day & DateTime.Today.Month & DateTime.Today.Year & "_" & DateTime.Now.Hour.ToString & DateTime.Now.Minute.ToString & DateTime.Now.Second.ToString

        gLogdatei = Environment.GetEnvironmentVariable("Tmp") & "\KPPPTUpdateLog_" & Zeitstempel & ".txt"
        ' OpenOrCreate reuses a file of the same name instead of failing, and writing starts at
        ' its beginning.
        gLogFS = New FileStream(gLogdatei, FileMode.OpenOrCreate, FileAccess.Write)
        gLogW = New StreamWriter(gLogFS)
        ' Flushing after each line keeps the log complete on disk even if the program stops
        ' abruptly.
        gLogW.AutoFlush = True
        gLogW.WriteLine("Updateprotokoll KPPPT 6.06 " & gInstArt & " Updatestart: " & Now)
    End Sub

    ''' <summary>
    ''' Returns False when the file is missing or the attribute change throws, and True otherwise,
    ''' including when the file was not read-only to begin with.
    ''' </summary>
    Function RemoveWriteProtection(sFile As String) As Boolean
        ' wenn Datei existiert...
        Dim bReturn As Boolean = True
        gLogW.WriteLine("[" & Date.Now.ToString _
                    & "] Eventuellen Schreibschutz von Datei " & sFile & " entfernen.")
        If (File.Exists(sFile) = False) Then
            bReturn = False
            gLogW.WriteLine("[" & Date.Now.ToString _
                 & "] Datei " & sFile & " existiert nicht")
        Else
            ' dann neues Fileinfo-Objekt erstellen...
            Dim fi As New FileInfo(sFile)

            With fi
                Try
                    ' Testen ob readonly gesetzt ist...
                    If (.Attributes And FileAttributes.ReadOnly) Then
                        ' und ggfs. löschen.
                        gLogW.WriteLine("[" & Date.Now.ToString _
                         & "] Datei " & sFile & " ist schreibgeschützt...")
                        ' Xor only clears the flag here because the If above has already confirmed
                        ' it is set; on an unset flag it would set it instead.
                        .Attributes = .Attributes Xor FileAttributes.ReadOnly
                        gLogW.WriteLine("[" & Date.Now.ToString _
                         & "] Schreibschutz von Datei " & sFile & " entfernt.")
                    Else
                        gLogW.WriteLine("[" & Date.Now.ToString _
                         & "] Datei " & sFile & " ist nicht schreibgeschützt.")
                    End If
                Catch
                    ' Err still carries the details of the exception caught here, so the log line
                    ' below can report its number and text.
                    bReturn = False
                    gLogW.WriteLine("[" & Date.Now.ToString _
                     & "] Schreibschutz von Datei " & sFile & " konnte nicht entfernt werden. Fehler: " & Err.Number & " " & Err.Description)
                End Try
            End With
        End If
        RemoveWriteProtection = bReturn
    End Function

    ''' <summary>
    ''' Returns True on success; on failure it logs the error, adds one to gFehler and returns False
    ''' instead of throwing.
    ''' </summary>
    Function DateiKopieren(pWoher As String, pWohin As String, pDatei As String) As Boolean
        ' Zieldatei überschreiben 
        Dim ZielDatei, QuellDatei As String

        On Error Resume Next

        gLogW.WriteLine("[" & Date.Now.ToString() _
                & "] Kopiere Datei " & pWoher & pDatei & " nach " & pWohin & pDatei & "...")

        ' The parts are joined directly, so pWoher and pWohin must end with a path separator:
        ' "C:\A\" plus "x.dll" gives "C:\A\x.dll".
        ZielDatei = pWohin & pDatei
        QuellDatei = pWoher & pDatei

        ' Clears read-only on an existing target so the overwrite is not refused; when the target
        ' does not exist yet, this only logs that and its False result is ignored.
        RemoveWriteProtection(ZielDatei)
        ' Under On Error Resume Next a failing copy does not throw; it only sets Err, which the
        ' next check reads.
        File.Copy(QuellDatei, ZielDatei, True)
        If Err.Number <> 0 Then
            gLogW.WriteLine("[" & Date.Now.ToString() _
            & "] Fehler beim Kopieren von Datei " & pDatei & " Fehler: " & Err.Number & " " & Err.Description)
            gFehler = gFehler + 1
            DateiKopieren = False
        Else
            gLogW.WriteLine("[" & Date.Now.ToString() _
               & "] Kopiere Datei " & pDatei & " abgeschlossen.")
            DateiKopieren = True
        End If
        Err.Clear()
        ' Runs again after the copy so that the target is left without the read-only flag.
        RemoveWriteProtection(ZielDatei)
    End Function

    ''' <summary>
    ''' pPfad must end with a separator; creation errors are logged and counted in gFehler rather
    ''' than raised.
    ''' </summary>
    Sub PruefeOrdner(pPfad As String, pOrdnerArt As String)
        ' Überprüft, ob das angegebene Installationsverzeichnis existiert. Wenn dies nicht der Fall ist, wird das Verzeichnis angelegt.
        Dim OrdnerPfad As String
        On Error Resume Next
        ' Drops the last character, which is expected to be the trailing separator: "C:\KPPPT606\"
        ' becomes "C:\KPPPT606".
        OrdnerPfad = Left(pPfad, Len(pPfad) - 1)


        If Not IO.Directory.Exists(OrdnerPfad) Then
            gLogW.WriteLine("[" & Now.ToString & "] " &
            "KPPPT " & pOrdnerArt & " " & OrdnerPfad & " ist nicht vorhanden, Ordner wird angelegt...")
            ' CreateDirectory also creates any missing parent folders along the path.
            IO.Directory.CreateDirectory(OrdnerPfad)
            If Err.Number <> 0 Then
                gLogW.WriteLine("[" & Now.ToString & "] " &
                "KPPPT " & pOrdnerArt & " " & OrdnerPfad & " konnte nicht angelegt werden. Fehler: " & Err.Number & " " & Err.Description)
                gFehler = gFehler + 1
                Err.Clear()
            Else
                gLogW.WriteLine("[" & Now.ToString & "] " &
                "KPPPT " & pOrdnerArt & " " & OrdnerPfad & " wurde angelegt.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the instance part of a "server\instance" name, or the default instance name when
    ''' there is no backslash.
    ''' </summary>
    Function FindInstance(pServer As String) As String
        If InStr(1, pServer, "\") Then
            ' The length passed to Mid exceeds what remains, so Mid simply returns everything
            ' after the first backslash: "SRV\INST" gives "INST".
            FindInstance = Mid(pServer, InStr(1, pServer, "\") + 1, Len(pServer) - 1)
        Else
            FindInstance = "MSSQLSERVER"
        End If
    End Function

    ''' <summary>
    ''' Runs the database check while the Setup form is shown but disabled with a wait cursor, then
    ''' re-enables it.
    ''' </summary>
    Sub System_pruefen()

        gLogW.WriteLine("[" & DateTime.Now.ToString & "] " &
            "Systemprüfung...")


        ' Cursor auf Lademodus schalten
        Setup.Cursor = Cursors.WaitCursor


        ' Fensterelemente sperren bis Hardwareprüfung abgeschlossen

        ' Setupfenster sichtbar machen
        Setup.Show()
        ' Lets the form paint before it is disabled and the blocking database check starts.
        System.Windows.Forms.Application.DoEvents()
        Setup.Enabled = False

		
        'Prüfen, ob SQL Server mit KPPPT vorhanden ist und welche Version die Datenbank hat
        Server_schon_Upgedatet()
		
        ' Cursor auf normal zurück setzen
        Setup.Cursor = Cursors.Default

        Setup.Enabled = True
        gLogW.WriteLine("[" & DateTime.Now.ToString & "] " &
             "Systemprüfung abgeschlossen" & vbNewLine)
    End Sub

    ''' <summary>
    ''' Opens one test connection only to report reachability; on success it closes it and lets
    ''' Pruefe_Version open its own connection to read the version.
    ''' </summary>
    Sub Server_schon_Upgedatet()
        On Error Resume Next
        Dim SQLServer1 As New SqlClient.SqlConnection
        Dim sourceConnectionString1 As String

        gLogW.WriteLine("[" & Date.Now.ToString _
        & "]" & " Aktuelle Version der KPPPT-Datenbank wird überprüft...")

        'Verbindung zum Server herstellen
        gLogW.WriteLine("[" & Date.Now.ToString _
               & "]" & " Verbindung zum Server herstellen...")

        ' Both this builder and the one in Pruefe_Version use the same four globals, so both
        ' connections reach the same server and database.
        sourceConnectionString1 = (New SqlConnectionStringBuilder With {.Password = gSQLPasswort, .UserID = gSQLUser, .InitialCatalog = gSQLDBName, .DataSource = gUrsprungsservername}).ConnectionString

        SQLServer1.ConnectionString = sourceConnectionString1
        SQLServer1.Open()
		
        If Err.Number <> 0 Then
            MsgBox("Der angegebene Server oder die Datenbank existiert nicht oder ist nicht erreichbar. Bitte stellen Sie sicher, dass die Angaben korrekt sind und versuchen Sie es erneut.")
            gLogW.WriteLine("[" & Date.Now.ToString _
                & "] Verbindung zum Server fehlgeschlagen. Fehler: " & Err.Number & " " & Err.Description)
            Err.Clear()
            Exit Sub
        Else
            gLogW.WriteLine("[" & Date.Now.ToString _
        & "]" & " Verbindung zum Server hergestellt.")
            ' The reachability test is finished at this point, so the connection is closed before
            ' Pruefe_Version opens a second one.
            SQLServer1.Close()
            SQLServer1 = Nothing

            ' -----------------------------------------------------------------------------
            'Bestehende Version auf dem Server herausfinden und mit der Frontend-Version vergleichen
            ' -----------------------------------------------------------------------------
            gUrsprungsVersion = Pruefe_Version()
            ' The values are strings, so this tests for equal text rather than equal numbers.
            If gVersion = gUrsprungsVersion Then
                Setup.UpdateInfo.Text = "2. Die KPPPT-Datenbank ist bereits aktuell"
                Setup.KPPDB.Enabled = False
                Setup.Updatelabel.Visible = False
            Else
                ' This is a text comparison, character by character: "6.06" > "5.12" because "6" >
                ' "5", and the "0.0" from a failed read also sorts lower, which enables the update
                ' button; "Version fehlt" sorts above "6.06" because letters sort after digits.
                If gVersion > gUrsprungsVersion Then
                    Setup.UpdateInfo.Text = "2. Die KPPPT-Datenbank muss von Version " & gUrsprungsVersion & " auf Version 6.06 aktualisiert werden."
                    Setup.KPPDB.Enabled = True
                    Setup.Updatelabel.Visible = False
                Else
                    Setup.UpdateInfo.Text = "2. Die KPPPT-Datenbank hat eine höhere Version als 6.06. Bitte informieren Sie Ihren Systemadministrator."
                    Setup.KPPDB.Enabled = False
                    Setup.Updatelabel.Visible = False
                End If
            End If

        End If
       
    End Sub

    ''' <summary>
    ''' Returns the DBVersion text on success, "0.0" when the connection fails, and "Version fehlt"
    ''' when the query fails or yields nothing.
    ''' </summary>
    Function Pruefe_Version() As String
        On Error Resume Next

        Dim SQLServer2 As New SqlClient.SqlConnection
        Dim command As New SqlClient.SqlCommand
        Dim sourceConnectionString2 As String

        gLogW.WriteLine("[" & Date.Now.ToString _
           & "]" & " Aktuelle Version der KPPPT-Datenbank auf SQL Server " & gUrsprungsservername & " wird überprüft...")

        'Verbindung zum Server herstellen
        gLogW.WriteLine("[" & Date.Now.ToString _
               & "]" & " Verbindung zum Server herstellen...")

        sourceConnectionString2 = (New SqlConnectionStringBuilder With {.Password = gSQLPasswort, .UserID = gSQLUser, .InitialCatalog = gSQLDBName, .DataSource = gUrsprungsservername}).ConnectionString
        SQLServer2.ConnectionString = sourceConnectionString2
        SQLServer2.Open()
        If Err.Number <> 0 Then
            MsgBox("Der ausgewählte Server " & gUrsprungsservername & " oder die Datenbank existiert nicht oder ist nicht erreichbar. Bitte stellen Sie sicher, dass die Angaben im aktuell installierten Frontend korrekt sind und versuchen Sie es erneut.")
            gLogW.WriteLine("[" & Date.Now.ToString _
                & "] Verbindung zum Server fehlgeschlagen. Fehler: " & Err.Number & " " & Err.Description)
            Err.Clear()
            ' "0.0" marks a connection failure, which is distinct from "Version fehlt" for a
            ' missing value.
            Pruefe_Version = "0.0"
            Exit Function
        Else
            gLogW.WriteLine("[" & Date.Now.ToString _
        & "]" & " Verbindung zum Server hergestellt.")
            gLogW.WriteLine("[" & Date.Now.ToString _
           & "]" & " Versionsnummer wird ausgelesen...")
            command.Connection = SQLServer2
            command.CommandType = CommandType.Text
            command.CommandText = "Select DBVersion from dbo._tabVersion where DBVersion is not NULL"
            ' ExecuteScalar takes the first column of the first row; with no matching row it
            ' returns Nothing, and with several rows the statement fixes no order for which one
            ' comes first.
            Pruefe_Version = command.ExecuteScalar()

            ' A conversion failure while assigning the scalar to the String result also lands
            ' here, because Resume Next turns it into an Err value.
            If Err.Number <> 0 Then
                gLogW.WriteLine("[" & Date.Now.ToString _
                    & "] Version konnte nicht ausgelesen werden. Fehler: " & Err.Number & " " & Err.Description)
                Err.Clear()
                Pruefe_Version = "Version fehlt"
            Else
                ' In VB string comparison Nothing equals "", so an empty result set also falls
                ' through to "Version fehlt".
                If Pruefe_Version <> "" Then
                    gLogW.WriteLine("[" & Date.Now.ToString _
                        & "] Versionsnummer ausgelesen: Aktuelle Version der KPPPT-Datenbank: " & Pruefe_Version)
                Else
                    Pruefe_Version = "Version fehlt"
                    gLogW.WriteLine("[" & Date.Now.ToString _
                            & "] Versionsnummer fehlt.")
                End If
            End If

            command = Nothing
            SQLServer2.Close()
            SQLServer2 = Nothing
        End If
    End Function

    ''' <summary>
    ''' Keeps only local instances that also accept a login to the configured database, filling both
    ''' gAlleServer and the Setup.MeineServer list.
    ''' </summary>
    Function Server_Vorhanden() As String
        ' Prüft ob ein SQL-Server verfügbar ist.
        ' Rückgabe ist die Liste der gefundenen Server

        Dim StoredInstance, Version As String

        ' GetDataSources returns one row per advertised instance, with server name, instance name,
        ' clustered flag and version in columns 0 to 3.
        Dim instance As Sql.SqlDataSourceEnumerator = Sql.SqlDataSourceEnumerator.Instance

        Dim table As DataTable = instance.GetDataSources()

        gAlleServer = ""
        Setup.MeineServer.Items.Clear()
        For Each row As DataRow In table.Rows
            ' Only instances running on this computer are considered; instances on other machines
            ' are skipped.
            If My.Computer.Name = row(0).ToString Then
                Err.Clear()
                ' A blank instance name means the default instance, which is addressed by the
                ' server name alone.
                If row(1).ToString <> "" Then
                    StoredInstance = row(0).ToString & "\" & row(1).ToString
                Else
                    StoredInstance = row(0).ToString
                End If
                Version = row(3).ToString
                If Len(Version) = 0 Then
                    Version = "Version unbekannt"
                End If
                ' Each local candidate costs a real connection attempt with the global
                ' credentials, so those must be set before this function runs.
                If ProgrammDBVorhanden(StoredInstance) = True Then
                    gLogW.WriteLine("[" & Date.Now.ToString _
                                    & "] Server gefunden: " & StoredInstance)

				
                    gLogW.WriteLine("[" & Date.Now.ToString _
                                    & "] Version gefunden: " & Version)
								
                    ' Nächste Instanz abfragen und zur Gesamtliste hinzufügen
                    gAlleServer = gAlleServer & vbNewLine & StoredInstance
                    Setup.MeineServer.Items.Add(StoredInstance)
                    gLogW.WriteLine("[" & Date.Now.ToString _
                            & "] Server zu Auswahlliste hinzugefügt: " & StoredInstance)
					
                    gLogW.WriteLine("[" & Date.Now.ToString _
                            & "] Version zu Auswahlliste hinzugefügt: " & Version)

                End If
            End If
        Next
        ' An empty return value means no local instance accepted the connection.
        Server_Vorhanden = gAlleServer

        If Server_Vorhanden <> "" Then
            gLogW.WriteLine("[" & Date.Now.ToString _
                    & "] Erreichbare Microsoft SQL Server gefunden:" & gAlleServer)
        Else
            gLogW.WriteLine("[" & Date.Now.ToString _
                    & "] Keine erreichbaren Microsoft SQL Server gefunden")
        End If

    End Function
    Function fVS(ByVal strText As String) As String
        'SCHLÜSSELFUNKTION / VERSCHLÜSSELN
        On Error Resume Next
        Dim strZeichen As String
        Dim lngASCIIZeichen As Long
        Dim strKennwort As String
        Dim lngI As Long
        strKennwort = ""

        For lngI = 1 To Len(strText)
            strZeichen = Mid(strText, lngI, 1)
            lngASCIIZeichen = Asc(strZeichen)

            If lngI Mod 2 = 0 Then
                lngASCIIZeichen = lngASCIIZeichen + 1
            Else
                lngASCIIZeichen = lngASCIIZeichen - 1
            End If

            ' Wraps by 255, not 256, so code 255 at an even position becomes 1, and fES turns 1 at
            ' an even position back into 255.
            If lngASCIIZeichen > 255 Then
                lngASCIIZeichen = lngASCIIZeichen - 255
            End If

            If lngASCIIZeichen < 1 Then
                lngASCIIZeichen = 255 + lngASCIIZeichen
            End If

            strKennwort = strKennwort & Chr(lngASCIIZeichen)

        Next
        fVS = strKennwort
    End Function
    Function fES(ByVal strText As String) As String
        'SCHLÜSSELFUNKTION / ENTSCHLÜSSELN
        On Error Resume Next
        Dim strZeichen As String
        Dim lngASCIIZeichen As Long
        Dim strKennwort As String
        Dim lngI As Long
        strKennwort = ""

        For lngI = 1 To Len(strText)
            strZeichen = Mid(strText, lngI, 1)
            lngASCIIZeichen = Asc(strZeichen)

            ' The parity test is the opposite of the one in fVS, which is what makes the two
            ' functions undo each other.
            If lngI Mod 2 <> 0 Then
                lngASCIIZeichen = lngASCIIZeichen + 1
            Else
                lngASCIIZeichen = lngASCIIZeichen - 1
            End If

            If lngASCIIZeichen > 255 Then
                lngASCIIZeichen = lngASCIIZeichen - 255
            End If

            If lngASCIIZeichen < 1 Then
                lngASCIIZeichen = 255 + lngASCIIZeichen
            End If

            strKennwort = strKennwort & Chr(lngASCIIZeichen)
        Next
        fES = strKennwort
    End Function

    ''' <summary>
    ''' Returns True only if a connection to the given server, with the global login and database
    ''' name, opens without error.
    ''' </summary>
    Function ProgrammDBVorhanden(ByVal pServermitPort As String) As Boolean
        ' Überprüft, ob auf pServermitPort eine KPPPT-Datenbank vorhanden ist und ob man sich darauf verbinden kann.
        ' Kompatibel zu SQL-Datenbank.
        
        ' Benötigte Deklarationen:
        Dim SQLServer1 As New SqlClient.SqlConnection
        Dim sourceConnectionString1 As String

        gLogW.WriteLine("[" & Date.Now.ToString _
            & "] Suche SQL Server mit KPPPT...")

        'Verbindung zum Server herstellen

        On Error Resume Next
        ' On Error is set just before this line, so a malformed server name that makes the builder
        ' or Open fail ends up in Err instead of throwing.
        sourceConnectionString1 = (New SqlConnectionStringBuilder With {.Password = gSQLPasswort, .UserID = gSQLUser, .DataSource = pServermitPort, .InitialCatalog = gSQLDBName}).ConnectionString
        SQLServer1.ConnectionString = sourceConnectionString1
        SQLServer1.Open()
        If Err.Number = 0 Then
            ProgrammDBVorhanden = True
        Else
            ProgrammDBVorhanden = False
        End If

        Err.Clear()
        ' Runs whether or not Open succeeded; Err is cleared first, so any error from closing
        ' cannot leak to the caller's checks.
        SQLServer1.Close()
        SQLServer1 = Nothing

        gLogW.WriteLine("[" & Date.Now.ToString _
            & "] Suche SQL Server mit KPPPT abgeschlossen." & vbNewLine)

    End Function
End Module
