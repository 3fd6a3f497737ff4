''' <summary>
''' Form that backs up the installed version by copying each file directly in gInstallPfad into its
''' subfolder named after gVorversion. Load enables Sichern only when gInstallPfad is set. The click
''' resets the shared counter gFehler before PruefeOrdner and the copies, judges the outcome by its
''' value afterwards, reports success or the error count, and closes.
''' </summary>
Public Class Datensicherung
    Dim strSicherungsPfad As String

    Private Sub Datensicherung_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The path is built before the empty check, but it is used only once Sichern is enabled,
        ' which needs a non-empty gInstallPfad.
        strSicherungsPfad = gInstallPfad & gVorversion & "\"
        If gInstallPfad = "" Then
            Hinweis.Text = "Es wurde keine installierte Version von KPPPT gefunden, die gesichert werden kann."
            Sichern.Enabled = False
        Else
            Hinweis.Text = "Die Dateien der installierten Version in " & gInstallPfad & " werden in den Ordner " & strSicherungsPfad & " gesichert."
            Sichern.Enabled = True
        End If
    End Sub

    Private Sub Sichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sichern.Click
        gLogW.WriteLine(vbCrLf & "[" & System.DateTime.Now.ToString & "] Sicherung der alten Version nach " & strSicherungsPfad & "...")
        Cursor = Cursors.WaitCursor
        gFehler = 0
        PruefeOrdner(strSicherungsPfad, "Sicherungsordner")
        ' Subfolders are not copied, so the backup folder (itself a subfolder) and older backups
        ' stay out of the new backup.
        For Each Datei As String In IO.Directory.GetFiles(gInstallPfad)
            DateiKopieren(gInstallPfad, strSicherungsPfad, IO.Path.GetFileName(Datei))
        Next
        Cursor = Cursors.Default

        If gFehler = 0 Then
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Sicherung der alten Version abgeschlossen.")
            MsgBox("Die alte Version wurde in den Ordner " & strSicherungsPfad & " gesichert.", vbInformation, "KPPPT Update")
        Else
            gLogW.WriteLine("[" & System.DateTime.Now.ToString & "] Sicherung der alten Version mit " & gFehler & " Fehler(n) beendet.")
            MsgBox("Bei der Sicherung der alten Version sind " & gFehler & " Fehler aufgetreten. Einzelheiten stehen im Updateprotokoll.", vbExclamation, "KPPPT Update")
        End If
        Close()
    End Sub

    Private Sub Schliessen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schliessen.Click
        Close()
    End Sub
End Class
