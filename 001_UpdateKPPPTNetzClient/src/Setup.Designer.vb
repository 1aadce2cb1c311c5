<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Setup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Setup))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Willkommen = New System.Windows.Forms.Label()
        Me.Starttext = New System.Windows.Forms.Label()
        Me.FrontendAktualisieren = New System.Windows.Forms.Button()
        Me.OfficePfad = New System.Windows.Forms.TextBox()
        Me.Abbrechen = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.UpdateLabel = New System.Windows.Forms.Label()
        Me.SicherungLabel = New System.Windows.Forms.Label()
        Me.Datensichern = New System.Windows.Forms.Button()
        Me.UpdateInfo = New System.Windows.Forms.TextBox()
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
        Me.Willkommen.Location = New System.Drawing.Point(14, 52)
        Me.Willkommen.Name = "Willkommen"
        Me.Willkommen.Size = New System.Drawing.Size(616, 50)
        Me.Willkommen.TabIndex = 2
        Me.Willkommen.Text = "Willkommen bei der Installation des KPP Auswahltools Version 5.02 (Lokale Install" &
    "ation)"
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
        Me.FrontendAktualisieren.Location = New System.Drawing.Point(18, 341)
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
        Me.OfficePfad.Location = New System.Drawing.Point(17, 163)
        Me.OfficePfad.MaximumSize = New System.Drawing.Size(1800, 300)
        Me.OfficePfad.MinimumSize = New System.Drawing.Size(776, 60)
        Me.OfficePfad.Multiline = True
        Me.OfficePfad.Name = "OfficePfad"
        Me.OfficePfad.ReadOnly = True
        Me.OfficePfad.Size = New System.Drawing.Size(885, 88)
        Me.OfficePfad.TabIndex = 10
        Me.OfficePfad.TabStop = False
        '
        'Abbrechen
        '
        Me.Abbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Abbrechen.Location = New System.Drawing.Point(782, 465)
        Me.Abbrechen.Name = "Abbrechen"
        Me.Abbrechen.Size = New System.Drawing.Size(120, 30)
        Me.Abbrechen.TabIndex = 8
        Me.Abbrechen.Text = "&Abbruch"
        Me.Abbrechen.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(365, 368)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(0, 15)
        Me.Label5.TabIndex = 15
        '
        'UpdateLabel
        '
        Me.UpdateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpdateLabel.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.UpdateLabel.Location = New System.Drawing.Point(365, 348)
        Me.UpdateLabel.Name = "UpdateLabel"
        Me.UpdateLabel.Size = New System.Drawing.Size(519, 23)
        Me.UpdateLabel.TabIndex = 17
        Me.UpdateLabel.Text = "2. Aktualisieren Sie die Anwendung"
        '
        'SicherungLabel
        '
        Me.SicherungLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SicherungLabel.Location = New System.Drawing.Point(365, 297)
        Me.SicherungLabel.Name = "SicherungLabel"
        Me.SicherungLabel.Size = New System.Drawing.Size(524, 18)
        Me.SicherungLabel.TabIndex = 19
        Me.SicherungLabel.Text = "1. Führen Sie eine Sicherung der alten Version durch. (Optional)"
        '
        'Datensichern
        '
        Me.Datensichern.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Datensichern.Location = New System.Drawing.Point(18, 290)
        Me.Datensichern.Name = "Datensichern"
        Me.Datensichern.Size = New System.Drawing.Size(321, 30)
        Me.Datensichern.TabIndex = 18
        Me.Datensichern.Text = "&Sicherung der alten Version"
        Me.Datensichern.UseVisualStyleBackColor = True
        '
        'UpdateInfo
        '
        Me.UpdateInfo.AcceptsReturn = True
        Me.UpdateInfo.AcceptsTab = True
        Me.UpdateInfo.BackColor = System.Drawing.SystemColors.Control
        Me.UpdateInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.UpdateInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpdateInfo.ForeColor = System.Drawing.Color.Black
        Me.UpdateInfo.Location = New System.Drawing.Point(17, 386)
        Me.UpdateInfo.MaximumSize = New System.Drawing.Size(1800, 300)
        Me.UpdateInfo.MinimumSize = New System.Drawing.Size(776, 60)
        Me.UpdateInfo.Multiline = True
        Me.UpdateInfo.Name = "UpdateInfo"
        Me.UpdateInfo.ReadOnly = True
        Me.UpdateInfo.Size = New System.Drawing.Size(885, 60)
        Me.UpdateInfo.TabIndex = 20
        Me.UpdateInfo.TabStop = False
        Me.UpdateInfo.Visible = False
        '
        'Setup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(920, 514)
        Me.ControlBox = False
        Me.Controls.Add(Me.UpdateInfo)
        Me.Controls.Add(Me.SicherungLabel)
        Me.Controls.Add(Me.Datensichern)
        Me.Controls.Add(Me.UpdateLabel)
        Me.Controls.Add(Me.Label5)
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
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents UpdateLabel As System.Windows.Forms.Label
    Friend WithEvents SicherungLabel As System.Windows.Forms.Label
    Friend WithEvents Datensichern As System.Windows.Forms.Button
    Friend WithEvents UpdateInfo As System.Windows.Forms.TextBox
End Class
