Imports System.Reflection
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What each test starts from: the program's globals as in a new process, a registry of the tests'
''' own (MONO_REGISTRY_PATH), an install folder with the old frontend, the KPPPT database at 6.05
''' behind the SQL Server stand-in, and answers to the windows that the code shows modally.
''' </summary>
Public MustInherit Class Testumgebung
    Implements IDisposable

    Protected Const Passwort = "kpppt"
    Protected Shared ReadOnly Server As String = Environment.MachineName & "\KPPPT"
    Protected Shared ReadOnly Setupordner As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    Protected ReadOnly Installordner As String = IO.Path.Combine(IO.Path.GetTempPath(), "KPPPT-Test-" & Guid.NewGuid.ToString("N"))
    Protected ReadOnly Meldungen As New List(Of String)
    Protected Antwort As DialogResult = DialogResult.OK
    Private ReadOnly Dialoge As New Dictionary(Of String, Action(Of Form))
    Private WithEvents Uhr As New Timer With {.Interval = 50, .Enabled = True}

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(IO.Path.GetTempPath(), "KPPPT-Test-Registry"))
    End Sub

    Protected Sub New()
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE", False)
        IO.Directory.CreateDirectory(Installordner)
        Environment.SetEnvironmentVariable("Tmp", Installordner & "/Protokoll")
        IO.Directory.CreateDirectory(Installordner & "/Protokoll")
        IO.File.WriteAllText(Installordner & "/KPPPT.accde", "KPPPT 6.05")
        Datenbank("6.05")
        Zuruecksetzen()
    End Sub

    ''' <summary>The program's globals as a new process has them.</summary>
    Protected Sub Zuruecksetzen()
        For Each Fenster As Form In Application.OpenForms.Cast(Of Form).ToArray
            Fenster.Dispose()
        Next
        gInstallPfad = "" : gProvider = "" : gFehler = 0 : gKeineInidateiVorhanden = False
        gUrsprungsServername = "" : gUrsprungsOLEDB = "" : gSQLUser = "" : gSQLPasswort = "" : gSQLDBNAme = ""
        gServerText = "" : gDBText = "" : gClientText = ""
        If gLogW IsNot Nothing Then gLogW.Close()
    End Sub

    Protected ReadOnly Property Hauptfenster As Setup
        Get
            Return Global.UpdateKPPAT_Local.My.MyProject.Forms.Setup
        End Get
    End Property

    Protected ReadOnly Property Verbindungsdialog As Serverangaben
        Get
            Return Global.UpdateKPPAT_Local.My.MyProject.Forms.Serverangaben
        End Get
    End Property

    ''' <summary>Starts as the program does: the main window is shown and loads.</summary>
    Protected Sub Starten()
        Hauptfenster.Show()
    End Sub

    ''' <summary>The installed KPPPT in the registry, and the two drivers unless said otherwise.</summary>
    Protected Sub Registrieren(Optional ByVal Anwendung As Boolean = True, Optional ByVal Treiber As Boolean = True)
        If Anwendung Then Registry.LocalMachine.CreateSubKey(gRegKeyPath).SetValue("InstallLocation", Installordner)
        If Treiber Then
            Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Microsoft OLE DB Driver for SQL Server\Currentversion").Close()
            Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Microsoft ODBC Driver 17 for SQL Server\Currentversion").Close()
        End If
    End Sub

    ''' <summary>KPPPT.ini as the installed frontend has it.</summary>
    Protected Sub IniSchreiben(ByVal Version As String, Optional ByVal SQLPasswort As String = Passwort, Optional ByVal Anmeldung As String = "User ID=kpppt", Optional ByVal Datenquelle As String = "")
        Dim Ini As New INIDatei(Installordner & "/KPPPT.ini")
        Ini.WertSchreiben("KPPPT", "SQLServer", "KPPPT")
        Ini.WertSchreiben("KPPPT", "VersionFuerUpdate", Version)
        Ini.WertSchreiben("Verbindungen", "DBName1", "KPPPT")
        Ini.WertSchreiben("Verbindungen", "VerbindungOLEDB1", "Provider=MSOLEDBSQL;Persist Security Info=True;" & Anmeldung & ";Initial Catalog=KPPPT;Data Source=" & If(Datenquelle = "", Server, Datenquelle) & ";Current Language=German")
        Ini.WertSchreiben("Verbindungen", "SQLPW1", fVS(SQLPasswort) & "#######")
    End Sub

    Protected Function IniWert(ByVal Abschnitt As String, ByVal Schluessel As String) As String
        Return New INIDatei(Installordner & "/KPPPT.ini").WertLesen(Abschnitt, Schluessel, "", 1024)
    End Function

    ''' <summary>Sets the version of the KPPPT database (stubs/SqlServer/datenbank.sh), or only reads it.</summary>
    Protected Function Datenbank(Optional ByVal Version As String = Nothing) As String
        If Version IsNot Nothing Then Ausfuehren("bash", IO.Path.Combine(Setupordner, "../../../../stubs/SqlServer/datenbank.sh") & " " & Version)
        Return Ausfuehren("runuser", "-u postgres -- psql -d KPPPT -tAc ""SELECT DBVersion FROM _tabVersion""").Trim
    End Function

    Private Function Ausfuehren(ByVal Programm As String, ByVal Argumente As String) As String
        Dim Start As New ProcessStartInfo(Programm, Argumente) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using Prozess As Process = Process.Start(Start)
            Dim Ausgabe As String = Prozess.StandardOutput.ReadToEnd()
            Prozess.WaitForExit()
            Assert.True(Prozess.ExitCode = 0, Programm & " " & Argumente & ": " & Ausgabe)
            Return Ausgabe
        End Using
    End Function

    Protected Function Protokoll() As String
        ' read by another process: Mono keeps others in this one from a file opened for writing
        Return Ausfuehren("cat", gLogdatei.Replace("\", "/"))
    End Function

    ''' <summary>Runs Handlung once, when the window of that name is shown.</summary>
    Protected Sub Bei(ByVal Fenstername As String, ByVal Handlung As Action(Of Form))
        Dialoge(Fenstername) = Handlung
    End Sub

    ' Message boxes get Antwort and their text is kept; windows named with Bei get their Handlung.
    Private Sub Uhr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Uhr.Tick
        For Each Fenster As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Fenster.GetType.Name = "MessageBoxForm" AndAlso Fenster.Visible Then
                Meldungen.Add(CStr(Fenster.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Fenster)))
                Fenster.DialogResult = Antwort
            ElseIf Dialoge.ContainsKey(Fenster.Name) AndAlso Fenster.Visible Then
                Dim Handlung As Action(Of Form) = Dialoge(Fenster.Name)
                Dialoge.Remove(Fenster.Name)
                Handlung(Fenster)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Uhr.Stop()
        Uhr.Dispose()
        Zuruecksetzen()
        IO.Directory.Delete(Installordner, True)
    End Sub
End Class
