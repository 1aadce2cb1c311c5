' Test helper: Mono's registry (MONO_REGISTRY_PATH) and a front-end folder made for each test, a
' fresh %Tmp% folder for the log, and the program's own Setup form.
Friend Module Start
    Private ReadOnly Wurzel As String = Path.Combine(Path.GetTempPath(), "kppclient_" & Guid.NewGuid().ToString("N"))
    Private Const Schluessel As String = "SOFTWARE\LORDAVEX\KPPPTSQL"
    Private ReadOnly Treiber As String() = {"SOFTWARE\Microsoft\Microsoft OLE DB Driver for SQL Server\Currentversion",
                                            "SOFTWARE\Microsoft\Microsoft ODBC Driver 17 for SQL Server\Currentversion"}
    Friend Const AccessPfad As String = "/opt/office/MSACCESS.EXE"

    Friend ReadOnly Property Formular As Setup
        Get
            Return UpdateKPPPT_Netz_Client.My.MyProject.Forms.Setup
        End Get
    End Property

    Friend Function Ordner(name As String) As String
        Dim o As String = Path.Combine(Wurzel, name & "_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(o)
        Return o
    End Function

    ' A front end with KPPPT.ini of that version naming the stand-in's database, or without ini.
    Friend Function Frontend(Optional version As String = "6.05") As String
        Dim o As String = Ordner("frontend")
        If version IsNot Nothing Then
            File.WriteAllText(Path.Combine(o, "KPPPT.ini"), "[KPPPT]" & vbLf & "VersionFuerUpdate=" & version & vbLf &
                              "Server=127.0.0.1,1433" & vbLf & "Datenbank=KPPPT" & vbLf & "Benutzer=kpp" & vbLf & "Passwort=geheim" & vbLf)
        End If
        Return o
    End Function

    ' InstallLocation (Nothing: the key is missing), Access, its drivers and its path.
    Friend Sub Registrieren(installPfad As String, Optional mitAccess As Boolean = True)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Wurzel, "registry"))
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE", False)
        Registry.ClassesRoot.DeleteSubKeyTree("Access.Application", False)
        If installPfad IsNot Nothing Then Registry.LocalMachine.CreateSubKey(Schluessel).SetValue("InstallLocation", installPfad)
        If mitAccess Then
            Registry.ClassesRoot.CreateSubKey("Access.Application\CurVer").SetValue("", "Access.Application.16")
            For Each t In Treiber
                Registry.LocalMachine.CreateSubKey(t)
            Next
            Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE").SetValue("", AccessPfad)
        End If
    End Sub

    ' Starts Setup as the program does, answering the dialogs that its start opens; their
    ' messages go to meldungen.
    Friend Function Oeffnen(Optional sonst As Action(Of Form) = Nothing, Optional meldungen As List(Of String) = Nothing) As Setup
        Environment.SetEnvironmentVariable("Tmp", Ordner("tmp"))
        gInstallPfad = "" : gClientText = "" : gFehler = 0 : gAccessPfad = "" : gKeineInidateiVorhanden = False
        Using d As New Dialoge(DialogResult.OK, sonst)
            Formular.Show()
            Application.DoEvents()
            If meldungen IsNot Nothing Then meldungen.AddRange(d.Texte)
        End Using
        Return Formular
    End Function

    ' Mono refuses a second handle on the open log, so it is read once the log is closed.
    Friend Function Protokoll() As String
        gLogW.Close()
        Return File.ReadAllText(gLogdatei)
    End Function

    ' The dialog shown with ShowDialog stays undisposed; left to the finalizer, Mono fails on it.
    Friend Sub Schliessen()
        UpdateKPPPT_Netz_Client.My.MyProject.Forms.ProgrammNichtRegistriert = Nothing
        If Not Formular.IsDisposed Then Formular.Close()
        gLogW.Close()
    End Sub
End Module
