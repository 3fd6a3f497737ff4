''' <summary>
''' Drives the update assistant end to end through its forms, using helpers inherited from
''' Testumgebung. Each test registers an installation, may write an INI first, starts the main
''' window and clicks a button. It then checks files, INI values, the database version, the recorded
''' messages in Meldungen and which buttons stay enabled. Two tests start a second time to see that
''' the next start treats the update as done.
''' </summary>
Public Class AktualisierungTests
    Inherits Testumgebung

    ''' <summary>
    ''' Every test that copies KPPPT.accde or reads gUpdateskript needs this, because ProgrammUpdate
    ''' and ServerUpdate take both from strSetupPfad.
    ''' </summary>
    Private Sub StartenMitSetupordner()
        Starten()
        ' The test host is not the program's folder: the setup files lie beside the tests.
        Hauptfenster.strSetupPfad = Setupordner
    End Sub

    <Fact>
    Public Sub Datensicherung_KopiertDieAlteVersion()
        Registrieren()
        IniSchreiben("6.05")
        Starten()
        Hauptfenster.Datensichern.PerformClick()
        ' The backup form is reached through its default instance, the one the click above is
        ' expected to have shown. Its Sichern copies the files and closes the form.
        Global.UpdateKPPAT_Local.My.MyProject.Forms.Datensicherung.Sichern.PerformClick()

        Dim Sicherung As String = Installordner & "/" & gVorversion & "/"
        Assert.Equal("KPPPT 6.05", IO.File.ReadAllText(Sicherung & "KPPPT.accde"))
        Assert.Equal(IO.File.ReadAllText(Installordner & "/KPPPT.ini"), IO.File.ReadAllText(Sicherung & "KPPPT.ini"))
        Assert.StartsWith("Die alte Version wurde in den Ordner", Assert.Single(Meldungen))
    End Sub

    <Fact>
    Public Sub Anwendung_ErsetztFrontendUndIstBeimNaechstenStartAktuell()
        Registrieren()
        IniSchreiben("6.05")
        StartenMitSetupordner()
        Hauptfenster.FrontendAktualisieren.PerformClick()

        Assert.Equal(IO.File.ReadAllBytes(Setupordner & "KPPPT.accde"), IO.File.ReadAllBytes(Installordner & "/KPPPT.accde"))
        Assert.Equal("6.06", IniWert("KPPPT", "VersionFuerUpdate"))
        Assert.Equal("Das Frontend wurde auf Version 6.06 aktualisiert.", Assert.Single(Meldungen))
        Assert.False(Hauptfenster.FrontendAktualisieren.Enabled)

        ' The restart checks that what the update left on disk is enough for the next start to
        ' call the frontend current and keep its button off.
        Zuruecksetzen()
        Starten()
        Assert.Contains("Das Frontend ist bereits aktuell", Hauptfenster.OfficePfad.Text)
        Assert.False(Hauptfenster.FrontendAktualisieren.Enabled)
    End Sub

    <Fact>
    Public Sub Anwendung_GeoeffnetesFrontendBleibtUnveraendert()
        Registrieren()
        IniSchreiben("6.05")
        StartenMitSetupordner()
        ' FileShare.None holds the frontend open during the click, so ProgrammUpdate is expected
        ' to stop at its open-file check: no copy, no INI write, and the button still enabled.
        Using Geoeffnet As New IO.FileStream(Installordner & "/KPPPT.accde", IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            Hauptfenster.FrontendAktualisieren.PerformClick()
        End Using

        Assert.Contains("noch geöffnet", Assert.Single(Meldungen))
        Assert.Equal("KPPPT 6.05", IO.File.ReadAllText(Installordner & "/KPPPT.accde"))
        Assert.Equal("6.05", IniWert("KPPPT", "VersionFuerUpdate"))
        Assert.True(Hauptfenster.FrontendAktualisieren.Enabled)
    End Sub

    <Fact>
    Public Sub Datenbank_OhneIniFragtNachDemServerUndSchreibtDieIni()
        Registrieren()
        StartenMitSetupordner()
        Assert.True(Hauptfenster.SQLDB.Enabled)
        ' Registered before the click, because without an INI the click is expected to open
        ' Serverangaben and wait for these entries.
        Bei("Serverangaben", Sub(Fenster)
                                 Dim Dialog = CType(Fenster, Serverangaben)
                                 Dialog.DBName.Text = "KPPPT" : Dialog.DBBenutzer.Text = "kpppt" : Dialog.DBPasswort.Text = Passwort
                                 Dialog.MeineServer.Text = Server
                                 Dialog.InstallDB.PerformClick()
                             End Sub)
        Hauptfenster.SQLDB.PerformClick()

        ' A version of 6.06 shows that the script ran and the version check matched gVersion,
        ' which is the only path on which ServerUpdate disables SQLDB.
        Assert.Equal("6.06", Datenbank())
        Assert.Equal("Die KPPPT-Datenbank wurde auf Version 6.06 aktualisiert.", Assert.Single(Meldungen))
        Assert.False(Hauptfenster.SQLDB.Enabled)
        Assert.Equal(Server, IniWert("Verbindungen", "SQLServer1"))

        Zuruecksetzen()
        Starten()
        Assert.Contains("Die KPPPT-Datenbank ist bereits aktuell", Hauptfenster.OfficePfad.Text)
        Assert.False(Hauptfenster.SQLDB.Enabled)
    End Sub

    <Fact>
    Public Sub Datenbank_MitIniGehtDirektZumUpdate()
        Registrieren()
        IniSchreiben("6.05")
        StartenMitSetupordner()
        Dim Gefragt As Boolean = False
        Bei("Serverangaben", Sub(Fenster) Gefragt = True)
        Hauptfenster.SQLDB.PerformClick()

        Assert.False(Gefragt)
        Assert.Equal("6.06", Datenbank())
        Assert.False(Hauptfenster.SQLDB.Enabled)
    End Sub

    <Fact>
    Public Sub Datenbank_FehlgeschlageneVerbindungWirdGemeldet()
        Registrieren()
        IniSchreiben("6.05", "falsch")
        StartenMitSetupordner()
        ' Cleared so that Assert.Single counts only what the click reports.
        Meldungen.Clear()
        Hauptfenster.SQLDB.PerformClick()

        Assert.Contains("nicht erreichbar", Assert.Single(Meldungen))
        ' ServerUpdate logs this line and leaves before reading the script, so the database stays
        ' at 6.05.
        Assert.Contains("Verbindung zum Server fehlgeschlagen. Fehler:", Protokoll())
        Assert.Equal("6.05", Datenbank())
    End Sub
End Class
