''' <summary>
''' Starts the main window the way the program does and reads what it reports: server, database and
''' frontend status in OfficePfad, which update buttons are enabled, and what goes to message boxes
''' and the log. Each test first registers the install folder and usually writes KPPPT.ini. The
''' database stays at the base class version 6.05 unless a test sets it.
''' </summary>
Public Class StartTests
    Inherits Testumgebung

    <Theory>
    <InlineData("6.05", "Die KPPPT-Datenbank muss von Version 6.05 auf Version 6.06 aktualisiert werden.", True)>
    <InlineData("6.06", "Die KPPPT-Datenbank ist bereits aktuell", False)>
    Public Sub ZeigtServerDatenbankUndFrontend(ByVal Version As String, ByVal Datenbanktext As String, ByVal UpdateMoeglich As Boolean)
        Registrieren()
        IniSchreiben("6.05")
        ' The ini always says 6.05, so the frontend update is offered in both cases. Only the
        ' database version decides whether SQLDB is enabled: 6.05 needs the update, while 6.06 is
        ' already current.
        Datenbank(Version)
        Starten()

        ' Loading sets the setup path to the executable's folder with a trailing backslash.
        Assert.Equal(IO.Path.GetDirectoryName(Application.ExecutablePath) & "\", Hauptfenster.strSetupPfad)
        Assert.Contains("Die KPPPT-Datenbank befindet sich auf dem Server: " & Server, Hauptfenster.OfficePfad.Text)
        Assert.Contains(Datenbanktext, Hauptfenster.OfficePfad.Text)
        Assert.Contains("Das KPPPT-Frontend muss von Version 6.05 auf Version 6.06 aktualisiert werden", Hauptfenster.OfficePfad.Text)
        Assert.Equal(UpdateMoeglich, Hauptfenster.SQLDB.Enabled)
        Assert.True(Hauptfenster.FrontendAktualisieren.Enabled)
        Assert.Empty(Meldungen)
    End Sub

    <Fact>
    Public Sub FalschesPasswortInIni_MeldetServerNichtErreichbar()
        Registrieren()
        IniSchreiben("6.05", "falsch")
        Starten()

        Assert.Contains("nicht erreichbar", Assert.Single(Meldungen))
        ' The login failure text reaches only the log; the user sees a single "nicht erreichbar"
        ' message.
        Assert.Contains("Login failed for user 'kpppt'", Protokoll())
    End Sub

    <Fact>
    Public Sub LokalerServerOhneRechnername_BietetDieUpdatesAn()
        Registrieren()
        ' ".\KPPPT" names the local server without the computer name. It must still count as
        ' local, so no warning appears and both updates stay offered.
        IniSchreiben("6.05", Datenquelle:=".\KPPPT")
        Starten()

        Assert.DoesNotContain("nicht auf dem lokalen Computer", Hauptfenster.OfficePfad.Text)
        Assert.Contains("Die KPPPT-Datenbank muss von Version 6.05 auf Version 6.06 aktualisiert werden.", Hauptfenster.OfficePfad.Text)
        Assert.True(Hauptfenster.SQLDB.Enabled)
        Assert.True(Hauptfenster.FrontendAktualisieren.Enabled)
    End Sub

    <Fact>
    Public Sub VerbindungOhneUserID_PrueftDasSystemOhneAbsturz()
        Registrieren()
        ' Without User ID the connection string yields an empty SQL user. The check must still
        ' name the server and end in a single message.
        IniSchreiben("6.05", Anmeldung:="Integrated Security=SSPI")
        Starten()

        Assert.Equal("", gSQLUser)
        Assert.Contains("Die KPPPT-Datenbank befindet sich auf dem Server: " & Server, Hauptfenster.OfficePfad.Text)
        Assert.Contains("nicht erreichbar", Assert.Single(Meldungen))
    End Sub

    <Fact>
    Public Sub NichtRegistriert_FragtNachDemFrontendordner()
        Registrieren(Anwendung:=False)
        ' The base class timer runs this handler once the ProgrammNichtRegistriert window is
        ' visible, answering it while Starten waits.
        Bei("ProgrammNichtRegistriert", Sub(Fenster)
                                            CType(Fenster, ProgrammNichtRegistriert).Frontendordner.Text = Installordner
                                            CType(Fenster, ProgrammNichtRegistriert).Weiter.PerformClick()
                                        End Sub)
        Starten()

        ' The chosen folder is stored with a trailing backslash. No KPPPT.ini was written there,
        ' so the ini message appears while SQLDB stays enabled.
        Assert.Equal(Installordner & "\", gInstallPfad)
        Assert.Contains("Die Ini-Datei " & Installordner & "\KPPPT.ini konnte nicht gefunden werden.", Hauptfenster.OfficePfad.Text)
        Assert.True(Hauptfenster.SQLDB.Enabled)
    End Sub

    <Fact>
    Public Sub NichtRegistriert_AbbruchSperrtDieUpdates()
        Registrieren(Anwendung:=False)
        Dim Gefragt As Boolean = False
        Bei("ProgrammNichtRegistriert", Sub(Fenster)
                                            Gefragt = True
                                            CType(Fenster, ProgrammNichtRegistriert).Abbruch.PerformClick()
                                        End Sub)
        Starten()

        Assert.True(Gefragt)
        Assert.Equal("", gInstallPfad)
        Assert.Contains("Die Frontendsuche wurde abgebrochen", Hauptfenster.OfficePfad.Text)
        Assert.False(Hauptfenster.SQLDB.Enabled)
        Assert.False(Hauptfenster.FrontendAktualisieren.Enabled)
    End Sub

    <Fact>
    Public Sub Abbruch_NeinSchliesstProgrammUndProtokoll()
        Registrieren()
        IniSchreiben("6.06")
        Starten()
        Dim Fenster As Setup = Hauptfenster
        ' No answers the question whether to view the update log. Closing then disposes the window
        ' and closes the log writer, which throws on any later write.
        Antwort = DialogResult.No
        Fenster.Abbrechen.PerformClick()

        Assert.Equal("Updateprotokoll ansehen?", Assert.Single(Meldungen))
        Assert.True(Fenster.IsDisposed)
        Assert.Throws(Of ObjectDisposedException)(Sub() gLogW.WriteLine())
        Assert.Contains("Systemprüfung abgeschlossen", Protokoll())
    End Sub
End Class
