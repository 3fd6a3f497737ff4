' Stand-in for System.Data.Sql.SqlDataSourceEnumerator, whose GetDataSources Mono leaves
' unimplemented. It is declared in the same namespace, so that the program's call stays as it is,
' and compiled into the program. GetDataSources sends the SQL Server Browser enumeration request
' (SSRP, UDP 1434) to the hosts that the setting SQLBROWSER_HOSTS names (comma-separated; default
' localhost, this machine only), collects the replies for a short while and returns the table the
' real one returns: ServerName, InstanceName, IsClustered, Version.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace Global.System.Data.Sql

    Public NotInheritable Class SqlDataSourceEnumerator
        Public Shared ReadOnly Property Instance As New SqlDataSourceEnumerator

        Public Function GetDataSources() As DataTable
            Dim Tabelle As New DataTable
            For Each Spalte As String In {"ServerName", "InstanceName", "IsClustered", "Version"}
                Tabelle.Columns.Add(Spalte)
            Next
            Dim Hosts As String = Environment.GetEnvironmentVariable("SQLBROWSER_HOSTS")
            If String.IsNullOrEmpty(Hosts) Then Hosts = "localhost"

            Using Browser As New UdpClient(AddressFamily.InterNetwork)
                For Each Host As String In Hosts.Split(","c)
                    For Each Adresse As IPAddress In Dns.GetHostAddresses(Host.Trim)
                        If Adresse.AddressFamily = AddressFamily.InterNetwork Then Browser.Send(New Byte() {3}, 1, New IPEndPoint(Adresse, 1434))
                    Next
                Next

                Dim Ende As DateTime = DateTime.Now.AddSeconds(1)
                Do While DateTime.Now < Ende
                    Browser.Client.ReceiveTimeout = CInt(Math.Max(1, (Ende - DateTime.Now).TotalMilliseconds))
                    Dim Absender As New IPEndPoint(IPAddress.Any, 0)
                    Dim Antwort As Byte()
                    Try
                        Antwort = Browser.Receive(Absender)
                    Catch ex As SocketException
                        Exit Do
                    End Try
                    If Antwort.Length < 3 OrElse Antwort(0) <> 5 Then Continue Do
                    ' one record per instance: "ServerName;S;InstanceName;I;IsClustered;No;Version;V;tcp;1433;;"
                    For Each Eintrag As String In Encoding.ASCII.GetString(Antwort, 3, Antwort.Length - 3).Split(New String() {";;"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim Teile As String() = Eintrag.Split(";"c)
                        Dim Werte As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        For i As Integer = 0 To Teile.Length - 2 Step 2
                            Werte(Teile(i)) = Teile(i + 1)
                        Next
                        Dim Zeile As DataRow = Tabelle.NewRow()
                        For Each Spalte As DataColumn In Tabelle.Columns
                            If Werte.ContainsKey(Spalte.ColumnName) Then Zeile(Spalte) = Werte(Spalte.ColumnName)
                        Next
                        Tabelle.Rows.Add(Zeile)
                    Next
                Loop
            End Using
            Return Tabelle
        End Function
    End Class
End Namespace
