''' <summary>
''' Drives the Serverangaben dialog by clicking its buttons. Filled fields become the global server
''' name, OLE DB string and password. An empty field or a cancel is reported through a message box
''' that the base class records. The server search fills the server list.
''' </summary>
Public Class ServerangabenTests
    Inherits Testumgebung

    Public Sub New()
        LogDatei_Bereitstellen()
        ' PerformClick only raises Click on a visible control, so the dialog is shown before any
        ' test clicks.
        Verbindungsdialog.Show()
    End Sub

    Private Sub Ausfuellen(ByVal SQLPasswort As String)
        Verbindungsdialog.DBName.Text = "KPPPT"
        Verbindungsdialog.DBBenutzer.Text = "kpppt"
        Verbindungsdialog.DBPasswort.Text = SQLPasswort
    End Sub

    <Fact>
    Public Sub Weiter_SetztDieVerbindungMitPort()
        Ausfuellen(Passwort)
        Verbindungsdialog.MeineServer.Text = "SRV\INST"
        Verbindungsdialog.Portnummer.Text = "1433"
        ' Held in a local because once this form is disposed, the default instance would be a new
        ' form.
        Dim Dialog As Serverangaben = Verbindungsdialog
        Dialog.InstallDB.PerformClick()

        Assert.Equal("SRV\INST,1433", gUrsprungsServername)
        ' Provider is empty because the globals start reset and no system check has run to set
        ' gProvider.
        Assert.Equal("Provider=;Persist Security Info=True;User ID=kpppt;Initial Catalog=KPPPT;Data Source=SRV\INST,1433;Current Language=German", gUrsprungsOLEDB)
        Assert.Equal(Passwort, gSQLPasswort)
        Assert.True(Dialog.IsDisposed)
    End Sub

    <Fact>
    Public Sub Weiter_MeldetDasErsteLeereFeldUndBleibtOffen()
        Ausfuellen(Passwort)
        Verbindungsdialog.MeineServer.Text = "SRV"
        Verbindungsdialog.DBBenutzer.Text = ""
        Verbindungsdialog.InstallDB.PerformClick()

        ' Server, name and password are filled, so the missing user is the only field reported.
        Assert.Equal("Bitte geben Sie den gewünschten Namen für den SQL-Benutzer an.", Assert.Single(Meldungen))
        Assert.False(Verbindungsdialog.IsDisposed)
        Assert.Equal("", gUrsprungsServername)
    End Sub

    <Fact>
    Public Sub Abbruch_ProtokolliertUndSchliesst()
        Dim Dialog As Serverangaben = Verbindungsdialog
        Dialog.Abbruch.PerformClick()

        Assert.Contains("es wurde keine Serververbindung angegeben", Protokoll())
        Assert.Contains("abgebrochen", Assert.Single(Meldungen))
        Assert.True(Dialog.IsDisposed)
    End Sub

    <Fact>
    Public Sub ServerSuchen_FindetDieInstanzDesStandIns()
        Ausfuellen(Passwort)
        Verbindungsdialog.Server_suchen.PerformClick()

        Assert.Equal(Environment.MachineName.ToUpper & "\KPPPT", Verbindungsdialog.MeineServer.SelectedItem)
        Assert.Empty(Meldungen)
    End Sub

    <Fact>
    Public Sub ServerSuchen_MitFalschemPasswortFindetKeineDatenbank()
        Ausfuellen("falsch")
        Verbindungsdialog.Server_suchen.PerformClick()

        ' With the wrong password no server qualifies, so the list stays empty.
        Assert.Empty(Verbindungsdialog.MeineServer.Items)
        Assert.StartsWith("Es wurde keine KPPPT Datenbank auf erreichbaren SQL Servern gefunden.", Assert.Single(Meldungen))
    End Sub
End Class
