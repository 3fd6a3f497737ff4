' Stand-in for Microsoft SQL Server on this machine, which cannot run it. It answers what the update
' assistant sends, on loopback only:
' - SQL Server Browser (SSRP, UDP): the enumeration and the instance request, naming this instance
'   and its TCP port, so that SqlClient reaches "<machine>\<instance>" as it would on Windows;
' - TDS on the TCP port: PRELOGIN (no encryption), LOGIN7 and SQL batches, with LOGINACK, ERROR,
'   COLMETADATA and ROW (every column as NVARCHAR), DONE.
' The work is handed on to PostgreSQL: a login is accepted when PostgreSQL accepts the same user,
' password and database (postgres when none is given), and each batch runs there.
' Settings (environment): SQLSERVER_INSTANCE (KPPPT), SQLSERVER_PORT (1433), SQLBROWSER_PORT (1434),
' PGHOST (localhost), PGPORT (5432).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Npgsql

Module SqlServer
    ReadOnly Instanz As String = Einstellung("SQLSERVER_INSTANCE", "KPPPT")
    ReadOnly TdsPort As Integer = CInt(Einstellung("SQLSERVER_PORT", "1433"))
    ReadOnly BrowserPort As Integer = CInt(Einstellung("SQLBROWSER_PORT", "1434"))
    ReadOnly PgHost As String = Einstellung("PGHOST", "localhost")
    ReadOnly PgPort As Integer = CInt(Einstellung("PGPORT", "5432"))
    ReadOnly Servername As String = Environment.MachineName.ToUpper
    ''' <summary>
    ''' Every column is reported with this one collation, whatever PostgreSQL holds, whereas SQL
    ''' Server sends each column's own collation.
    ''' </summary>
    ReadOnly Sortierung As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' Latin1_General_CI_AS
    Const Paketgroesse = 4096

    Function Einstellung(ByVal Name As String, ByVal Standard As String) As String
        Dim Wert As String = Environment.GetEnvironmentVariable(Name)
        Return If(String.IsNullOrEmpty(Wert), Standard, Wert)
    End Function

    Sub Main()
        Dim Browser As New UdpClient(New IPEndPoint(IPAddress.Loopback, BrowserPort))
        Dim Tds As New TcpListener(IPAddress.Loopback, TdsPort)
        Tds.Start()
        Dim BrowserThread As New Thread(Sub() BrowserBeantworten(Browser)) With {.IsBackground = True}
        BrowserThread.Start()
        Console.WriteLine("SQL Server stand-in " & Servername & "\" & Instanz & ": TDS on 127.0.0.1:" & TdsPort & ", browser on UDP " & BrowserPort & ", PostgreSQL at " & PgHost & ":" & PgPort)
        Do
            Dim Client As TcpClient = Tds.AcceptTcpClient()
            Dim Sitzung As New Thread(Sub() SitzungFuehren(Client)) With {.IsBackground = True}
            Sitzung.Start()
        Loop
    End Sub

    ' ---- SQL Server Browser (SSRP) ----

    Sub BrowserBeantworten(ByVal Browser As UdpClient)
        Do
            Dim Absender As New IPEndPoint(IPAddress.Any, 0)
            Dim Anfrage As Byte() = Browser.Receive(Absender)
            If Anfrage.Length = 0 Then Continue Do
            Dim Antworten As Boolean = Anfrage(0) = 2 OrElse Anfrage(0) = 3
            If Anfrage(0) = 4 Then
                Dim Gefragt As String = Encoding.ASCII.GetString(Anfrage, 1, Anfrage.Length - 1).TrimEnd(ChrW(0))
                Antworten = String.Equals(Gefragt, Instanz, StringComparison.OrdinalIgnoreCase)
            End If
            If Antworten Then
                ' The reply always names version 15.0.2000.5, whatever PostgreSQL runs; a real
                ' instance reports its own version.
                Dim Text As Byte() = Encoding.ASCII.GetBytes("ServerName;" & Servername & ";InstanceName;" & Instanz & ";IsClustered;No;Version;15.0.2000.5;tcp;" & TdsPort & ";;")
                Dim Antwort(Text.Length + 2) As Byte
                Antwort(0) = 5
                BitConverter.GetBytes(CUShort(Text.Length)).CopyTo(Antwort, 1)
                Text.CopyTo(Antwort, 3)
                Browser.Send(Antwort, Antwort.Length, Absender)
            End If
        Loop
    End Sub

    ' ---- TDS ----

    Sub SitzungFuehren(ByVal Client As TcpClient)
        Dim Datenbank As NpgsqlConnection = Nothing
        Try
            Using Client
                Dim Strom As NetworkStream = Client.GetStream()
                Do
                    Dim Typ As Byte
                    Dim Nachricht As Byte() = NachrichtLesen(Strom, Typ)
                    If Nachricht Is Nothing Then Exit Do
                    Select Case Typ
                        Case &H12 ' PRELOGIN
                            NachrichtSenden(Strom, Vorabantwort())
                        Case &H10 ' LOGIN7
                            Datenbank = Anmelden(Strom, Nachricht)
                            If Datenbank Is Nothing Then Exit Do
                        Case &H1 ' SQL batch
                            NachrichtSenden(Strom, StapelAusfuehren(Datenbank, Nachricht))
                        Case Else
                            ' Other request types, such as RPC calls from parameterized commands
                            ' or attention signals, get error 50000 here, where SQL Server would
                            ' serve them.
                            NachrichtSenden(Strom, Fehler(50000, "Request type " & Typ & " is not supported by this server."))
                    End Select
                Loop
            End Using
        Catch ex As IOException
            ' the client went away
        Finally
            If Datenbank IsNot Nothing Then Datenbank.Dispose()
        End Try
    End Sub

    ''' <summary>Reads the packets of one message up to the one marked end of message; Nothing when the stream ends.</summary>
    Function NachrichtLesen(ByVal Strom As Stream, ByRef Typ As Byte) As Byte()
        Dim Inhalt As New MemoryStream
        Dim Kopf(7) As Byte
        Do
            If Not Lesen(Strom, Kopf) Then Return Nothing
            Typ = Kopf(0)
            Dim Teil((Kopf(2) * 256 + Kopf(3)) - 9) As Byte
            If Not Lesen(Strom, Teil) Then Return Nothing
            Inhalt.Write(Teil, 0, Teil.Length)
        Loop Until (Kopf(1) And 1) = 1
        Return Inhalt.ToArray()
    End Function

    Function Lesen(ByVal Strom As Stream, ByVal Puffer As Byte()) As Boolean
        Dim Gelesen As Integer = 0
        Do While Gelesen < Puffer.Length
            Dim n As Integer = Strom.Read(Puffer, Gelesen, Puffer.Length - Gelesen)
            If n = 0 Then Return False
            Gelesen += n
        Loop
        Return True
    End Function

    ''' <summary>Sends a tabular result (type 4) in packets of at most Paketgroesse bytes.</summary>
    Sub NachrichtSenden(ByVal Strom As Stream, ByVal Inhalt As Byte())
        Dim Position As Integer = 0
        Dim Nummer As Byte = 1
        Do
            Dim Laenge As Integer = Math.Min(Paketgroesse - 8, Inhalt.Length - Position)
            Dim Letztes As Boolean = Position + Laenge >= Inhalt.Length
            Dim Paket(Laenge + 7) As Byte
            Paket(0) = 4
            Paket(1) = If(Letztes, CByte(1), CByte(0))
            Paket(2) = CByte((Laenge + 8) \ 256)
            Paket(3) = CByte((Laenge + 8) Mod 256)
            Paket(6) = Nummer
            Array.Copy(Inhalt, Position, Paket, 8, Laenge)
            Strom.Write(Paket, 0, Paket.Length)
            Position += Laenge
            Nummer = CByte((Nummer + 1) Mod 256)
            If Letztes Then Exit Do
        Loop
    End Sub

    Function Vorabantwort() As Byte()
        ' options VERSION, ENCRYPTION (not supported), INSTOPT, MARS, then the terminator and their data
        Dim Optionen As Byte()() = {New Byte() {15, 0, &H7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim Kopf As New MemoryStream, Daten As New MemoryStream
        Dim Versatz As Integer = Optionen.Length * 5 + 1
        For i As Integer = 0 To Optionen.Length - 1
            Kopf.WriteByte(CByte(i))
            Kopf.WriteByte(CByte(Versatz \ 256)) : Kopf.WriteByte(CByte(Versatz Mod 256))
            Kopf.WriteByte(0) : Kopf.WriteByte(CByte(Optionen(i).Length))
            Daten.Write(Optionen(i), 0, Optionen(i).Length)
            Versatz += Optionen(i).Length
        Next
        Kopf.WriteByte(&HFF)
        Daten.WriteTo(Kopf)
        Return Kopf.ToArray()
    End Function

    ''' <summary>Logs in with the LOGIN7 user, password and database at PostgreSQL; Nothing when it refuses.</summary>
    Function Anmelden(ByVal Strom As Stream, ByVal Login As Byte()) As NpgsqlConnection
        Dim Feld = Function(Stelle As Integer) Encoding.Unicode.GetString(Login, BitConverter.ToUInt16(Login, Stelle), 2 * BitConverter.ToUInt16(Login, Stelle + 2))
        Dim Benutzer As String = Feld(40)
        Dim Passwortbytes As Byte() = Encoding.Unicode.GetBytes(Feld(44))
        For i As Integer = 0 To Passwortbytes.Length - 1
            Dim b As Integer = Passwortbytes(i) Xor &HA5
            Passwortbytes(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim Datenbankname As String = Feld(68)
        ' When the login names no database, PostgreSQL's postgres is used; SQL Server would use
        ' the login's default database.
        If Datenbankname = "" Then Datenbankname = "postgres"

        Dim Verbindung As New NpgsqlConnection(New NpgsqlConnectionStringBuilder With {
            .Host = PgHost, .Port = PgPort, .Username = Benutzer, .Password = Encoding.Unicode.GetString(Passwortbytes), .Database = Datenbankname}.ConnectionString)
        Try
            Verbindung.Open()
        Catch ex As Exception
            Console.WriteLine("Login failed for user '" & Benutzer & "': " & ex.Message)
            Verbindung.Dispose()
            NachrichtSenden(Strom, Fehler(18456, "Login failed for user '" & Benutzer & "'.", 14))
            Return Nothing
        End Try

        Dim Antwort As New BinaryWriter(New MemoryStream)
        ' ENVCHANGE database, then LOGINACK (TDS 7.4, version 15.0.2000) and DONE
        Dim Umgebung As Byte() = Token(Sub(w)
                                           w.Write(CByte(1)) : BVarchar(w, Datenbankname) : BVarchar(w, "")
                                       End Sub)
        Antwort.Write(CByte(&HE3)) : Antwort.Write(CUShort(Umgebung.Length)) : Antwort.Write(Umgebung)
        Dim Quittung As Byte() = Token(Sub(w)
                                           w.Write(CByte(1)) : w.Write(New Byte() {&H74, 0, 0, 4})
                                           BVarchar(w, "Microsoft SQL Server") : w.Write(New Byte() {15, 0, &H7, &HD0})
                                       End Sub)
        Antwort.Write(CByte(&HAD)) : Antwort.Write(CUShort(Quittung.Length)) : Antwort.Write(Quittung)
        Fertig(Antwort, 0, 0)
        NachrichtSenden(Strom, CType(Antwort.BaseStream, MemoryStream).ToArray())
        Return Verbindung
    End Function

    ''' <summary>Runs the batch at PostgreSQL; each result with columns goes back as NVARCHAR columns.</summary>
    Function StapelAusfuehren(ByVal Datenbank As NpgsqlConnection, ByVal Stapel As Byte()) As Byte()
        Dim Kopflaenge As Integer = BitConverter.ToInt32(Stapel, 0) ' ALL_HEADERS
        Dim Text As String = Encoding.Unicode.GetString(Stapel, Kopflaenge, Stapel.Length - Kopflaenge)
        Dim Antwort As New BinaryWriter(New MemoryStream)
        Try
            Using Befehl As New NpgsqlCommand(Text, Datenbank), Leser As NpgsqlDataReader = Befehl.ExecuteReader()
                Do
                    If Leser.FieldCount > 0 Then
                        Antwort.Write(CByte(&H81)) : Antwort.Write(CUShort(Leser.FieldCount))
                        For i As Integer = 0 To Leser.FieldCount - 1
                            Antwort.Write(0UI) : Antwort.Write(CUShort(1)) ' user type, nullable
                            ' Each column goes out as NVARCHAR(MAX) and each value as
                            ' invariant-culture text, so numbers and dates reach the client as
                            ' strings rather than as the typed columns SQL Server sends.
                            Antwort.Write(CByte(&HE7)) : Antwort.Write(&HFFFFUS) : Antwort.Write(Sortierung) ' NVARCHAR(MAX)
                            BVarchar(Antwort, Leser.GetName(i))
                        Next
                        Dim Zeilen As Long = 0
                        Do While Leser.Read()
                            Antwort.Write(CByte(&HD1))
                            For i As Integer = 0 To Leser.FieldCount - 1
                                If Leser.IsDBNull(i) Then
                                    Antwort.Write(ULong.MaxValue)
                                Else
                                    Dim Wert As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(Leser.GetValue(i), Globalization.CultureInfo.InvariantCulture))
                                    Antwort.Write(CULng(Wert.Length))
                                    If Wert.Length > 0 Then Antwort.Write(Wert.Length) : Antwort.Write(Wert)
                                    Antwort.Write(0)
                                End If
                            Next
                            Zeilen += 1
                        Loop
                        Fertig(Antwort, &H11, Zeilen) ' DONE_MORE, DONE_COUNT
                    End If
                Loop While Leser.NextResult()
                Fertig(Antwort, If(Leser.RecordsAffected >= 0, &H10, 0), Math.Max(Leser.RecordsAffected, 0))
            End Using
        Catch ex As Exception
            ' Any PostgreSQL failure comes back as error 50000 with PostgreSQL's message, not with
            ' SQL Server's own error number.
            Return Fehler(50000, ex.Message)
        End Try
        Return CType(Antwort.BaseStream, MemoryStream).ToArray()
    End Function

    ''' <summary>An ERROR token followed by DONE with the error flag.</summary>
    Function Fehler(ByVal Nummer As Integer, ByVal Meldung As String, Optional ByVal Klasse As Byte = 16) As Byte()
        Dim Inhalt As Byte() = Token(Sub(w)
                                         w.Write(Nummer) : w.Write(CByte(1)) : w.Write(Klasse)
                                         w.Write(CUShort(Meldung.Length)) : w.Write(Encoding.Unicode.GetBytes(Meldung))
                                         BVarchar(w, Servername) : BVarchar(w, "") : w.Write(1)
                                     End Sub)
        Dim Antwort As New BinaryWriter(New MemoryStream)
        Antwort.Write(CByte(&HAA)) : Antwort.Write(CUShort(Inhalt.Length)) : Antwort.Write(Inhalt)
        Fertig(Antwort, 2, 0)
        Return CType(Antwort.BaseStream, MemoryStream).ToArray()
    End Function

    Function Token(ByVal Schreiben As Action(Of BinaryWriter)) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Schreiben(w)
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Sub Fertig(ByVal w As BinaryWriter, ByVal Status As Integer, ByVal Zeilen As Long)
        w.Write(CByte(&HFD)) : w.Write(CUShort(Status)) : w.Write(CUShort(0)) : w.Write(CULng(Zeilen))
    End Sub

    Sub BVarchar(ByVal w As BinaryWriter, ByVal Text As String)
        w.Write(CByte(Text.Length)) : w.Write(Encoding.Unicode.GetBytes(Text))
    End Sub
End Module
