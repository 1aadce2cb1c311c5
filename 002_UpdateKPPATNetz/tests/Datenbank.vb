' Test helper: the database KPPPT behind the SQL Server stand-in (stubs/sqlserver-start).
Friend Module Datenbank
    Friend Const Server As String = "127.0.0.1"
    Friend Const Port As String = "1433"
    Private Const Verbindung As String = "Data Source=127.0.0.1,1433;Initial Catalog=KPPPT;User ID=kpp;Password=geheim"

    ''' <summary>
    ''' Sets DBVersion in every row of dbo._tabVersion, passing the value as a parameter.
    ''' </summary>
    Friend Sub VersionSetzen(version As String)
        Using c As New SqlClient.SqlConnection(Verbindung), cmd As New SqlClient.SqlCommand("UPDATE dbo._tabVersion SET DBVersion = @v", c)
            cmd.Parameters.AddWithValue("@v", version)
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Friend Sub Ausfuehren(sql As String)
        Using c As New SqlClient.SqlConnection(Verbindung), cmd As New SqlClient.SqlCommand(sql, c)
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Locks dbo._tabVersion, which the backup reads, for that many milliseconds: a long backup.
    Friend Function Sperren(ms As Integer) As Task
        ' The connection is opened outside a Using because it must stay open, holding the lock,
        ' until the continuation commits and disposes it.
        Dim c As New SqlClient.SqlConnection(Verbindung)
        c.Open()
        ' BEGIN opens a transaction, so the lock lasts until the COMMIT below, while this method
        ' returns at once.
        Call New SqlClient.SqlCommand("BEGIN; LOCK TABLE dbo._tabVersion IN ACCESS EXCLUSIVE MODE", c).ExecuteNonQuery()
        ' The returned task completes only after COMMIT, so waiting on it means the table is free
        ' again.
        Return Task.Delay(ms).ContinueWith(Sub(t)
                                               Using c
                                                   Call New SqlClient.SqlCommand("COMMIT", c).ExecuteNonQuery()
                                               End Using
                                           End Sub)
    End Function

    Friend Function VersionLesen() As String
        ' Reads DBVersion from the first row as text.
        Using c As New SqlClient.SqlConnection(Verbindung), cmd As New SqlClient.SqlCommand("SELECT DBVersion FROM dbo._tabVersion", c)
            c.Open()
            Return CStr(cmd.ExecuteScalar())
        End Using
    End Function

    ' Fills the form as a user would and clicks "Weiter".
    Friend Sub Anmelden(f As Setup, Optional passwort As String = "geheim")
        ' Name, user, server and port are fixed, and only the password varies, so a wrong one can
        ' be tried.
        f.DBName.Text = "KPPPT" : f.DBBenutzer.Text = "kpp" : f.DBPasswort.Text = passwort
        f.MeineServer.Text = Server : f.Portnummer.Text = Port
        f.InstallDB.PerformClick()
    End Sub
End Module
