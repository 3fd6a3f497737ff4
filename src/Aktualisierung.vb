''' <summary>
''' Runs the two updates of an installed KPPPT. ProgrammUpdate copies the frontend KPPPT.accde from
''' the setup folder into gInstallPfad and then records gVersion in KPPPT.ini. ServerUpdate runs the
''' script gUpdateskript against the server given by gUrsprungsOLEDB. Both log with timestamps to
''' gLogW and report by message box. Each disables its Setup button only on success, so a failed
''' step can be tried again.
''' </summary>
Module Aktualisierung

    'Name des Updateskripts der KPPPT-Datenbank im Setupordner
    Public Const gUpdateskript = "KPPPT_Update_606.sql"

    Public Sub ProgrammUpdate()
        ' gInstallPfad and Setup.strSetupPfad must end with a path separator, because file names
        ' are appended to them directly.
        Dim Frontend As String = gInstallPfad & "KPPPT.accde"
        gLogW.WriteLine(vbCrLf & "[" & System.DateTime.Now.ToString & "] KPPPT-Frontend wird aktualisiert...")

        ' This check runs before the copy, so an open frontend leaves the file, the INI version
        ' and the enabled button as they were.
        If DateiIstGeoeffnet(Frontend) = True Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Die Datei " & Frontend & " ist geöffnet, das Frontend wurde nicht aktualisiert.")
            MsgBox("Das KPP Prüfungstool SQL ist noch geöffnet. Bitte schließen Sie die Anwendung auf diesem Computer und versuchen Sie es erneut.", vbExclamation, "KPPPT Update")
            Exit Sub
        End If

        If DateiKopieren(Setup.strSetupPfad, gInstallPfad, "KPPPT.accde") = False Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] KPPPT-Frontend konnte nicht aktualisiert werden.")
            MsgBox("Das Frontend konnte nicht aktualisiert werden. Einzelheiten stehen im Updateprotokoll.", vbExclamation, "KPPPT Update")
            Exit Sub
        End If

        Dim INI As New INIDatei(gInstallPfad & "KPPPT.ini")
        ' The version is written only after a successful copy, so VersionFuerUpdate does not move
        ' ahead of the frontend that is actually installed.
        INI.WertSchreiben("KPPPT", "VersionFuerUpdate", gVersion)
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] KPPPT-Frontend wurde auf Version " & gVersion & " aktualisiert.")
        MsgBox("Das Frontend wurde auf Version " & gVersion & " aktualisiert.", vbInformation, "KPPPT Update")
        Setup.FrontendAktualisieren.Enabled = False
    End Sub

    Public Sub ServerUpdate()
        ' From here on, failures do not throw. Each call that can fail, including ReadAllText on a
        ' missing script file, is followed by its own Err.Number check.
        On Error Resume Next

        Dim neueVerbindung As New ADODB.Connection
        gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server " & gUrsprungsServername & " herstellen...")

        With neueVerbindung
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Mode = 1
            .CommandTimeout = 15
            .ConnectionTimeout = 15
            .Open(gUrsprungsOLEDB & ";Password=" & gSQLPasswort)

            If Err.Number <> 0 Then
                MsgBox("Der angegebene Server oder die Datenbank existiert nicht oder ist nicht erreichbar. Bitte stellen Sie sicher, dass die Verbindungsangaben korrekt sind und versuchen Sie es erneut.")
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Verbindung zum Server fehlgeschlagen. Fehler: " & Err.Number & " " & Err.Description)
                Err.Clear()
                Exit Sub
            End If

            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Updateskript " & gUpdateskript & " wird ausgeführt...")
            ' The whole file goes to the server as one command. A failing script is only logged
            ' here; success is decided below.
            .Execute(IO.File.ReadAllText(Setup.strSetupPfad & gUpdateskript))
            If Err.Number <> 0 Then
                gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Updateskript fehlgeschlagen. Fehler: " & Err.Number & " " & Err.Description)
                Err.Clear()
            End If
            .Close()
        End With

        ' Success means the version reported afterwards equals gVersion. A script that errors but
        ' still sets the version counts as updated, and a clean run that leaves the old version
        ' does not.
        gUrsprungsVersion = Pruefe_Version()
        If gUrsprungsVersion = gVersion Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] KPPPT-Datenbank wurde auf Version " & gVersion & " aktualisiert.")
            MsgBox("Die KPPPT-Datenbank wurde auf Version " & gVersion & " aktualisiert.", vbInformation, "KPPPT Update")
            Setup.SQLDB.Enabled = False
        Else
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] KPPPT-Datenbank konnte nicht aktualisiert werden, Version: " & gUrsprungsVersion)
            MsgBox("Die KPPPT-Datenbank konnte nicht auf Version " & gVersion & " aktualisiert werden. Einzelheiten stehen im Updateprotokoll.", vbExclamation, "KPPPT Update")
        End If
    End Sub
End Module
