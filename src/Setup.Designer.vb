<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Setup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Setup))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Willkommen = New System.Windows.Forms.Label()
        Me.Starttext = New System.Windows.Forms.Label()
        Me.FrontendAktualisieren = New System.Windows.Forms.Button()
        Me.OfficePfad = New System.Windows.Forms.TextBox()
        Me.Abbrechen = New System.Windows.Forms.Button()
        Me.SQLDB = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Datensichern = New System.Windows.Forms.Button()
        Me.MSSQLOLEDB = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MSSQLODBC = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(636, 25)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(266, 103)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Willkommen
        '
        Me.Willkommen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Willkommen.Location = New System.Drawing.Point(14, 70)
        Me.Willkommen.Name = "Willkommen"
        Me.Willkommen.Size = New System.Drawing.Size(616, 23)
        Me.Willkommen.TabIndex = 2
        Me.Willkommen.Text = "Willkommen bei der Installation des KPP Auswahltools Version 5.02 (Lokale Installa" & _
            "tion)"
        '
        'Starttext
        '
        Me.Starttext.AutoSize = True
        Me.Starttext.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Starttext.Location = New System.Drawing.Point(14, 134)
        Me.Starttext.Name = "Starttext"
        Me.Starttext.Size = New System.Drawing.Size(207, 17)
        Me.Starttext.TabIndex = 3
        Me.Starttext.Text = "Ergebnisse der Systemprüfung:"
        '
        'FrontendAktualisieren
        '
        Me.FrontendAktualisieren.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrontendAktualisieren.Location = New System.Drawing.Point(17, 503)
        Me.FrontendAktualisieren.Name = "FrontendAktualisieren"
        Me.FrontendAktualisieren.Size = New System.Drawing.Size(321, 30)
        Me.FrontendAktualisieren.TabIndex = 5
        Me.FrontendAktualisieren.Text = "Update &KPP Auswahltool auf Version "
        Me.FrontendAktualisieren.UseVisualStyleBackColor = True
        '
        'OfficePfad
        '
        Me.OfficePfad.AcceptsReturn = True
        Me.OfficePfad.AcceptsTab = True
        Me.OfficePfad.BackColor = System.Drawing.SystemColors.HighlightText
        Me.OfficePfad.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OfficePfad.ForeColor = System.Drawing.Color.Black
        Me.OfficePfad.Location = New System.Drawing.Point(17, 154)
        Me.OfficePfad.MaximumSize = New System.Drawing.Size(1800, 300)
        Me.OfficePfad.MinimumSize = New System.Drawing.Size(776, 60)
        Me.OfficePfad.Multiline = True
        Me.OfficePfad.Name = "OfficePfad"
        Me.OfficePfad.ReadOnly = True
        Me.OfficePfad.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.OfficePfad.Size = New System.Drawing.Size(885, 150)
        Me.OfficePfad.TabIndex = 10
        Me.OfficePfad.TabStop = False
        '
        'Abbrechen
        '
        Me.Abbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Abbrechen.Location = New System.Drawing.Point(782, 564)
        Me.Abbrechen.Name = "Abbrechen"
        Me.Abbrechen.Size = New System.Drawing.Size(120, 30)
        Me.Abbrechen.TabIndex = 8
        Me.Abbrechen.Text = "&Abbruch"
        Me.Abbrechen.UseVisualStyleBackColor = True
        '
        'SQLDB
        '
        Me.SQLDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SQLDB.Location = New System.Drawing.Point(17, 460)
        Me.SQLDB.Name = "SQLDB"
        Me.SQLDB.Size = New System.Drawing.Size(321, 30)
        Me.SQLDB.TabIndex = 6
        Me.SQLDB.Text = "&Update der KPP Datenbank (Backend)"
        Me.SQLDB.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(364, 483)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(0, 15)
        Me.Label5.TabIndex = 15
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(364, 460)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(394, 45)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Aktualisieren Sie die Datenbank (Dieser Button ist inaktiv, wenn das Update berei" & _
            "ts durchführt wurde)"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label1.Location = New System.Drawing.Point(364, 503)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(389, 30)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Aktualisieren Sie die Anwendung (Dieser Button ist inaktiv, wenn das Update berei" & _
            "ts durchgeführt wurde)"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(364, 344)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(394, 18)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Bitte führen Sie eine Sicherung der alten Version durch. (Optional)"
        '
        'Datensichern
        '
        Me.Datensichern.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datensichern.Location = New System.Drawing.Point(17, 337)
        Me.Datensichern.Name = "Datensichern"
        Me.Datensichern.Size = New System.Drawing.Size(321, 30)
        Me.Datensichern.TabIndex = 18
        Me.Datensichern.Text = "&Sicherung der alten Version"
        Me.Datensichern.UseVisualStyleBackColor = True
        '
        'MSSQLOLEDB
        '
        Me.MSSQLOLEDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MSSQLOLEDB.Location = New System.Drawing.Point(17, 378)
        Me.MSSQLOLEDB.Name = "MSSQLOLEDB"
        Me.MSSQLOLEDB.Size = New System.Drawing.Size(321, 30)
        Me.MSSQLOLEDB.TabIndex = 23
        Me.MSSQLOLEDB.Text = "&Installation neuer SQL-OLEDB-Treiber"
        Me.MSSQLOLEDB.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(364, 385)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(394, 21)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Bitte installieren Sie die aktuellen OLEDB-Treiber von Microsoft"
        '
        'MSSQLODBC
        '
        Me.MSSQLODBC.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MSSQLODBC.Location = New System.Drawing.Point(17, 418)
        Me.MSSQLODBC.Name = "MSSQLODBC"
        Me.MSSQLODBC.Size = New System.Drawing.Size(321, 30)
        Me.MSSQLODBC.TabIndex = 24
        Me.MSSQLODBC.Text = "Installation neuer SQL-&ODBC-Treiber"
        Me.MSSQLODBC.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(364, 425)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(394, 21)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Bitte installieren Sie die aktuellen ODBC-Treiber von Microsoft"
        '
        'Setup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(920, 630)
        Me.ControlBox = False
        Me.Controls.Add(Me.MSSQLOLEDB)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.MSSQLODBC)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Datensichern)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.SQLDB)
        Me.Controls.Add(Me.OfficePfad)
        Me.Controls.Add(Me.FrontendAktualisieren)
        Me.Controls.Add(Me.Abbrechen)
        Me.Controls.Add(Me.Starttext)
        Me.Controls.Add(Me.Willkommen)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Setup"
        Me.Text = "Setup KPP AT 5.02 (Lokale Installation)"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Willkommen As System.Windows.Forms.Label
    Friend WithEvents Starttext As System.Windows.Forms.Label
    Friend WithEvents FrontendAktualisieren As System.Windows.Forms.Button
    Friend WithEvents OfficePfad As System.Windows.Forms.TextBox
    Friend WithEvents Abbrechen As System.Windows.Forms.Button
    Friend WithEvents SQLDB As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Datensichern As System.Windows.Forms.Button
    Friend WithEvents MSSQLOLEDB As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MSSQLODBC As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
