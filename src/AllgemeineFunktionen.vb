Option Strict Off
Option Explicit On


Imports System.Drawing.Icon
Imports System.IO
Imports System.Security
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' Shared state for the whole updater: the fields below are filled by the registry and INI lookups
''' and read by the checks, the Setup form and the INI writer. LogDatei_Bereitstellen must run
''' before any routine that writes to gLogW.
''' </summary>
Module AllgemeineFunktionen

    'Systemvariablen
    Public gAlleServer As String
    ''' <summary>
    ''' Error counter raised by DateiKopieren, PruefeOrdner, VerknuepfungenAnlegen and
    ''' GetMSAccessInformation; it is never reset in this module.
    ''' </summary>
    Public gFehler As Integer
    Public gProvider As String
    Public gProviderODBC As String

    'Logdatei-Info, die für die gesamte Software zur Verfügung steht
    Public gLogdatei As String
    Public gInstallPfad As String
    Public gAccessPfad As String
    ''' <summary>
    ''' Stream and writer opened once by LogDatei_Bereitstellen and shared by every routine that
    ''' logs; none of these routines closes them.
    ''' </summary>
    Public gLogFS As System.IO.FileStream
    Public gLogW As System.IO.StreamWriter

    ' globale Variablen für den SQL-Server
    Public gSQLUser As String
    ''' <summary>
    ''' Holds the database name. ServerUndFrontendAuslesen reads it from "Initial Catalog", and
    ''' IniDateiSchreiben writes it back into several INI keys.
    ''' </summary>
    Public gSQLDBNAme As String
    ''' <summary>
    ''' Plain-text password in memory, decoded from the INI with fES. It is added to the OLE DB
    ''' string at open time and to the SqlClient string in ProgrammDBVorhanden.
    ''' </summary>
    Public gSQLPasswort As String
    Public gUrsprungsServer As String
    Public gUrsprungsServername As String
    ''' <summary>
    ''' OLE DB connection string read from the INI without a password; "Data Source", "Initial
    ''' Catalog" and "User ID" are parsed out of it with GetVerbindungsParameter.
    ''' </summary>
    Public gUrsprungsOLEDB As String
    Public gUrsprungsODBC As String
    ''' <summary>
    ''' Database version text from Pruefe_Version. Besides a real version it can be "Version fehlt"
    ''' or "0.0".
    ''' </summary>
    Public gUrsprungsVersion As String
    Public gUrsprungsVersionClient As String

    'für Anzeige in der Zusammenfassung
    Public gUrsprungsPW As String
    Public gClientText As String
    Public gServerText As String
    Public gDBText As String
    ''' <summary>
    ''' Set to True when the INI file is missing or has no SQLServer entry; System_pruefen then
    ''' enables the database update without a version check.
    ''' </summary>
    Public gKeineInidateiVorhanden As Boolean

    'Konstanten für die Informationsbox
    Public Const gProgrammkuerzel = "KPPPT"

    Public Const gVersion = "6.06"
    ''' <summary>
    ''' Integer form of gVersion, used to build the install folder name below.
    ''' </summary>
    Public Const gAktuelleVersionInt = 606
    Public Const gSetupversion = " - Updateversion 6.06 vom 16.01.2023"
    Public Const gInstArt = "(Lokale Installation)"
    ''' <summary>
    ''' Concatenation turns the integer into text, so 606 gives a folder segment ending in "606\"
    ''' with backslashes on both sides.
    ''' </summary>
    Public gInstallationsOrdner As String = "\KPPPT" & gAktuelleVersionInt & "\"


    Public Const gRegKeyPath = "SOFTWARE\LORDAVEX\KPPPTSQL"
    Public Const gLinkName = "KPP Prüfungstool SQL"
    ''' <summary>
    ''' Numeric root handle for HKEY_LOCAL_MACHINE, passed to the WMI registry provider in
    ''' VerknuepfungenAnlegen.
    ''' </summary>
    Public Const HKEY_LOCAL_MACHINE As Integer = -2147483646
    Public Const gAlterDBName = "KPPPT"
    Public gVorversion As String = "KPPPT_Sicherung"

    ''' <summary>
    ''' Creates the log file in the folder named by the Tmp environment variable. It must be called
    ''' before every other routine here, because they all write through gLogW.
    ''' </summary>
    Public Sub LogDatei_Bereitstellen()
        Dim DatumUhrzeit As String
        ' Day, month, year, hour, minute and second are joined without padding or separators, so a
        ' time of 9:05:03 contributes "953".
        DatumUhrzeit = System.DateTime.Today.Day & System.DateTime.Today.Month & System.DateTime.Today.Year & "_" & System.DateTime.Now.Hour.ToString & System.DateTime.Now.Minute.ToString & System.DateTime.Now.Second.ToString
        gLogdatei = System.Environment.GetEnvironmentVariable("Tmp") & "\KPPPTUpdateLog_" & DatumUhrzeit & ".txt"
        ' OpenOrCreate does not truncate an existing file, so writing starts at the file's
        ' beginning.
        gLogFS = New System.IO.FileStream(gLogdatei, FileMode.OpenOrCreate, System.IO.FileAccess.Write)
        gLogW = New System.IO.StreamWriter(gLogFS)
        ' AutoFlush pushes each WriteLine to disk at once, so the log stays complete even if the
        ' updater stops part way.
        gLogW.AutoFlush = True
        'Logdatei anlegen
        gLogW.WriteLine("Updateprotokoll KPPPT " & gVersion & " " & gInstArt & " Updatestart: " & Date.Now)
    End Sub

    ''' <summary>
    ''' Returns "MSOLEDBSQL" when the OLE DB driver key exists, otherwise an empty string. It also
    ''' enables the Setup buttons for installing each driver that is missing and disables them when
    ''' the driver is present.
    ''' </summary>
    Public Function Provider_Bestimmen() As String
        Dim SQLProvider As String
        SQLProvider = ""

        If MSOLEDBSQLNichtInstalliert() = False Then
            SQLProvider = "MSOLEDBSQL"
            Setup.MSSQLOLEDB.Enabled = False
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Provider " & SQLProvider & " wird zur Verbindungsherstellung benutzt.")
        Else
            Setup.MSSQLOLEDB.Enabled = True
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Provider MSOLEDBSQL konnte nicht gefunden werden, muss installiert werden.")
        End If

        ' The ODBC check only toggles its button and logs; it does not change the return value.
        If MSODBCSQLNichtInstalliert() = False Then
            Setup.MSSQLODBC.Enabled = False
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Provider MSODBCSQL ist installiert")
        Else
            Setup.MSSQLODBC.Enabled = True
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Provider MSODBCSQL konnte nicht gefunden werden, er wird zur Ausführung der Anwendung benötigt und muss installiert werden.")
        End If

        Return SQLProvider
    End Function

    ''' <summary>
    ''' Detects the driver only by whether this registry key can be opened under HKLM. True means it
    ''' is missing.
    ''' </summary>
    Public Function MSOLEDBSQLNichtInstalliert() As Boolean
        Dim Schluesselname As String
        Schluesselname = "SOFTWARE\Microsoft\Microsoft OLE DB Driver for SQL Server\Currentversion"

        ' The Using block disposes the key on both paths.
        Using MsOleDbVersion As RegistryKey = Registry.LocalMachine.OpenSubKey(Schluesselname)
            If Not (MsOleDbVersion Is Nothing) Then
                Return False
            Else
                Return True
            End If
        End Using
    End Function

    ''' <summary>
    ''' Same registry test as above for the ODBC driver key; True means the key is absent.
    ''' </summary>
    Public Function MSODBCSQLNichtInstalliert() As Boolean
        Dim Schluesselname As String
        Schluesselname = "SOFTWARE\Microsoft\Microsoft ODBC Driver 17 for SQL Server\Currentversion"

        Using MsOdbcSqlVersion As RegistryKey = Registry.LocalMachine.OpenSubKey(Schluesselname)
            If Not (MsOdbcSqlVersion Is Nothing) Then
                Return False
            Else
                Return True
            End If
        End Using
    End Function


    ''' <summary>
    ''' Returns True when the file exists and its read-only flag is either not set or was cleared.
    ''' It returns False when the file is missing or the attribute change throws; in that case the
    ''' error number and text are logged.
    ''' </summary>
    Public Function RemoveWriteProtection(ByVal sFile As String) As Boolean
        Dim fall As Boolean = True

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Eventuellen Schreibschutz von Datei " & sFile & " entfernen.")
        If Not System.IO.File.Exists(sFile) Then
            fall = False
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Datei " & sFile & " existiert nicht")
        Else
            Dim infoReader As System.IO.FileInfo
            infoReader = New System.IO.FileInfo(sFile)

            With infoReader
                Try
                    ' A non-zero masked result is treated as True under Option Strict Off.
                    If (.Attributes And System.IO.FileAttributes.ReadOnly) Then
                        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Datei " & sFile & " ist schreibgeschützt...")
                        ' Xor is reached only when the bit is set, so here it clears ReadOnly and
                        ' leaves every other attribute as it was.
                        .Attributes = .Attributes Xor System.IO.FileAttributes.ReadOnly
                        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Schreibschutz von Datei " & sFile & " entfernt.")
                    Else
                        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Datei " & sFile & " ist nicht schreibgeschützt.")
                    End If

                Catch
                    fall = False
                    gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Schreibschutz von Datei " & sFile & " konnte nicht entfernt werden. Fehler: " & Err.Number & " " & Err.Description)
                End Try
            End With
        End If

        Return (fall)
    End Function

    ''' <summary>
    ''' Copies pWoher &amp; pDatei to pWohin &amp; pDatei and overwrites the target. Both folder
    ''' arguments must end with a separator, because the names are joined directly. It returns True
    ''' on success, otherwise it increments gFehler and returns False.
    ''' </summary>
    Public Function DateiKopieren(ByVal pWoher As String, ByVal pWohin As String, ByVal pDatei As String) As Boolean
        On Error Resume Next
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Kopiere Datei " & pWoher & pDatei & " nach " & pWohin & pDatei & "...")
        Dim sNeuDatei, sAlteDatei As String
        sNeuDatei = pWohin & pDatei
        sAlteDatei = pWoher & pDatei
        ' With On Error Resume Next, a failed copy does not throw; it only leaves Err.Number set
        ' for the check below.
        IO.File.Copy(sAlteDatei, sNeuDatei, True)
        If Err.Number <> 0 Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Fehler beim Kopieren von Datei " & pDatei & " Fehler: " & Err.Number & " " & Err.Description)
            gFehler = gFehler + 1
            DateiKopieren = False
        Else
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Kopiere Datei " & pDatei & " abgeschlossen.")
            DateiKopieren = True
        End If
        ' Err is cleared so that an earlier copy error does not carry over into the next
        ' statement.
        Err.Clear()

        ' Runs whether the copy succeeded or not, so that a copied file can be overwritten on
        ' later runs. Its result does not change the return value.
        RemoveWriteProtection(sNeuDatei)
    End Function

    ''' <summary>
    ''' Ensures that a folder exists. pPfad is expected to end with a separator, which is cut off
    ''' before the check; for example "C:\App\" is tested and created as "C:\App".
    ''' </summary>
    Public Sub PruefeOrdner(ByVal pPfad As String, ByVal pOrdnerArt As String)
        On Error Resume Next
        Dim sPfad As String
        sPfad = Left(pPfad, Len(pPfad) - 1)
        'Prüfung, ob das Verzeichnis existiert
        If Not System.IO.Directory.Exists(sPfad) Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] KPPPT " & pOrdnerArt & " " & sPfad & " ist nicht vorhanden, Ordner wird angelegt...")
            ' CreateDirectory also creates any missing parent folders. Failure is seen only
            ' through Err because of Resume Next.
            System.IO.Directory.CreateDirectory(sPfad)
            If Err.Number <> 0 Then
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] KPPPT " & pOrdnerArt & " " & sPfad & " konnte nicht angelegt werden. Fehler: " & Err.Number & " " & Err.Description)
                gFehler = gFehler + 1
                Err.Clear()
            Else
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] KPPPT " & pOrdnerArt & " " & sPfad & " wurde angelegt.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the instance part of a "host\instance" server name, or "MSSQLSERVER" (the default
    ''' instance) when no backslash is present. For example, "HOST\SQLEXPRESS" has the backslash at
    ''' position 5, so the result is "SQLEXPRESS".
    ''' </summary>
    Public Function FindInstance(ByVal pServer As String) As String
        Dim position As Integer
        Dim InstancesToCheck As String
        position = 0

        'prüfen, ob es mehrere Instanzen eines SQL Servers gibt.
        position = InStr(1, pServer, "\")

        If position <> 0 Then
            ' The requested length is longer than what remains after the backslash, and Mid$
            ' simply returns the rest of the string.
            InstancesToCheck = Mid$(pServer, position + 1, Len(pServer) - 1)
        Else
            InstancesToCheck = "MSSQLSERVER"
        End If
        Return InstancesToCheck

    End Function


    ''' <summary>
    ''' Startup check that shows the Setup form while busy and reads the install path and INI. It
    ''' then decides which update buttons to offer. The form stays disabled until the checks finish.
    ''' </summary>
    Public Sub System_pruefen()
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Systemprüfung...")
        Setup.Cursor = Cursors.WaitCursor
        Setup.Starttext.Text = "Systemkonfiguration wird überprüft, bitte warten...."
        Setup.Show()
        ' DoEvents lets the form paint its wait text before the blocking registry, file and
        ' database work begins.
        System.Windows.Forms.Application.DoEvents()
        Setup.Enabled = False

        ServerUndFrontendAuslesen()

        ' An empty install path means the program could not be located, so both update actions are
        ' disabled.
        If gInstallPfad = "" Then
            Setup.SQLDB.Enabled = False
            Setup.FrontendAktualisieren.Enabled = False
            Setup.Starttext.Text = "Hinweise zum Update:"
            Setup.Cursor = Cursors.Default
            Setup.Enabled = True
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Systemprüfung abgeschlossen" & vbCrLf)
        Else

            ' Without usable INI data the database version cannot be checked, so the database
            ' update is simply offered. Otherwise Server_schon_Upgedatet connects and compares
            ' versions.
            If gKeineInidateiVorhanden = True Then
                Setup.SQLDB.Enabled = True
            Else
                Server_schon_Upgedatet()
            End If

            Setup.Starttext.Text = "Hinweise zum Update:"
            Setup.Cursor = Cursors.Default
            Setup.Enabled = True
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Systemprüfung abgeschlossen" & vbCrLf)
        End If


    End Sub

    ''' <summary>
    ''' Writes the INI into the install folder using connection slot 1. KPPPT/SQLServer is set to
    ''' the database name, which equals DBName1; ServerUndFrontendAuslesen relies on this to find
    ''' the slot when it reads the file again.
    ''' </summary>
    Public Sub IniDateiSchreiben()
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Erstelle INI-Datei KPPPT.ini in Ordner " & gInstallPfad & "...")

        Dim INI As INIDatei
        INI = New INIDatei(gInstallPfad & "KPPPT.ini")
        INI.WertSchreiben("KPPPT", "SQLServer", gSQLDBNAme)
        INI.WertSchreiben("KPPPT", "Resize", "False")
        INI.WertSchreiben("KPPPT", "Zoomschriftgroesse", "9")
        INI.WertSchreiben("KPPPT", "VersionFuerUpdate", gVersion)
        INI.WertSchreiben("Verbindungen", "DBName1", gSQLDBNAme)
        INI.WertSchreiben("Verbindungen", "VerbindungOLEDB1", gUrsprungsOLEDB)
        ' The ODBC string holds server, database and user but no password; the password is stored
        ' separately under SQLPW1.
        INI.WertSchreiben("Verbindungen", "VerbindungODBC1", "ODBC;DRIVER={ODBC Driver 17 for SQL Server};SERVER=" & gUrsprungsServername & ";DATABASE=" & gSQLDBNAme & ";UID=" & gSQLUser & ";REGIONAL=NO")
        INI.WertSchreiben("Verbindungen", "SQLDBName1", gSQLDBNAme)
        INI.WertSchreiben("Verbindungen", "SQLServer1", gUrsprungsServername)
        ' The password is stored as fVS output followed by seven '#' characters. On reading, it
        ' goes through INI.GetRealPW and then fES.
        INI.WertSchreiben("Verbindungen", "SQLPW1", fVS(gSQLPasswort) & "#######")
        INI.WertSchreiben("Verbindungen", "Freigegeben1", "wahr")

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] INI-Datei erstellt.")
    End Sub

    ''' <summary>
    ''' Connects to the server named in the INI and sets gServerText, gDBText and the Setup buttons
    ''' from the version comparison. It stops early when the server is not on this computer.
    ''' </summary>
    Public Sub Server_schon_Upgedatet()
        On Error Resume Next

        Dim neueVerbindung As New ADODB.Connection
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Aktuelle Version der KPPPT-Datenbank wird überprüft...")
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server herstellen...")

        ' "Data Source" is taken from the stored OLE DB string, e.g. "Provider=X;Data
        ' Source=HOST\INST;..." gives "HOST\INST".
        gUrsprungsServername = GetVerbindungsParameter(gUrsprungsOLEDB, "Data Source")
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Die KPPPT-Datenbank befindet sich auf dem Server: " & gUrsprungsServername)
        gServerText = "Die KPPPT-Datenbank befindet sich auf dem Server: " & gUrsprungsServername

        'prüfen, ob es der lokale Rechner ist.
        Dim ServerRechner As String = UCase(Split(gUrsprungsServername, "\")(0))
        ' The server counts as local if its name contains this computer's name, or if its host
        ' part (the text before any backslash, upper-cased) is ".", "(LOCAL)" or "LOCALHOST". For
        ' example, "(local)\SQLEXPRESS" yields "(LOCAL)" and counts as local.
        If UCase(gUrsprungsServername).Contains(UCase(My.Computer.Name)) = False And ServerRechner <> "." And ServerRechner <> "(LOCAL)" And ServerRechner <> "LOCALHOST" Then
            gServerText &= vbCrLf & "Dieser Server befindet sich nicht auf dem lokalen Computer. Bitte verwenden Sie die Netzwerkversion des Updates."
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Der Server " & gUrsprungsServername & " befindet sich nicht auf dem lokalen Computer " & My.Computer.Name)
            Setup.SQLDB.Enabled = False
            Setup.FrontendAktualisieren.Enabled = False
            Exit Sub
        Else

            With neueVerbindung
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' In ADO, Mode 1 is adModeRead, so this connection only opens for reading.
                .Mode = 1
                .CommandTimeout = 15
                .ConnectionTimeout = 15
                ' The password is appended only at open time, because the stored OLE DB string
                ' carries none.
                .Open(gUrsprungsOLEDB & ";password=" & gSQLPasswort)

                If Err.Number <> 0 Then
                    MsgBox("Der in der Datei KPPPT.Ini angegebene Server oder die Datenbank existiert nicht oder ist nicht erreichbar. Bitte stellen Sie sicher, dass die Angaben in der Ini-Datei korrekt sind und versuchen Sie es erneut.")
                    gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server fehlgeschlagen. Fehler: " & Err.Number & " " & Err.Description)
                    Err.Clear()
                Else
                    gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server hergestellt.")
                    ' Pruefe_Version opens its own second connection and does not reuse this one.
                    gUrsprungsVersion = Pruefe_Version()


                    ' Versions are compared as strings, character by character; for example "6.06"
                    ' > "6.05" because '6' > '5' at the last position.
                    If gVersion = gUrsprungsVersion Then
                        gDBText = "Die KPPPT-Datenbank ist bereits aktuell"
                        Setup.SQLDB.Enabled = False
                    ElseIf gVersion > gUrsprungsVersion Or gUrsprungsVersion = "Version fehlt" Then
                        gDBText = "Die KPPPT-Datenbank muss von Version " & gUrsprungsVersion & " auf Version 6.06 aktualisiert werden."
                        Setup.SQLDB.Enabled = True
                    Else
                        gDBText = "Die KPPPT-Datenbank hat eine höhere Version als 6.06. Bitte informieren Sie Ihren Systemadministrator."
                        Setup.SQLDB.Enabled = False
                        Setup.FrontendAktualisieren.Enabled = False
                    End If

                    .Close()
                    neueVerbindung = Nothing
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Reads DBVersion from _tabVersion over a new read-only OLE DB connection. It returns "0.0"
    ''' when the connection fails and "Version fehlt" when no non-null row exists. Otherwise it
    ''' returns the first row's value as text.
    ''' </summary>
    Public Function Pruefe_Version() As String
        On Error Resume Next

        Dim neueVerbindung As New ADODB.Connection
        Dim SQLString As String
        Dim AktuelleVersion As String
        Dim neueVerbindungsZeichenfolge As String

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Aktuelle Version der KPPPT-Datenbank auf SQL Server " & gUrsprungsServername & " wird überprüft...")
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server herstellen...")
        Dim rs As ADODB.Recordset
        neueVerbindungsZeichenfolge = gUrsprungsOLEDB & ";Password=" & gSQLPasswort

        With neueVerbindung
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Mode = 1
            .CommandTimeout = 15
            .ConnectionTimeout = 15
            .Open(neueVerbindungsZeichenfolge)

            If Err.Number <> 0 Then
                MsgBox("Der im KPPPT-Frontend angegebene Server oder die Datenbank existiert nicht oder ist nicht erreichbar. Bitte stellen Sie sicher, dass die Angaben im aktuell installierten Frontend korrekt sind und versuchen Sie es erneut.")
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server fehlgeschlagen. Fehler: " & Err.Number & " " & Err.Description)
                Err.Clear()
                AktuelleVersion = "0.0"
            Else
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server hergestellt.")
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Versionsnummer wird ausgelesen...")
                SQLString = "Select DBVersion from _tabVersion where DBVersion is not NULL"

                ' Only the first returned row is used; any further rows are ignored.
                rs = .Execute(SQLString)
                If Err.Number <> 0 Then
                    gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Version konnte nicht ausgelesen werden. Fehler: " & Err.Number & " " & Err.Description)
                    Err.Clear()
                Else
                    If rs.EOF = False Then
                        ' Prefixing "" makes the result a String under Option Strict Off.
                        AktuelleVersion = "" & rs.Fields(0).Value.ToString
                        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Versionsnummer ausgelesen: Aktuelle Version der KPPPT-Datenbank: " & AktuelleVersion)
                    Else
                        AktuelleVersion = "Version fehlt"
                        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Versionsnummer fehlt.")
                    End If
                End If
            End If
            .Close()
            neueVerbindung = Nothing
        End With

        Return AktuelleVersion
    End Function

    ''' <summary>
    ''' Lists the SQL Server instances that the network enumerator reports and keeps those where
    ''' ProgrammDBVorhanden can log in. Their names are added to the Serverangaben combo box, and a
    ''' newline-separated list is returned, which is empty when none responds.
    ''' </summary>
    Public Function Server_Vorhanden() As String
        Dim ServerName As String


        Dim instance As System.Data.Sql.SqlDataSourceEnumerator
        Dim dt As System.Data.DataTable
        Dim row As System.Data.DataRow
        instance = System.Data.Sql.SqlDataSourceEnumerator.Instance
        ' GetDataSources returns one row per instance; column 0 is the server name and column 1
        ' the instance name, which is empty for a default instance.
        dt = instance.GetDataSources()
        gAlleServer = ""

        'clear combobox items
        Serverangaben.MeineServer.Items.Clear()

        For Each row In dt.Rows
            Err.Clear()
            'für jeden einzelnen Server schauen, ob er verfügbar ist
            If row(1).ToString <> "" Then
                ServerName = row(0).ToString & "\" & row(1).ToString
            Else
                ServerName = row(0).ToString
            End If

            If ProgrammDBVorhanden(ServerName, gProvider) = True Then
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Server gefunden: " & ServerName)
                ' Each name is preceded by a newline, so two hits "A" and "B" give vbNewLine & "A"
                ' & vbNewLine & "B".
                gAlleServer = gAlleServer & vbNewLine & ServerName

                Serverangaben.MeineServer.Items.Add(ServerName)
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Server zu Auswahlliste hinzugefügt: " & ServerName)
            End If
        Next

        Server_Vorhanden = gAlleServer
        ' The function name is read back here as the value just assigned.
        If Server_Vorhanden <> "" Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Erreichbare Microsoft SQL Server gefunden:" & gAlleServer)
        Else
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Keine erreichbaren Microsoft SQL Server gefunden")
        End If

    End Function

    Public Function fVS(ByVal strText As String) As String
        ' Funktion zum verschlüsseln von Text, Übergeben wird der
        ' zu verschlüsselnde Text.
        ' Um den verschlüsselten Text wieder lesen zu können,
        ' mit der Funktion 'fES(text)' entschlüsseln.

        On Error Resume Next

        Dim strZeichen As String
        Dim nAscii As Integer
        Dim strCodiert As String = ""
        Dim i As Integer
        Dim iLength As Integer = Len(strText)

        For i = 1 To iLength
            strZeichen = Mid$(strText, i, 1)
            nAscii = Asc(strZeichen)

            If i Mod 2 = 0 Then
                nAscii = nAscii + 1
            Else
                nAscii = nAscii - 1
            End If

            ' Wraparound example: code 255 at an even position becomes 256 and then 1. fES maps
            ' that 1 back to 0 and then to 255.
            If nAscii > 255 Then
                nAscii = nAscii - 255
            End If
            If nAscii < 1 Then
                nAscii = 255 + nAscii
            End If

            strCodiert = strCodiert & Chr(nAscii)
        Next
        fVS = strCodiert
    End Function


    Public Function fES(ByVal strText As String) As String
        ' Funktion zum entschlüsseln von Text, Übergeben wird der
        ' zu entschlüsselnde Text, zurückgegeben wird der
        ' originale Text.

        On Error Resume Next

        Dim strZeichen As String
        Dim nAscii As Integer
        Dim strDecodiert As String = ""
        Dim i As Integer
        Dim iLength As Integer = Len(strText)

        For i = 1 To iLength
            strZeichen = Mid$(strText, i, 1)
            nAscii = Asc(strZeichen)

            If i Mod 2 <> 0 Then
                nAscii = nAscii + 1
            Else
                nAscii = nAscii - 1
            End If

            If nAscii > 255 Then
                nAscii = nAscii - 255
            End If
            If nAscii < 1 Then
                nAscii = 255 + nAscii
            End If

            strDecodiert = strDecodiert & Chr(nAscii)

        Next
        fES = strDecodiert
    End Function

    ''' <summary>
    ''' Finds the install folder in the registry and reads the INI there. It locates the connection
    ''' slot, decodes the password and derives database name and user. It then compares the frontend
    ''' version with gVersion. Each failure sets gDBText and returns early, leaving later fields
    ''' unset.
    ''' </summary>
    Public Sub ServerUndFrontendAuslesen()
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontendsuche...")

        ' A missing key means the program is not registered, so a dialog is shown. gInstallPfad is
        ' then checked right after.
        Dim rkNeu As RegistryKey = Registry.LocalMachine.OpenSubKey(gRegKeyPath)
        If Not (rkNeu Is Nothing) Then

            gInstallPfad = CType(rkNeu.GetValue("InstallLocation"), String)
            rkNeu.Close()

        Else
            My.Forms.ProgrammNichtRegistriert.ShowDialog()

        End If

        If gInstallPfad = "" Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontendsuche wurde abgebrochen, die Anwendung kann daher nicht aktualisiert werden.")
            gDBText = "Die Frontendsuche wurde abgebrochen, die Anwendung kann daher nicht aktualisiert werden."
            Exit Sub
        End If
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontendsuche beendet, Fundort: " & gInstallPfad)
        ' A trailing backslash is added so that file names can be appended directly, as done
        ' throughout this module.
        If Right(gInstallPfad, 1) <> "\" Then gInstallPfad = gInstallPfad & "\"
        Dim MeineInidatei As String
        MeineInidatei = "" & gInstallPfad & "KPPPT.ini"
        If IO.File.Exists(MeineInidatei) = False Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Ini-Datei " & MeineInidatei & " konnte nicht gefunden werden, zum Aktualisieren muss der Server manuell angegeben werden.")
            gDBText = "Die Ini-Datei " & MeineInidatei & " konnte nicht gefunden werden." & vbCrLf & "Dadurch konnte der aktuelle SQL-Server, der die KPPPT-Datenbank enthält, nicht ermittelt werden," & vbCrLf & "und es ist nicht bekannt, ob die KPPPT-Datenbank aktualisiert werden muss." & vbCrLf & "Zum Aktualisieren müssen Sie den Server manuell angeben."
            gKeineInidateiVorhanden = True
            Exit Sub
        End If

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Ini-Datei " & MeineInidatei & " wird ausgelesen...")
        Dim INI As INIDatei
        Dim SQLServerName As String
        Dim DBName As String
        INI = New INIDatei(MeineInidatei)

        ' This value names the active connection; it is matched against DBName1 to DBName20 below.
        SQLServerName = INI.WertLesen("KPPPT", "SQLServer", "", 1024)
        If SQLServerName = "" Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Die Ini-Datei " & MeineInidatei & " enthält keine Angaben zur aktuellen Verbindung, zum Aktualisieren muss der Server manuell angegeben werden.")
            gDBText = "Die Ini-Datei " & MeineInidatei & " enthält keine Angaben zur aktuellen Verbindung." & vbCrLf & "Dadurch konnte der aktuelle SQL-Server, der die KPPPT-Datenbank enthält, nicht ermittelt werden," & vbCrLf & "und es ist nicht bekannt, ob die KPPPT-Datenbank aktualisiert werden muss." & vbCrLf & "Zum Aktualisieren müssen Sie den Server manuell angeben."
            gKeineInidateiVorhanden = True
            Exit Sub
        End If

        ' Only slots 1 to 20 are searched. The first slot whose DBName equals the SQLServer value
        ' wins, and its password, OLE DB string, database and user are taken.
        For ii = 1 To 20
            DBName = INI.WertLesen("Verbindungen", "DBName" & ii, "", 1024)

            If DBName = SQLServerName Then
                gSQLPasswort = INI.WertLesen("Verbindungen", "SQLPW" & ii, "", 1024)
                ' The stored password is passed through GetRealPW first, then through fES to
                ' reverse fVS.
                gSQLPasswort = INI.GetRealPW(gSQLPasswort)
                gSQLPasswort = fES(gSQLPasswort)

                gUrsprungsOLEDB = INI.WertLesen("Verbindungen", "VerbindungOLEDB" & ii, "", 1024)

                gSQLDBNAme = GetVerbindungsParameter(gUrsprungsOLEDB, "Initial Catalog")
                gSQLUser = GetVerbindungsParameter(gUrsprungsOLEDB, "User ID")

                Exit For
            End If
        Next

        ' Still empty here means no slot matched, or the matching slot had no OLE DB string.
        If gUrsprungsOLEDB = "" Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Frontend konnte nicht ermittelt werden, die Ini-Datei enthält keine entsprechenden Informationen.")
            gDBText = "Der aktuelle SQL-Server, der die KPPPT-Datenbank enthält, konnte nicht ermittelt werden." & vbCrLf & "Es konnte daher nicht ermittelt werden, ob die KPPPT-Datenbank aktualisiert werden muss." & vbCrLf & "Zum Aktualisieren müssen Sie den Server manuell angeben."
            Exit Sub
        End If

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server OLEDB: " & gUrsprungsOLEDB)
        gUrsprungsVersionClient = INI.WertLesen("KPPPT", "VersionFuerUpdate", "", 1024)
        If gUrsprungsVersionClient = "" Then
            gUrsprungsVersionClient = "Keine Versionsangabe gefunden"
        End If
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Version des Frontends: " & gUrsprungsVersionClient)

        ' A missing version is neither enabled nor disabled here; the frontend button keeps its
        ' current state.
        If gUrsprungsVersionClient = "Keine Versionsangabe gefunden" Then
            gClientText = gClientText & "Das KPPPT-Frontend muss auf Version 6.06 aktualisiert werden"
        ElseIf gVersion > gUrsprungsVersionClient Then
            gClientText = gClientText & "Das KPPPT-Frontend muss von Version " & gUrsprungsVersionClient & " auf Version 6.06 aktualisiert werden"
            Setup.FrontendAktualisieren.Enabled = True
        ElseIf gVersion = gUrsprungsVersionClient Then
            gClientText = gClientText & "Das Frontend ist bereits aktuell"
            Setup.FrontendAktualisieren.Enabled = False
        Else
            gClientText = gClientText & "Das aktuelle Frontend hat eine höhere Version als 6.06. Bitte informieren Sie Ihren Systemadministrator."
            Setup.FrontendAktualisieren.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Returns True when a SqlClient connection opens with gSQLUser and gSQLPasswort on the given
    ''' server. The string names no database, so success shows only that the login works on that
    ''' server. pProvider is not used here.
    ''' </summary>
    Public Function ProgrammDBVorhanden(ByVal pServermitPort As String, ByVal pProvider As String) As Boolean
        Dim neueVerbindung As New System.Data.SqlClient.SqlConnection

        Dim neueVerbindungsZeichenfolge As String
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Suche SQL Server mit KPPPT...")
        On Error Resume Next
        neueVerbindungsZeichenfolge = "Password=" & gSQLPasswort & ";User ID=" & gSQLUser & ";Data Source=" & pServermitPort
        neueVerbindung.ConnectionString = neueVerbindungsZeichenfolge

        ' Errors are caught by On Error Resume Next, which was set above; the Err check that
        ' follows decides the result.
        neueVerbindung.Open()

        If Err.Number = 0 Then
            ProgrammDBVorhanden = True
        Else
            ProgrammDBVorhanden = False
        End If
        Err.Clear()

        ' Close is called on both paths; after a failed Open it has no effect.
        neueVerbindung.Close()
        neueVerbindung = Nothing
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Suche SQL Server mit KPPPT abgeschlossen." & vbCrLf)

    End Function

    ''' <summary>
    ''' Creates a shortcut to the installed .accde file in the desktop or start menu folder chosen
    ''' by pWas. It records the shortcut path in HKLM under the program key, in a value named pWas
    ''' &amp; "Link". It returns 0 on success and 2 after any error, which also increments gFehler.
    ''' </summary>
    Public Function VerknuepfungenAnlegen(ByVal pWas As String) As Integer
        'pwas = Desktop oder Startmenu oder UserDesktop odder UserStartmenu
        On Error GoTo Fehlerbehandlung
        Dim RegistryRoot As Object
        Dim Wscript As Object
        Dim objShortcut As Object
        Dim rkNeu As RegistryKey = Registry.LocalMachine.OpenSubKey(gRegKeyPath)
        Dim strPath As String
        Dim SetupPath As String

        VerknuepfungenAnlegen = 0
        On Error GoTo Fehlerbehandlung

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Frontendsuche...")

        SetupPath = gInstallPfad & "KPPPT.accde"
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & pWas & "-Verknüpfung anlegen...")
        ' The WMI StdRegProv object is used for the registry write below; rkNeu is used only to
        ' read the value back into the log.
        RegistryRoot = GetObject("winmgmts:{impersonationLevel=impersonate}!\\.\root\default:StdRegProv")
        Wscript = CreateObject("WScript.Shell")

        'LocalMachine braucht Admin-Rechte, da nur Admin ab Vista findet statt.

        'Pfade festlegen, je nachdem, für welchen User eine Startmenü oder Desktopverknüpfung angelegt werden soll
        Select Case pWas
            ' AllUsers folders are shared by every account; the plain names are the current
            ' user's. Any other pWas leaves the path empty.
            Case "Desktop"
                strPath = Wscript.SpecialFolders("AllUsersDesktop").ToString
            Case "UserDesktop"
                strPath = Wscript.SpecialFolders("Desktop").ToString
            Case "Startmenu"
                strPath = Wscript.SpecialFolders("AllUsersStartmenu").ToString
            Case "UserStartmenu"
                strPath = Wscript.SpecialFolders("Startmenu").ToString
            Case Else
                strPath = ""
        End Select

        'Objekt anlegen
        objShortcut = Wscript.CreateShortcut(strPath & "\" & gLinkName & ".lnk")
        ' The shortcut points at the .accde file itself, so it opens with whatever application is
        ' associated with that file type.
        objShortcut.TargetPath = SetupPath

        'Shortcut-Eigenschaften anlegen
        objShortcut.WindowStyle = 3
        objShortcut.IconLocation = gInstallPfad & "KPPPT.ico"
        objShortcut.Description = gLinkName
        objShortcut.Save()

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & pWas & "-Verknüpfung wurde angelegt.")

        'Registry ändern für Wiederherstellung bei Versionsänderungen
        RegistryRoot.SetStringValue(HKEY_LOCAL_MACHINE, gRegKeyPath, pWas & "Link", strPath & "\" & gLinkName & ".lnk")
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Eintrag in Registry für " & pWas & "Link: " & rkNeu.GetValue(pWas & "Link"))
        rkNeu.Close()

        ' The desktop is refreshed so that a new desktop shortcut appears without a manual
        ' refresh.
        Desktop_aktualisieren.WinApi.RefreshDesktop()

        Exit Function
Fehlerbehandlung:
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & pWas & "-Verknüpfung konnte nicht angelegt werden, Fehler: " & Err.Number & " " & Err.Description)
        gFehler = gFehler + 1
        VerknuepfungenAnlegen = 2
    End Function

    ''' <summary>
    ''' Reads the default value of HKCR\Access.Application\CurVer, which has the form
    ''' "Access.Application.N", and reports the third dot-separated part. For example,
    ''' "Access.Application.N" splits into three parts and yields "N". When the key is absent, the
    ''' result is an error text and gFehler is incremented.
    ''' </summary>
    Public Function GetMSAccessInformation() As String

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Suche installierte Access Version")


        Dim AppVer As String = ""
        Dim ClsID As String = "Access.Application\CurVer"
        Dim ValueInReg As String
        Dim typeArr() As String

        Using myVer As RegistryKey = Registry.ClassesRoot.OpenSubKey(ClsID)
            If Not myVer Is Nothing Then
                ValueInReg = myVer.GetValue("")
                typeArr = ValueInReg.Split(New Char() {"."c})
                AppVer = "MS Access Version " & typeArr(2) & " gefunden"
            End If
        End Using
        If AppVer = "" Then 'Access nicht vorhanden
            AppVer = "Fehler: Keine passende MS Access Version gefunden"
            gFehler = gFehler + 1
        End If

        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] " & AppVer)

        GetMSAccessInformation = AppVer
    End Function

    ''' <summary>
    ''' Returns the value of "Name=value" from a ";"-separated connection string, or an empty string
    ''' when the name is absent or the input is empty. In "A=1;Data Source=HOST;B=2", "Data Source"
    ''' starts at position 5, and the value runs from just after "=" up to the next ";", giving
    ''' "HOST".
    ''' </summary>
    Public Function GetVerbindungsParameter(ByVal pVerbindungKomplett As String, ByVal pParametername As String, Optional ByVal pTrennzeichen As String = ";") As String
        If pVerbindungKomplett <> "" Then
            Dim pos1 As Integer
            Dim pos2 As Integer
            pos1 = InStr(1, pVerbindungKomplett, pParametername & "=")
            If pos1 = 0 Then Return ""
            ' The search for ";" starts at the parameter itself, so only the separator ending this
            ' value is found.
            pos2 = InStr(pos1, pVerbindungKomplett, ";")
            If pos2 = 0 Then
                ' A value at the end of the string has no ";" after it, so the end is set to one
                ' past the last character.
                pos2 = Len(pVerbindungKomplett) + 1
            End If

            GetVerbindungsParameter = Mid(pVerbindungKomplett, pos1 + Len(pParametername) + 1, pos2 - (pos1 + Len(pParametername) + 1))

        Else
            GetVerbindungsParameter = ""
        End If
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function DateiIstGeoeffnet(ByVal fullFilePath As String) As Boolean
        Dim fileNumber As Integer = FreeFile()
        DateiIstGeoeffnet = False
        If File.Exists(fullFilePath) Then
            Try
                FileOpen(fileNumber, fullFilePath, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
            Catch
                DateiIstGeoeffnet = True
            Finally
                ' FileClose runs on both paths, so the file number taken from FreeFile is released
                ' again.
                FileClose(fileNumber)
            End Try
        End If
    End Function

End Module
