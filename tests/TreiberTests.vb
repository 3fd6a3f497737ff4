Imports Microsoft.Win32

Public Class TreiberTests
    Inherits Testumgebung

    ''' <summary>
    ''' Every test starts from a registered program and an ini at 6.05 but no driver keys, so
    ''' loading stops at the provider check.
    ''' </summary>
    Public Sub New()
        Registrieren(Treiber:=False)
        IniSchreiben("6.05")
        Starten()
        ' Loading points strSetupPfad at the executable's folder. The tests point it at
        ' Setupordner instead, from where installing OLE DB succeeds.
        Hauptfenster.strSetupPfad = Setupordner
    End Sub

    <Fact>
    Public Sub OhneTreiber_SperrtDieUpdatesUndInstalliertOleDb()
        Assert.False(Hauptfenster.SQLDB.Enabled)
        Assert.False(Hauptfenster.FrontendAktualisieren.Enabled)
        Assert.StartsWith("Die Provider MSOLEDBSQL und MSODBCSQL konnten nicht gefunden werden", Hauptfenster.OfficePfad.Text)

        Hauptfenster.MSSQLOLEDB.PerformClick()

        Assert.False(MSOLEDBSQLNichtInstalliert())
        Assert.False(Hauptfenster.MSSQLOLEDB.Enabled)
        Assert.Contains("Installation SQL Server OLEDB abgeschlossen.", Protokoll())
    End Sub

    <Fact>
    Public Sub FehlendesPaketBleibtAktiv_ErstMitBeidenTreibernWirdDasSystemGeprueft()
        ' ODBC alone does not start the system check.
        Hauptfenster.MSSQLODBC.PerformClick()
        Assert.DoesNotContain("Systemprüfung...", Protokoll())
        ' From the install folder the OLE DB installation fails, so its button stays enabled for
        ' another try and no system check follows.
        Hauptfenster.strSetupPfad = Installordner & "/"
        Hauptfenster.MSSQLOLEDB.PerformClick()
        Assert.True(MSOLEDBSQLNichtInstalliert())
        Assert.True(Hauptfenster.MSSQLOLEDB.Enabled)
        Assert.Contains("Installation SQL Server OLEDB fehlgeschlagen", Protokoll())
        Assert.DoesNotContain("Systemprüfung...", Protokoll())

        Hauptfenster.strSetupPfad = Setupordner
        ' Installing again from Setupordner succeeds. With both drivers present the system check
        ' runs and picks MSOLEDBSQL.
        Hauptfenster.MSSQLOLEDB.PerformClick()
        Assert.Contains("Systemprüfung...", Protokoll())
        Assert.Contains("Die KPPPT-Datenbank muss von Version 6.05 auf Version 6.06 aktualisiert werden.", gDBText)
        Assert.Equal("MSOLEDBSQL", gProvider)
        Assert.Contains(gDBText, Hauptfenster.OfficePfad.Text)
    End Sub
End Class
