' Test helper: a fresh %Tmp% folder for the log, and the program's own Setup form.
Friend Module Start
    Friend ReadOnly Property Formular As Setup
        Get
            Return UpdateKPPAT_Netz.My.MyProject.Forms.Setup
        End Get
    End Property

    Friend Function Oeffnen() As Setup
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "kppat_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        Environment.SetEnvironmentVariable("Tmp", ordner)
        Formular.Show()
        Application.DoEvents()
        Return Formular
    End Function

    ' Mono refuses a second handle on the open log, so it is read once the log is closed.
    Friend Function Protokoll() As String
        gLogW.Close()
        Return File.ReadAllText(gLogdatei)
    End Function

    Friend Sub Schliessen()
        If Not Formular.IsDisposed Then Formular.Close()
        gLogW.Close()
    End Sub
End Module
