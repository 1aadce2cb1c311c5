' Stand-in for System.Data.Sql.SqlDataSourceEnumerator, whose GetDataSources throws
' NotImplementedException under Mono. Built into 002 only where the build is not on Windows, as
' the namespace Sql under its root namespace, so that the code's own call reaches it. It asks the
' SQL Server Browser of this computer only (UDP 1434 on 127.0.0.1, the unicast request for all
' instances) and returns what it answers; an empty table when nothing answers.
Namespace Sql
    Public NotInheritable Class SqlDataSourceEnumerator
        Public Shared ReadOnly Property Instance As New SqlDataSourceEnumerator

        Public Function GetDataSources() As DataTable
            Dim tabelle As New DataTable("SqlDataSources")
            For Each spalte In {"ServerName", "InstanceName", "IsClustered", "Version"}
                tabelle.Columns.Add(spalte, GetType(String))
            Next
            Using udp As New Net.Sockets.UdpClient()
                udp.Client.ReceiveTimeout = 2000
                udp.Send({3}, 1, New Net.IPEndPoint(Net.IPAddress.Loopback, 1434))
                Dim antwort As Byte()
                Try
                    antwort = udp.Receive(New Net.IPEndPoint(Net.IPAddress.Any, 0))
                Catch ex As Net.Sockets.SocketException
                    Return tabelle
                End Try
                ' SVR_RESP: 5, length, then "ServerName;X;InstanceName;Y;...;;" for each instance.
                If antwort.Length < 3 OrElse antwort(0) <> 5 Then Return tabelle
                For Each eintrag In Text.Encoding.ASCII.GetString(antwort, 3, antwort.Length - 3).Split({";;"}, StringSplitOptions.RemoveEmptyEntries)
                    Dim teile As String() = eintrag.Split(";"c)
                    Dim werte As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    For i = 0 To teile.Length - 2 Step 2
                        werte(teile(i)) = teile(i + 1)
                    Next
                    If werte.ContainsKey("ServerName") Then
                        tabelle.Rows.Add(werte("ServerName"), If(werte.ContainsKey("InstanceName"), werte("InstanceName"), ""),
                                         If(werte.ContainsKey("IsClustered"), werte("IsClustered"), "No"), If(werte.ContainsKey("Version"), werte("Version"), ""))
                    End If
                Next
            End Using
            Return tabelle
        End Function
    End Class
End Namespace
