' Updates the client front end of a network installation and logs each step to a text file in the
' temp folder. The setup window first calls System_pruefen, which reads the install folder from
' the registry and the version and connection data from the ini file there into the module's
' public fields. ProgrammUpdate then copies the new files, writes the ini values, finds MS Access
' and creates the shortcuts. The log must be opened with LogDatei_Bereitstellen before any other
' routine runs, because almost all of them write to gLogW. Failures are counted in gFehler rather
' than thrown, and callers compare its value before and after a step.
Imports UpdateKPPPT_Netz_Client.Desktop_aktualisieren.WinApi
Imports Microsoft.Win32
Imports System.IO
Module AllgemeineFunktionen
    ''' <summary>
    ''' Public fields shared by all routines; FrontendAuslesen and ProgrammUpdate fill most of them
    ''' and the setup form reads the texts.
    ''' </summary>
    Public gAlleServer, gProvider, gProviderODBC As String
    Public gLogdatei, gInstallPfad, gAccessPfad As String
    Public gLogFS As FileStream
    Public gLogW As StreamWriter
    Public gSQLUser, gSQLDBName, gSQLPasswort, gUrsprungsServer, gUrsprungsServername, gUrsprungsOLEDB, gUrsprungsODBC, gUrsprungsVersion, gUrsprungsVersionClient, gClientText, gServerText, gDBText As String
    ''' <summary>
    ''' Running count of failed steps; it is only ever increased, so success is judged by comparing
    ''' it with an earlier value.
    ''' </summary>
    Public gFehler As Integer
    ''' <summary>
    ''' Folder name appended to the updater's own folder to find the files to copy, and it must keep
    ''' its leading and trailing backslashes.
    ''' </summary>
    Public Const gInstallationsOrdner = "\KPPPT606\"
    Public Const gProgrammkuerzel = "KPPPT"
    Public Const gVersion = "6.06"
    Public Const gSetupversion = " - Updateversion 6.06 vom 18.01.2023"
    Public Const gInstArt = "(Netzwerkinstallation - Client)"
    Public Const gRegKeyPath = "SOFTWARE\LORDAVEX\KPPPTSQL"
    Public Const gLinkName = "KPP Prüfungstool SQL"
    ''' <summary>
    ''' Hive number passed to the WMI registry provider in VerknuepfungenAnlegen.
    ''' </summary>
    Public Const HKEY_LOCAL_MACHINE = &H80000002
    Public Const gAlterDBName = "KPPPT"
    Public gKeineInidateiVorhanden As Boolean
    Public gVorversion As String = "KPPPT_Sicherung"
    ''' <summary>
    ''' Returns True only if the file exists and cannot be opened for read/write with an exclusive
    ''' lock, which happens while another process holds it open; a missing file gives False.
    ''' </summary>
    Public Function DateiIstGeoeffnet(ByVal fullFilePath As String) As Boolean
        Dim iFileNumber As Integer = FreeFile()
        DateiIstGeoeffnet = False
        If System.IO.File.Exists(fullFilePath) Then
            Try
                FileOpen(iFileNumber, fullFilePath, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
            Catch
                DateiIstGeoeffnet = True
            Finally
                FileClose(iFileNumber)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Must run first: it creates the shared writer that every other routine logs through.
    ''' </summary>
    Public Sub LogDatei_Bereitstellen()
        'Datei bereitstellen
        Dim LogdateiName As String = Date.Today.Day & Date.Today.Month & Date.Today.Year & "_" & Date.Now.Hour.ToString & Date.Now.Minute.ToString & Date.Now.Second.ToString
        gLogdatei = Environment.GetEnvironmentVariable("Tmp") & "\KPPPTUpdateLog_" & LogdateiName & ".txt"
        ' OpenOrCreate reuses a file of the same name and writes from its start.
        gLogFS = New FileStream(gLogdatei, FileMode.OpenOrCreate, FileAccess.Write)
        gLogW = New StreamWriter(gLogFS)
        ' AutoFlush writes each line to disk right away, so the log is complete up to the last
        ' step even if the program ends abruptly.
        gLogW.AutoFlush = True
        gLogW.WriteLine("Updateprotokoll KPPPT 6.06 (Netzwerkinstallation - Client) Updatestart: " & Date.Now)
    End Sub
    ''' <summary>
    ''' Returns "MSOLEDBSQL" when the OLE DB driver is registered and an empty string otherwise; the
    ''' ODBC check below only adds text and a log line and does not change the result.
    ''' </summary>
    Public Function Provider_Bestimmen() As String
        Provider_Bestimmen = ""

        If MSOLEDBSQLNichtInstalliert() = False Then
            Provider_Bestimmen = "MSOLEDBSQL"
            gClientText = gClientText & vbCrLf & "Provider MSOLEDBSQL ist installiert."
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Provider " & Provider_Bestimmen & " wird zur Verbindungsherstellung benutzt.")
        Else
            gClientText = gClientText & vbCrLf & "Provider MSOLEDBSQL konnte nicht gefunden werden, er wird zur Ausführung der Anwendung benötigt und muss ggf. auf den Clients installiert werden."
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Provider MSOLEDBSQL konnte nicht gefunden werden, muss installiert werden.")
        End If

        If MSODBCSQLNichtInstalliert() = False Then
            gClientText = gClientText & vbCrLf & "Provider MSODBCSQL ist installiert."
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Provider MSODBCSQL ist installiert")
        Else
            gClientText = gClientText & vbCrLf & "Provider MSODBCSQL konnte nicht gefunden werden, muss installiert werden"
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Provider MSODBCSQL konnte nicht gefunden werden, er wird zur Ausführung der Anwendung benötigt und muss ggf. auf den Clients installiert werden.")
        End If
    End Function
    ''' <summary>
    ''' A driver counts as installed when its version subkey exists under HKLM; the key is opened
    ''' only to test for it and is closed by Using.
    ''' </summary>
    Public Function MSOLEDBSQLNichtInstalliert() As Boolean
        Dim KeyPath As String = "SOFTWARE\Microsoft\Microsoft OLE DB Driver for SQL Server\Currentversion"
        Using CheckedKey As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
            If CheckedKey Is Nothing = False Then
                MSOLEDBSQLNichtInstalliert = False
            Else
                MSOLEDBSQLNichtInstalliert = True
            End If
        End Using
    End Function
    Public Function MSODBCSQLNichtInstalliert() As Boolean
        Dim KeyPath As String = "SOFTWARE\Microsoft\Microsoft ODBC Driver 17 for SQL Server\Currentversion"
        Using CheckedKey As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
            If CheckedKey Is Nothing = False Then
                MSODBCSQLNichtInstalliert = False
            Else
                MSODBCSQLNichtInstalliert = True
            End If
        End Using
    End Function
    ''' <summary>
    ''' Returns False when the file is missing or its attributes cannot be changed, and True
    ''' otherwise, including when the file was never read-only.
    ''' </summary>
    Public Function RemoveWriteProtection(ByVal sFile As String) As Boolean
        RemoveWriteProtection = True
        gLogW.WriteLine("[" & Date.Now.ToString & "] Eventuellen Schreibschutz von Datei " & sFile & " entfernen.")
        If System.IO.File.Exists(sFile) = False Then
            RemoveWriteProtection = False
            gLogW.WriteLine("[" & Date.Now.ToString & "] Datei " & sFile & " existiert nicht")
        Else
            Dim oFile As New System.IO.FileInfo(sFile)
            With oFile
                Try
                    If (.Attributes And System.IO.FileAttributes.ReadOnly) Then
                        gLogW.WriteLine("[" & Date.Now.ToString & "] Datei " & sFile & " ist schreibgeschützt...")
                        ' Xor removes the flag only because the test above has shown it is set; on
                        ' a file without the flag it would set it.
                        .Attributes = .Attributes Xor System.IO.FileAttributes.ReadOnly
                        gLogW.WriteLine("[" & Date.Now.ToString & "] Schreibschutz von Datei " & sFile & " entfernt.")
                    Else
                        gLogW.WriteLine("[" & Date.Now.ToString & "] Datei " & sFile & " ist nicht schreibgeschützt.")
                    End If
                Catch
                    RemoveWriteProtection = False
                    gLogW.WriteLine("[" & Date.Now.ToString & "] Schreibschutz von Datei " & sFile & " konnte nicht entfernt werden. Fehler: " & Err.Number & " " & Err.Description)
                End Try
            End With
        End If
    End Function
    ''' <summary>
    ''' Returns True when the copy succeeds; on failure it logs the error, raises gFehler and
    ''' returns False instead of throwing.
    ''' </summary>
    Public Function DateiKopieren(pWoher As String, pWohin As String, pDatei As String) As Boolean
        'pWoher und pWohin müssen mit \ (Backslash) enden
        'pDatei: Name des zu kopierenden Objekts
        On Error Resume Next
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Kopiere Datei " & pWoher & pDatei & " nach " & pWohin & pDatei & "...")
        Dim sNach As String = pWohin & pDatei
        Dim sVon As String = pWoher & pDatei
        ' Clearing read-only on an existing target first lets File.Copy overwrite it.
        RemoveWriteProtection(sNach)
        File.Copy(sVon, sNach, True)
        If Err.Number <> 0 Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Fehler beim Kopieren von Datei " & pDatei & " Fehler: " & Err.Number & " " & Err.Description)
            gFehler += 1
            DateiKopieren = False
        Else
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Kopiere Datei " & pDatei & " abgeschlossen.")
            DateiKopieren = True
        End If
        ' Err is cleared so the error does not stay set for the following statements.
        Err.Clear()
        ' Run again in case the freshly copied file arrived read-only, so a later update can
        ' overwrite it.
        RemoveWriteProtection(sNach)
    End Function
    ''' <summary>
    ''' pPfad must end with one backslash, which is cut off before the test; for example
    ''' "C:\Prog\KPPPT\" becomes "C:\Prog\KPPPT".
    ''' </summary>
    Public Sub PruefeOrdner(pPfad As String, pOrdnerArt As String)
        'Prüfen, ob die Pfade vorhanden sind, ggf. anlegen
        On Error Resume Next
        Dim sOrdner As String
        sOrdner = Left(pPfad, Len(pPfad) - 1)
        If Directory.Exists(sOrdner) = False Then
            'Ordner ist nicht vorhanden, wird angelegt.
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & gProgrammkuerzel & " " & pOrdnerArt & " " & sOrdner & " ist nicht vorhanden, Ordner wird angelegt...")
            ' CreateDirectory also creates missing parent folders; a failure is logged and
            ' counted, not thrown.
            Directory.CreateDirectory(sOrdner)
            If Err.Number <> 0 Then
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & gProgrammkuerzel & " " & pOrdnerArt & " " & sOrdner & " konnte nicht angelegt werden. Fehler: " & Err.Number & " " & Err.Description)
                gFehler += 1
                Err.Clear()
            Else
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & gProgrammkuerzel & " " & pOrdnerArt & " " & sOrdner & " wurde angelegt.")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the setup window with a wait cursor and blocks input while the front end is being
    ''' read, then switches the text to the update notes.
    ''' </summary>
    Public Sub System_pruefen()
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Systemprüfung...")
        Setup.Cursor = Cursors.WaitCursor
        Setup.Starttext.Text = "Systemkonfiguration wird überprüft, bitte warten...."
        Setup.Show()
        ' DoEvents lets the window paint before FrontendAuslesen blocks the UI thread.
        Application.DoEvents()
        Setup.Enabled = False
        FrontendAuslesen()
        Setup.Starttext.Text = "Hinweise zum Update:"
        Setup.Cursor = Cursors.Default
        Setup.Enabled = True
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Systemprüfung abgeschlossen" & vbCrLf)
    End Sub
    ''' <summary>
    ''' Sets gInstallPfad, the connection fields and gKeineInidateiVorhanden, and enables the update
    ''' button only when the ini file reports a lower version.
    ''' </summary>
    Public Sub FrontendAuslesen()
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontendsuche...")
        Dim CheckClientRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(gRegKeyPath)
        If CheckClientRegKey Is Nothing = False Then
            gInstallPfad = CheckClientRegKey.GetValue("InstallLocation")
            CheckClientRegKey.Close()
        Else
            ' When the program key is missing, the dialog is shown and the empty check below then
            ' decides whether to go on.
            ProgrammNichtRegistriert.ShowDialog()
        End If
        ' An empty install path ends the search; ProgrammUpdate later shows gDBText and stops for
        ' the same reason.
        If gInstallPfad = "" Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontendsuche wurde abgebrochen, die Anwendung kann daher nicht aktualisiert werden.")
            gDBText = "Die Frontendsuche wurde abgebrochen, die Anwendung kann daher nicht aktualisiert werden."
        Else
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontendsuche beendet, Fundort: " & gInstallPfad)
            'ggf. Gegenslash anhängen:
            If Right(gInstallPfad, 1) <> "\" Then
                gInstallPfad = gInstallPfad & "\"
            End If
            Dim sFile As String = gInstallPfad & "KPPPT.ini"
            If System.IO.File.Exists(sFile) = False Then
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Ini-Datei " & sFile & " konnte nicht gefunden werden, zum Aktualisieren muss der Server manuell angegeben werden.")
                gDBText = "Die Ini-Datei " & sFile & " konnte nicht gefunden werden." & vbCrLf & "Dadurch konnte der aktuelle SQL-Server, der die KPPPT-Datenbank enthält, nicht ermittelt werden," & vbCrLf &
                    "und es ist nicht bekannt, ob die KPPPT-Datenbank aktualisiert werden muss." & vbCrLf & "Zum Aktualisieren müssen Sie den Server manuell angeben."
                ' Tells ProgrammUpdate to ask for the server and to write it into the new ini
                ' file.
                gKeineInidateiVorhanden = True
            Else
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Ini-Datei " & sFile & " wird ausgelesen...")
                Dim objINIFile As New INIDatei(sFile)
                gUrsprungsVersionClient = objINIFile.WertLesen("KPPPT", "VersionFuerUpdate", "", 1024)
                ' Verbindungsdaten der KPPPT-Datenbank für die Datensicherung
                gUrsprungsServername = objINIFile.WertLesen("KPPPT", "Server", "", 1024)
                gSQLDBName = objINIFile.WertLesen("KPPPT", "Datenbank", "", 1024)
                gSQLUser = objINIFile.WertLesen("KPPPT", "Benutzer", "", 1024)
                gSQLPasswort = objINIFile.WertLesen("KPPPT", "Passwort", "", 1024)
                If gUrsprungsVersionClient = "" Then
                    gUrsprungsVersionClient = "Keine Versionsangabe gefunden"
                End If
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Version des Frontends: " & gUrsprungsVersionClient)
                If gUrsprungsVersionClient = "Keine Versionsangabe gefunden" Then
                    gClientText = gClientText & vbCrLf & "Das KPPPT-Frontend muss auf Version 6.06 aktualisiert werden"
                Else
                    ' Versions are compared as strings character by character; "6.05" is lower
                    ' than "6.06", so the update button is enabled.
                    If gVersion > gUrsprungsVersionClient Then
                        gClientText = gClientText & vbCrLf & "Das KPPPT-Frontend muss von Version " & gUrsprungsVersionClient & " auf Version 6.06 aktualisiert werden"
                        Setup.FrontendAktualisieren.Enabled = True
                    Else
                        If gVersion = gUrsprungsVersionClient Then
                            gClientText = gClientText & vbCrLf & "Das Frontend ist bereits aktuell"
                            Setup.FrontendAktualisieren.Enabled = False
                        Else
                            gClientText = gClientText & vbCrLf & "Das aktuelle Frontend hat eine höhere Version als 6.06. Bitte informieren Sie Ihren Systemadministrator."
                            Setup.FrontendAktualisieren.Enabled = False
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 on success and 2 on any failure. Every error jumps to VerknuepfungFehler and
    ''' increases gFehler.
    ''' </summary>
    Public Function VerknuepfungenAnlegen(pWas As String) As Integer
        On Error GoTo VerknuepfungFehler
        ' Opened read-only and used only to read back the stored value for the log; the write
        ' itself goes through WMI.
        Dim CheckClientRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(gRegKeyPath)
        VerknuepfungenAnlegen = 0
        On Error GoTo VerknuepfungFehler
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontendsuche...")
        Dim sVon As String = gInstallPfad & "KPPPT.accde"
        Dim sLinkOrdner As String, objRegistry, objShell As Object
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & pWas & "-Verknüpfung anlegen...")
        ' The WMI registry provider writes the value, because the key opened above cannot be
        ' written.
        objRegistry = GetObject("winmgmts:{impersonationLevel=impersonate}!\\.\root\default:StdRegProv")
        objShell = CreateObject("WScript.Shell")
        Select Case pWas
            Case "Desktop"
                sLinkOrdner = objShell.SpecialFolders("AllUsersDesktop").ToString
            Case "UserDesktop"
                sLinkOrdner = objShell.SpecialFolders("Desktop").ToString
            Case "Startmenu"
                sLinkOrdner = objShell.SpecialFolders("AllUsersStartmenu").ToString
            Case "UserStartmenu"
                sLinkOrdner = objShell.SpecialFolders("Startmenu").ToString
            ' An unknown pWas leaves the folder empty, so the shortcut path starts with a
            ' backslash.
            Case Else
                sLinkOrdner = ""
        End Select
        ' Depends on gAccessPfad, so ProgrammUpdate must find MS Access before calling this.
        Dim objShortcut As Object = objShell.CreateShortcut(sLinkOrdner & "\KPP Prüfungstool SQL.lnk")
        objShortcut.TargetPath = gAccessPfad
        ' The accde path is quoted so Access receives it as one argument even if it contains
        ' spaces.
        objShortcut.arguments = Chr(34) & sVon & Chr(34)
        objShortcut.WindowStyle = 3 '--> Startet maximiert
        objShortcut.IconLocation = gInstallPfad & "KPPPT.ico"
        objShortcut.Description = gLinkName
        objShortcut.Save()
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & pWas & "-Verknüpfung wurde angelegt.")
        ' The registry value name is pWas plus "Link", for example "DesktopLink" or
        ' "StartmenuLink".
        objRegistry.SetStringValue(HKEY_LOCAL_MACHINE, gRegKeyPath, pWas & "Link", sLinkOrdner & "\KPP Prüfungstool SQL.lnk")
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Eintrag in Registry für " & pWas & "Link: " & CheckClientRegKey.GetValue(pWas & "Link"))
        CheckClientRegKey.Close()
        RefreshDesktop()
        Exit Function
VerknuepfungFehler:
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & pWas & "-Verknüpfung konnte nicht angelegt werden, Fehler: " & Err.Number & " " & Err.Description)
        gFehler += 1
        VerknuepfungenAnlegen = 2
        ' The null-conditional Close covers the case where the error occurred before the key was
        ' opened or the key does not exist.
        CheckClientRegKey?.Close()
        Exit Function
    End Function
    ''' <summary>
    ''' Aktualisiert das Frontend in gInstallPfad auf Version 6.06 und legt die Verknüpfungen neu an.
    ''' Erfolg oder Misserfolg richtet sich nur nach den Fehlern dieses Updates.
    ''' </summary>
    Public Sub ProgrammUpdate()
        ' Error count before the update; only errors added after this point decide the result.
        Dim iFehlerVorher As Integer = gFehler
        ' Source folder is the updater's own folder plus gInstallationsOrdner; for an updater in
        ' "D:\Update" this gives "D:\Update\KPPPT606\".
        Dim sQuelle As String = New FileInfo(Application.ExecutablePath).DirectoryName & gInstallationsOrdner
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontend wird auf Version " & gVersion & " aktualisiert...")
        If gInstallPfad = "" Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Kein Installationsordner bekannt, das Frontend wurde nicht aktualisiert.")
            MsgBox(gDBText)
            Exit Sub
        End If
        ' Without an ini file the server is unknown, so the user must enter it; an empty entry or
        ' Cancel ends the update before any file is changed.
        If gKeineInidateiVorhanden Then
            Dim sServer As String = InputBox("Bitte geben Sie den SQL Server an, der die KPPPT-Datenbank enthält (SERVERNAME\INSTANZNAME):", "KPPPT Update")
            If sServer = "" Then
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Kein Server angegeben, das Frontend wurde nicht aktualisiert.")
                MsgBox("Ohne Angabe des SQL Servers kann das Frontend nicht aktualisiert werden.")
                Exit Sub
            End If
            gUrsprungsServername = sServer
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Server manuell angegeben: " & sServer)
        End If
        ' The folder is checked and created before the files are copied into it.
        PruefeOrdner(gInstallPfad, "Installationsordner")
        DateiKopieren(sQuelle, gInstallPfad, "KPPPT.accde")
        DateiKopieren(sQuelle, gInstallPfad, "KPPPT.ico")
        Dim objINIFile As New INIDatei(gInstallPfad & "KPPPT.ini")
        ' The server is written only when no ini existed, so an existing server setting is kept;
        ' the version is always written.
        If gKeineInidateiVorhanden Then objINIFile.WertSchreiben("KPPPT", "Server", gUrsprungsServername)
        objINIFile.WertSchreiben("KPPPT", "VersionFuerUpdate", gVersion)
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Ini-Datei " & gInstallPfad & "KPPPT.ini: VersionFuerUpdate = " & gVersion & " eingetragen.")
        ' The default value of the App Paths key holds the full path to MSACCESS.EXE; if the key
        ' is missing, gAccessPfad keeps its earlier value.
        Using AccessKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE")
            If AccessKey IsNot Nothing Then gAccessPfad = AccessKey.GetValue("")
        End Using
        If gAccessPfad = "" Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Fehler: Der Pfad von MS Access konnte nicht ermittelt werden.")
            gFehler += 1
        Else
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Pfad von MS Access: " & gAccessPfad)
        End If
        ' Return codes are ignored here; a failure still counts because VerknuepfungenAnlegen
        ' raises gFehler.
        VerknuepfungenAnlegen("Desktop")
        VerknuepfungenAnlegen("Startmenu")
        ' Equal counts mean no step of this update failed, so the button is disabled and the
        ' cancel button is relabelled as finished.
        If gFehler = iFehlerVorher Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Das Frontend wurde auf Version " & gVersion & " aktualisiert.")
            MsgBox("Das KPPPT-Frontend wurde auf Version 6.06 aktualisiert.")
            Setup.FrontendAktualisieren.Enabled = False
            Setup.Abbrechen.Text = "Fertig!"
        Else
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Das Update des Frontends ist fehlgeschlagen.")
            MsgBox("Das Update des KPPPT-Frontends auf Version 6.06 ist fehlgeschlagen. Bitte kontrollieren Sie das Updateprotokoll " & gLogdatei & ".")
        End If
    End Sub
    ''' <summary>
    ''' Reads the ProgID in CurVer; for "Access.Application.16" the split gives "Access",
    ''' "Application", "16", and the third part is reported.
    ''' </summary>
    Public Function GetMSAccessInformation() As String
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Suche installierte Access Version")
        GetMSAccessInformation = ""
        Dim OfficeVerPath As String = "Access.Application\CurVer"
        Dim OfficeVerKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(OfficeVerPath)
        Dim OfficeVer As String
        Dim versionData() As String
        Using OfficeVerKey
            If OfficeVerKey IsNot Nothing Then
                OfficeVer = OfficeVerKey.GetValue("")
                versionData = OfficeVer.Split(New Char() {"."})
                GetMSAccessInformation = "MS Access Version " & versionData(2) & " gefunden"
            End If
        End Using
        ' An empty result means no CurVer key was found; this is counted as an error and reported
        ' in the log and in gClientText.
        If GetMSAccessInformation = "" Then
            GetMSAccessInformation = "Fehler: Keine passende MS Access Version gefunden"
            gFehler += 1
        End If
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & GetMSAccessInformation)
        gClientText = gClientText & vbCrLf & GetMSAccessInformation
    End Function
    Public Function fVS(ByVal strText As String) As String
        On Error Resume Next

        Dim strZeichen As String
        Dim lngCode As Integer
        Dim varText As String = ""
        Dim i As Integer

        For i = 1 To Len(strText)
            strZeichen = Mid(strText, i, 1)
            lngCode = Asc(strZeichen)

            If (i Mod 2 = 0) Then
                lngCode = lngCode + 1
            Else
                lngCode = lngCode - 1
            End If

            ' Keeps codes in 1 to 255: a code of 255 at an even position becomes 256 and then 1.
            If (lngCode > 255) Then
                lngCode = lngCode - 255
            End If

            ' A code of 1 at an odd position becomes 0 and then 255.
            If (lngCode < 1) Then
                lngCode = 255 + lngCode
            End If

            varText = varText & Chr(lngCode)
        Next

        fVS = varText
    End Function
End Module
