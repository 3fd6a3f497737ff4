Imports Microsoft.Win32

Public Class TreiberTests
    Inherits Testumgebung

    Public Sub New()
        Registrieren(Treiber:=False)
        IniSchreiben("6.05")
        Starten()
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
    Public Sub FehlendesPaket_WirdAlsFehlschlagProtokolliert()
        Hauptfenster.strSetupPfad = Installordner & "/"
        Hauptfenster.MSSQLODBC.PerformClick()

        Assert.True(MSODBCSQLNichtInstalliert())
        Assert.True(Hauptfenster.MSSQLODBC.Enabled)
        Assert.Contains("Installation SQL Server ODBC fehlgeschlagen", Protokoll())
    End Sub

    <Fact>
    Public Sub ErstMitBeidenTreibernPruefenSieDasSystemErneut()
        Hauptfenster.MSSQLODBC.PerformClick()
        Assert.DoesNotContain("Systemprüfung...", Protokoll())

        Hauptfenster.MSSQLOLEDB.PerformClick()
        Assert.Contains("Systemprüfung...", Protokoll())
        Assert.Contains("Die KPPPT-Datenbank muss von Version 6.05 auf Version 6.06 aktualisiert werden.", gDBText)
    End Sub
End Class
