''' <summary>
''' Dialog for naming the frontend folder by hand. It answers only through the global gInstallPfad:
''' Weiter sets it to the trimmed folder text and Abbruch sets it to an empty string, which
''' Datensicherung treats as no installation.
''' </summary>
Public Class ProgrammNichtRegistriert

    Private Sub Durchsuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Durchsuchen.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Frontendordner.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub Weiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Weiter.Click
        'Ein leerer Ordner gilt wie ein Abbruch der Frontendsuche
        gInstallPfad = Frontendordner.Text.Trim
        Close()
    End Sub

    Private Sub Abbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Abbruch.Click
        gInstallPfad = ""
        Close()
    End Sub
End Class
