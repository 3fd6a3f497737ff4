''' <summary>
''' Checks INIDatei against a real temporary file: writes go to disk and reads come back through
''' WertLesen, and a password written in its stored form returns unchanged through GetRealPW and
''' fES.
''' </summary>
Public Class INIDateiTests
    Implements IDisposable

    Private ReadOnly Datei As String = IO.Path.GetTempFileName()

    <Fact>
    Public Sub WertSchreiben_ErsetztImAbschnittUndErgaenzt()
        IO.File.WriteAllLines(Datei, {"[KPPPT]", "SQLServer=ALT", "", "[Verbindungen]", "DBName1=KPPPT"})
        Dim Ini As New INIDatei(Datei)
        ' A lowercase section and key still match [KPPPT] and SQLServer, so the old line is
        ' replaced in place, spelled as the caller wrote it ("sqlserver").
        Ini.WertSchreiben("kpppt", "sqlserver", "NEU")
        Ini.WertSchreiben("KPPPT", "VersionFuerUpdate", "6.06")
        Ini.WertSchreiben("Neu", "Schluessel", "a=b")

        Assert.Equal({"[KPPPT]", "sqlserver=NEU", "VersionFuerUpdate=6.06", "", "[Verbindungen]", "DBName1=KPPPT", "[Neu]", "Schluessel=a=b"}, IO.File.ReadAllLines(Datei))
        Assert.Equal("a=b", Ini.WertLesen("Neu", "Schluessel", "", 1024))
        ' A size of 4 leaves room for three characters, so "KPPPT" comes back as "KPP".
        Assert.Equal("KPP", Ini.WertLesen("Verbindungen", "DBName1", "", 4))
        Assert.Equal("fehlt", Ini.WertLesen("Verbindungen", "SQLServer", "fehlt", 1024))
    End Sub

    <Theory>
    <InlineData("geheim")>
    <InlineData("$")>
    Public Sub Passwort_KommtUeberDieIniUnveraendertZurueck(ByVal Passwort As String)
        Dim Ini As New INIDatei(Datei)
        Ini.WertSchreiben("Verbindungen", "SQLPW1", fVS(Passwort) & "#######")

        Assert.Equal(Passwort, fES(Ini.GetRealPW(Ini.WertLesen("Verbindungen", "SQLPW1", "", 1024))))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(Datei)
    End Sub
End Class
