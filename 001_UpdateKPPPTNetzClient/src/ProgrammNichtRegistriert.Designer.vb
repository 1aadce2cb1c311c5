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
        Me.Weiter = New System.Windows.Forms.Button()
        Me.Installpfad = New System.Windows.Forms.TextBox()
        Me.OrdnerAuswaehlen = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Abbruch = New System.Windows.Forms.Button()
        Me.Hinweise = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Weiter
        '
        Me.Weiter.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Weiter.Location = New System.Drawing.Point(12, 180)
        Me.Weiter.Name = "Weiter"
        Me.Weiter.Size = New System.Drawing.Size(209, 29)
        Me.Weiter.TabIndex = 18
        Me.Weiter.Text = "&Weiter"
        Me.Weiter.UseVisualStyleBackColor = True
        '
        'Installpfad
        '
        Me.Installpfad.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Installpfad.Location = New System.Drawing.Point(12, 126)
        Me.Installpfad.Name = "Installpfad"
        Me.Installpfad.Size = New System.Drawing.Size(480, 23)
        Me.Installpfad.TabIndex = 7
        '
        'OrdnerAuswaehlen
        '
        Me.OrdnerAuswaehlen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OrdnerAuswaehlen.Location = New System.Drawing.Point(510, 126)
        Me.OrdnerAuswaehlen.Name = "OrdnerAuswaehlen"
        Me.OrdnerAuswaehlen.Size = New System.Drawing.Size(209, 27)
        Me.OrdnerAuswaehlen.TabIndex = 8
        Me.OrdnerAuswaehlen.Text = "&Ordner auswählen"
        Me.OrdnerAuswaehlen.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(192, 17)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Installationsordner des KPPPT-Frontends"
        '
        'Abbruch
        '
        Me.Abbruch.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Abbruch.Location = New System.Drawing.Point(510, 180)
        Me.Abbruch.Name = "Abbruch"
        Me.Abbruch.Size = New System.Drawing.Size(209, 29)
        Me.Abbruch.TabIndex = 19
        Me.Abbruch.Text = "&Abbruch"
        Me.Abbruch.UseVisualStyleBackColor = True
        '
        'Hinweise
        '
        Me.Hinweise.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Hinweise.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Hinweise.Location = New System.Drawing.Point(12, 26)
        Me.Hinweise.Multiline = True
        Me.Hinweise.Name = "Hinweise"
        Me.Hinweise.ReadOnly = True
        Me.Hinweise.Size = New System.Drawing.Size(707, 58)
        Me.Hinweise.TabIndex = 21
        Me.Hinweise.TabStop = False
        '
        'ProgrammNichtRegistriert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(731, 237)
        Me.ControlBox = False
        Me.Controls.Add(Me.Hinweise)
        Me.Controls.Add(Me.Abbruch)
        Me.Controls.Add(Me.Installpfad)
        Me.Controls.Add(Me.OrdnerAuswaehlen)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Weiter)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgrammNichtRegistriert"
        Me.Text = "Wo ist das KPPPT-Frontend installiert?"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Weiter As System.Windows.Forms.Button
    Friend WithEvents Installpfad As System.Windows.Forms.TextBox
    Friend WithEvents OrdnerAuswaehlen As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Abbruch As System.Windows.Forms.Button
    Friend WithEvents Hinweise As System.Windows.Forms.TextBox
End Class
