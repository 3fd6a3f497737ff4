<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Datensicherung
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
        Me.Hinweis = New System.Windows.Forms.Label()
        Me.Sichern = New System.Windows.Forms.Button()
        Me.Schliessen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Hinweis
        '
        Me.Hinweis.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Hinweis.Location = New System.Drawing.Point(12, 13)
        Me.Hinweis.Name = "Hinweis"
        Me.Hinweis.Size = New System.Drawing.Size(560, 80)
        Me.Hinweis.TabIndex = 0
        '
        'Sichern
        '
        Me.Sichern.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sichern.Location = New System.Drawing.Point(288, 105)
        Me.Sichern.Name = "Sichern"
        Me.Sichern.Size = New System.Drawing.Size(139, 33)
        Me.Sichern.TabIndex = 1
        Me.Sichern.Text = "&Sichern"
        Me.Sichern.UseVisualStyleBackColor = True
        '
        'Schliessen
        '
        Me.Schliessen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Schliessen.Location = New System.Drawing.Point(433, 105)
        Me.Schliessen.Name = "Schliessen"
        Me.Schliessen.Size = New System.Drawing.Size(139, 33)
        Me.Schliessen.TabIndex = 2
        Me.Schliessen.Text = "S&chließen"
        Me.Schliessen.UseVisualStyleBackColor = True
        '
        'Datensicherung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Schliessen
        Me.ClientSize = New System.Drawing.Size(584, 150)
        Me.Controls.Add(Me.Hinweis)
        Me.Controls.Add(Me.Sichern)
        Me.Controls.Add(Me.Schliessen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Datensicherung"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sicherung der alten Version"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Hinweis As System.Windows.Forms.Label
    Friend WithEvents Sichern As System.Windows.Forms.Button
    Friend WithEvents Schliessen As System.Windows.Forms.Button
End Class
