' Collects the SQL Server connection details for the KPPPT database and keeps them in global
' variables. The server name, optionally joined with a port, becomes gUrsprungsServername, and it
' is combined with the user and database name into the OLE DB connection string gUrsprungsOLEDB.
' The search button checks the database fields, calls Server_Vorhanden and then lets the user
' choose from MeineServer. Cancelling writes a log line and closes the form without setting the
' connection globals.
Imports Microsoft.Win32
Imports ADODB

Public Class Serverangaben
    ''' <summary>
    ''' Server name as passed to Data Source, for example "SRV\INST" with port 1433 becomes
    ''' "SRV\INST,1433".
    ''' </summary>
    Dim strServer As String

    Private Sub InstallDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InstallDB.Click
        ' When a field is empty the form stays open and no global is changed.
        If Eingabepruefung() = False Then
            Exit Sub
        End If

        strServer = MeineServer.Text
        ' The port is appended only when the port field is not empty, using SQL Server's
        ' "host,port" form.
        If Len(Portnummer.Text) <> 0 Then strServer = strServer & "," & Portnummer.Text

        gSQLPasswort = DBPasswort.Text
        gSQLDBNAme = DBName.Text
        gSQLUser = DBBenutzer.Text

        gUrsprungsServername = strServer
        ' User and database name must be assigned above before this line, because it reads the
        ' globals. The password is not part of the string and is kept only in gSQLPasswort.
        gUrsprungsOLEDB = "Provider=" & gProvider & ";Persist Security Info=True;User ID=" & gSQLUser & ";Initial Catalog=" & gSQLDBNAme & ";Data Source=" & gUrsprungsServername & ";Current Language=German"

        Close()

    End Sub
    ''' <summary>
    ''' Only the first empty field in this order is reported. The server field gets no focus, unlike
    ''' the others.
    ''' </summary>
    Private Function Eingabepruefung() As Boolean
        'Prüft die eingegebenen Daten auf Vollständigkeit

        Eingabepruefung = True

        If MeineServer.Text = "" Then
            MsgBox("Bitte geben Sie den Servernamen an.")
            Eingabepruefung = False
        ElseIf DBName.Text = "" Then
            MsgBox("Bitte geben Sie den gewünschten Namen für die Datenbank von KPPPT an.")
            DBName.Focus()
            Eingabepruefung = False
        ElseIf DBBenutzer.Text = "" Then
            MsgBox("Bitte geben Sie den gewünschten Namen für den SQL-Benutzer an.")
            DBBenutzer.Focus()
            Eingabepruefung = False
        ElseIf DBPasswort.Text = "" Then
            MsgBox("Bitte geben Sie das gewünschte Passwort für den SQL-Benutzer an.")
            DBPasswort.Focus()
            Eingabepruefung = False
        End If
    End Function

    Private Sub Abbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Abbruch.Click
        ' The timestamped entry starts on a new line of the log. No connection global is set on
        ' this path.
        gLogW.WriteLine(vbCrLf & "[" & Date.Now.ToString & "] KPPPT-Backend wurde nicht aktualisiert, es wurde keine Serververbindung angegeben.")
        MsgBox("Sie haben die Eingabe der Verbindungsangaben abgebrochen, die Datenbank kann daher nicht aktualisiert werden.")
        Close()

    End Sub

    Private Sub Serverangaben_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Updateassistent KPP Prüfungstool SQL 6.06"
    End Sub

    Private Sub Server_suchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Server_suchen.Click
        'Sucht auf allen erreichbaren SQL-Server-Instanzen nach der angegebenen Datenbank

        If DBName.Text = "" Then
            MsgBox("Bitte geben Sie den gewünschten Namen für die Datenbank der Anwendung KPPPT an.")
            DBName.Focus()
            Exit Sub
        ElseIf DBBenutzer.Text = "" Then
            MsgBox("Bitte geben Sie den gewünschten Namen für den SQL-Benutzer an.")
            DBBenutzer.Focus()
            Exit Sub
        ElseIf DBPasswort.Text = "" Then
            MsgBox("Bitte geben Sie das gewünschte Passwort für den SQL-Benutzer an.")
            DBPasswort.Focus()
            Exit Sub
        End If

        ' These are set before the search, so they keep these values even when no server is found.
        gSQLDBNAme = DBName.Text
        gSQLPasswort = DBPasswort.Text
        gSQLUser = DBBenutzer.Text

        Cursor = Cursors.WaitCursor
        If Server_Vorhanden() = "" Then
            MsgBox("Es wurde keine KPPPT Datenbank auf erreichbaren SQL Servern gefunden. " & vbNewLine &
            "Bitte stellen Sie sicher, dass die Installation der KPPPT-Datenbank-Komponente erfolgreich durchgeführt wurde." & vbNewLine & vbNewLine &
            "Sollte dies sichergestellt sein und die Datenbank wurde dennoch nicht gefunden, so kann das daran liegen, " & vbNewLine &
            "dass zur Verbindung auf den entsprechenden Server zusätzlich zu Servername und Instanzname eine Portangabe notwendig ist.")
            ' The wait cursor is reset on both paths, the early exit and the normal one.
            Cursor = Cursors.Default
            Exit Sub
        End If

        Cursor = Cursors.Default

        ' A single entry is selected automatically. With zero or several entries the list is
        ' opened so the user can choose.
        If MeineServer.Items.Count = 1 Then
            MeineServer.SelectedItem = MeineServer.Items(0)
        Else
            MeineServer.Focus()
            MeineServer.DroppedDown = True
        End If
    End Sub
End Class
