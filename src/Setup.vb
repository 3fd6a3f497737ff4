''' <summary>
''' Drives a local update: loading opens the log, reads Access details and picks a database
''' provider, then either locks the update buttons when none is found or runs the system check and
''' shows server, database and client status. Provider buttons install an MSI and, once neither
''' provider button is still enabled, repeat detection and the status display. Every handler writes
''' to the shared global log, so it must be opened on load first.
''' </summary>
Public Class Setup
    ''' <summary>
    ''' Folder of the running executable with a trailing backslash, so installer file names can be
    ''' appended directly.
    ''' </summary>
    Friend strSetupPfad As String

    Private Sub FrontendAktualisieren_Click(sender As System.Object, e As System.EventArgs) Handles FrontendAktualisieren.Click
        ProgrammUpdate()
    End Sub

    Private Sub Setup_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'Texte für die Setupfenster allgemein vergeben

        FrontendAktualisieren.Text = "&KPP Prüfungstool SQL Version 6.06"
        Willkommen.Text = "Willkommen beim Update vom KPP Prüfungstool SQL auf Version 6.06 (Lokale Installation)"
        Me.Text = "Update KPPPT 6.06 (Lokale Installation) - Updateversion 6.06 vom 16.01.2023"
        strSetupPfad = New IO.FileInfo(Application.ExecutablePath).DirectoryName & "\"

        ' Runs before the later steps because they write to the global log writer.
        LogDatei_Bereitstellen()

        GetMSAccessInformation()

        ' An empty result means neither SQL Server provider was found, which is tested right
        ' below.
        gProvider = Provider_Bestimmen()

        'Sind die Provider nicht vorhanden, so kann der Kunde überhaupt nicht updaten.
        If gProvider = "" Then
            'Buttons sperren, die in jedem Fall bei fehlenden Providern sperren
            SQLDB.Enabled = False
            FrontendAktualisieren.Enabled = False
            OfficePfad.Text = "Die Provider MSOLEDBSQL und MSODBCSQL konnten nicht gefunden werden, bitte installieren Sie zunächst diese Provider."

        Else
            'Eine zweite Prüfung starten da die Anwendung ja auf einen aktuellen Stand übergehen soll.
            System_pruefen()
            'OfficePfad
            OfficePfad.Text = gServerText + vbCrLf + vbCrLf + gDBText + vbCrLf + vbCrLf + gClientText
        End If

    End Sub


    Private Sub Abbrechen_Click(sender As System.Object, e As System.EventArgs) Handles Abbrechen.Click
        ' Lets the form close and the prompt appear even if closing the log raises an error.
        On Error Resume Next
        'Log-Datei schließen
        gLogW.Close()
        gLogFS.Close()

        If MsgBox("Updateprotokoll ansehen?", vbQuestion + vbYesNo, "KPPPT Update") = vbYes Then
            Shell("notepad.exe " & gLogdatei, vbMaximizedFocus)
        End If

        Me.Close()
    End Sub

    'Starten des Updates des Backends
    Private Sub SQLDB_Click(sender As System.Object, e As System.EventArgs) Handles SQLDB.Click
        'Sind die wichtigen Pfade gefüllt
        gLogW.WriteLine(vbCrLf + "[" & Date.Now.ToString & "] KPPPT-Backend wird aktualisiert...")

        If gUrsprungsServername = "" Then
            Serverangaben.ShowDialog()
        End If

        ' Checked again because the dialog may be dismissed without supplying a server name.
        If gUrsprungsServername <> "" Then
            ServerUpdate()

            'Erst nach tatsächlichem Umstellen wird die INI-Datei geschrieben
            If gKeineInidateiVorhanden = True Then
                IniDateiSchreiben()
            End If
        Else
            gLogW.WriteLine(vbCrLf + "[" & Date.Now.ToString & "] KPPPT-Backend wurde nicht aktualisiert, es wurde keine Serververbindung angegeben.")
        End If

    End Sub

    Private Sub Datensichern_Click(sender As System.Object, e As System.EventArgs) Handles Datensichern.Click
        Datensicherung.Show()
    End Sub

    'Prozesse für Provider
    Private Sub MSSQLOLEDB_Click(sender As System.Object, e As System.EventArgs) Handles MSSQLOLEDB.Click
        gLogW.WriteLine("[" & Date.Now.ToString & "] Installation SQL Server OLEDB Client...")
        ' Waits for msiexec to exit so the check below sees the result; the quotes keep paths with
        ' spaces intact.
        Shell("Msiexec.exe /i " & Chr(34) & strSetupPfad & "SQLCLient\msoledbsql.msi" & Chr(34), vbNormalFocus, True)

        If MSOLEDBSQLNichtInstalliert() = True Then
            ' Left enabled on failure so the user can retry the installation.
            MSSQLOLEDB.Enabled = True
            gLogW.WriteLine("[" & Date.Now.ToString & "] Installation SQL Server OLEDB fehlgeschlagen")
        Else
            MSSQLOLEDB.Enabled = False
            gLogW.WriteLine("[" & Date.Now.ToString & "] Installation SQL Server OLEDB abgeschlossen.")
        End If

        ' The Enabled state doubles as the installed marker, so the status is refreshed only once
        ' both providers are installed.
        If MSSQLOLEDB.Enabled = False And MSSQLODBC.Enabled = False Then
            gProvider = Provider_Bestimmen()
            System_pruefen()
            OfficePfad.Text = gServerText + vbCrLf + vbCrLf + gDBText + vbCrLf + vbCrLf + gClientText
        End If

    End Sub

    Private Sub MSSQLODBC_Click(sender As System.Object, e As System.EventArgs) Handles MSSQLODBC.Click
        gLogW.WriteLine("[" & Date.Now.ToString & "] Installation SQL Server ODBC Client...")
        ' Same synchronous install as the OLEDB handler, using the ODBC package.
        Shell("Msiexec.exe /i " & Chr(34) & strSetupPfad & "SQLCLient\msodbcsql.msi" & Chr(34), vbNormalFocus, True)

        If MSODBCSQLNichtInstalliert() = True Then
            MSSQLODBC.Enabled = True
            gLogW.WriteLine("[" & Date.Now.ToString & "] Installation SQL Server ODBC fehlgeschlagen")
        Else
            MSSQLODBC.Enabled = False
            gLogW.WriteLine("[" & Date.Now.ToString & "] Installation SQL Server ODBC abgeschlossen.")
        End If

        ' Either handler may finish last, so both repeat the same refresh check.
        If MSSQLOLEDB.Enabled = False And MSSQLODBC.Enabled = False Then
            gProvider = Provider_Bestimmen()
            System_pruefen()
            OfficePfad.Text = gServerText + vbCrLf + vbCrLf + gDBText + vbCrLf + vbCrLf + gClientText
        End If

    End Sub
End Class
