<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgrammNichtRegistriert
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Hinweis = New System.Windows.Forms.Label()
        Me.Frontendordner = New System.Windows.Forms.TextBox()
        Me.Durchsuchen = New System.Windows.Forms.Button()
        Me.Weiter = New System.Windows.Forms.Button()
        Me.Abbruch = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Hinweis
        '
        Me.Hinweis.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Hinweis.Location = New System.Drawing.Point(12, 13)
        Me.Hinweis.Name = "Hinweis"
        Me.Hinweis.Size = New System.Drawing.Size(560, 60)
        Me.Hinweis.TabIndex = 0
        Me.Hinweis.Text = "Das KPP Prüfungstool SQL ist auf diesem Computer nicht registriert. Bitte geben S" & _
            "ie den Ordner an, in dem das Frontend KPPPT.accde installiert ist."
        '
        'Frontendordner
        '
        Me.Frontendordner.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frontendordner.Location = New System.Drawing.Point(15, 80)
        Me.Frontendordner.Name = "Frontendordner"
        Me.Frontendordner.Size = New System.Drawing.Size(412, 23)
        Me.Frontendordner.TabIndex = 1
        '
        'Durchsuchen
        '
        Me.Durchsuchen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Durchsuchen.Location = New System.Drawing.Point(433, 76)
        Me.Durchsuchen.Name = "Durchsuchen"
        Me.Durchsuchen.Size = New System.Drawing.Size(139, 30)
        Me.Durchsuchen.TabIndex = 2
        Me.Durchsuchen.Text = "&Durchsuchen..."
        Me.Durchsuchen.UseVisualStyleBackColor = True
        '
        'Weiter
        '
        Me.Weiter.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Weiter.Location = New System.Drawing.Point(288, 125)
        Me.Weiter.Name = "Weiter"
        Me.Weiter.Size = New System.Drawing.Size(139, 33)
        Me.Weiter.TabIndex = 3
        Me.Weiter.Text = "&Weiter"
        Me.Weiter.UseVisualStyleBackColor = True
        '
        'Abbruch
        '
        Me.Abbruch.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Abbruch.Location = New System.Drawing.Point(433, 125)
        Me.Abbruch.Name = "Abbruch"
        Me.Abbruch.Size = New System.Drawing.Size(139, 33)
        Me.Abbruch.TabIndex = 4
        Me.Abbruch.Text = "&Abbruch"
        Me.Abbruch.UseVisualStyleBackColor = True
        '
        'ProgrammNichtRegistriert
        '
        Me.AcceptButton = Me.Weiter
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Abbruch
        Me.ClientSize = New System.Drawing.Size(584, 170)
        Me.Controls.Add(Me.Hinweis)
        Me.Controls.Add(Me.Frontendordner)
        Me.Controls.Add(Me.Durchsuchen)
        Me.Controls.Add(Me.Weiter)
        Me.Controls.Add(Me.Abbruch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgrammNichtRegistriert"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "KPP Prüfungstool SQL nicht registriert"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Hinweis As System.Windows.Forms.Label
    Friend WithEvents Frontendordner As System.Windows.Forms.TextBox
    Friend WithEvents Durchsuchen As System.Windows.Forms.Button
    Friend WithEvents Weiter As System.Windows.Forms.Button
    Friend WithEvents Abbruch As System.Windows.Forms.Button
End Class
