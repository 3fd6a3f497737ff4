<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Serverangaben
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Serverangaben))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.InstallDB = New System.Windows.Forms.Button()
        Me.Abbruch = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Portnummer = New System.Windows.Forms.TextBox()
        Me.MeineServer = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Server_suchen = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LocalServerVersions = New System.Windows.Forms.ComboBox()
        Me.DBBenutzer = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DBPasswort = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DBName = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'InstallDB
        '
        Me.InstallDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InstallDB.Location = New System.Drawing.Point(161, 273)
        Me.InstallDB.Name = "InstallDB"
        Me.InstallDB.Size = New System.Drawing.Size(139, 33)
        Me.InstallDB.TabIndex = 8
        Me.InstallDB.Text = "&Weiter"
        Me.InstallDB.UseVisualStyleBackColor = True
        '
        'Abbruch
        '
        Me.Abbruch.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Abbruch.Location = New System.Drawing.Point(386, 273)
        Me.Abbruch.Name = "Abbruch"
        Me.Abbruch.Size = New System.Drawing.Size(139, 33)
        Me.Abbruch.TabIndex = 9
        Me.Abbruch.Text = "&Abbruch"
        Me.Abbruch.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 207)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(85, 17)
        Me.Label7.TabIndex = 50
        Me.Label7.Text = "Portnummer"
        '
        'Portnummer
        '
        Me.Portnummer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Portnummer.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Portnummer.Location = New System.Drawing.Point(161, 202)
        Me.Portnummer.Name = "Portnummer"
        Me.Portnummer.Size = New System.Drawing.Size(69, 24)
        Me.Portnummer.TabIndex = 6
        '
        'MeineServer
        '
        Me.MeineServer.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.MeineServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeineServer.FormattingEnabled = True
        Me.MeineServer.Location = New System.Drawing.Point(161, 174)
        Me.MeineServer.Name = "MeineServer"
        Me.MeineServer.Size = New System.Drawing.Size(364, 24)
        Me.MeineServer.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoEllipsis = True
        Me.Label3.CausesValidation = False
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(11, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(673, 57)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'Server_suchen
        '
        Me.Server_suchen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Server_suchen.Location = New System.Drawing.Point(545, 169)
        Me.Server_suchen.Name = "Server_suchen"
        Me.Server_suchen.Size = New System.Drawing.Size(139, 33)
        Me.Server_suchen.TabIndex = 5
        Me.Server_suchen.Text = "Server s&uchen"
        Me.Server_suchen.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 177)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 17)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "SQL Server Name"
        '
        'LocalServerVersions
        '
        Me.LocalServerVersions.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.LocalServerVersions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LocalServerVersions.FormattingEnabled = True
        Me.LocalServerVersions.Location = New System.Drawing.Point(3, 320)
        Me.LocalServerVersions.Name = "LocalServerVersions"
        Me.LocalServerVersions.Size = New System.Drawing.Size(565, 24)
        Me.LocalServerVersions.TabIndex = 54
        Me.LocalServerVersions.Visible = False
        '
        'DBBenutzer
        '
        Me.DBBenutzer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBBenutzer.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBBenutzer.Location = New System.Drawing.Point(161, 115)
        Me.DBBenutzer.Name = "DBBenutzer"
        Me.DBBenutzer.Size = New System.Drawing.Size(364, 24)
        Me.DBBenutzer.TabIndex = 2
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 150)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 17)
        Me.Label12.TabIndex = 62
        Me.Label12.Text = "Passwort "
        '
        'DBPasswort
        '
        Me.DBPasswort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBPasswort.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBPasswort.Location = New System.Drawing.Point(161, 145)
        Me.DBPasswort.Name = "DBPasswort"
        Me.DBPasswort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.DBPasswort.Size = New System.Drawing.Size(364, 24)
        Me.DBPasswort.TabIndex = 3
        Me.DBPasswort.UseSystemPasswordChar = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 120)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(102, 17)
        Me.Label11.TabIndex = 61
        Me.Label11.Text = "SQL-Benutzer "
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 90)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(112, 17)
        Me.Label10.TabIndex = 60
        Me.Label10.Text = "Datenbankname"
        '
        'DBName
        '
        Me.DBName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBName.Location = New System.Drawing.Point(161, 85)
        Me.DBName.Name = "DBName"
        Me.DBName.Size = New System.Drawing.Size(364, 24)
        Me.DBName.TabIndex = 1
        '
        'Serverangaben
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(723, 348)
        Me.Controls.Add(Me.DBBenutzer)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.DBPasswort)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.DBName)
        Me.Controls.Add(Me.LocalServerVersions)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Server_suchen)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Portnummer)
        Me.Controls.Add(Me.MeineServer)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Abbruch)
        Me.Controls.Add(Me.InstallDB)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Serverangaben"
        Me.Text = "Installationsassistent KPP Auswahltool 5.02 (Netzwerkinstallation Client)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents InstallDB As System.Windows.Forms.Button
    Friend WithEvents Abbruch As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Portnummer As System.Windows.Forms.TextBox
    Friend WithEvents MeineServer As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Server_suchen As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LocalServerVersions As System.Windows.Forms.ComboBox
    Friend WithEvents DBBenutzer As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents DBPasswort As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DBName As System.Windows.Forms.TextBox
End Class
