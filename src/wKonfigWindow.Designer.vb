<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wKonfigWindow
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
        Me.lVersion = New System.Windows.Forms.Label()
        Me.cbVersion = New System.Windows.Forms.ComboBox()
        Me.lFormat = New System.Windows.Forms.Label()
        Me.cbFormat = New System.Windows.Forms.ComboBox()
        Me.bOK = New System.Windows.Forms.Button()
        Me.bCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lVersion
        '
        Me.lVersion.AutoSize = True
        Me.lVersion.Location = New System.Drawing.Point(12, 15)
        Me.lVersion.Name = "lVersion"
        Me.lVersion.Size = New System.Drawing.Size(86, 13)
        Me.lVersion.TabIndex = 0
        Me.lVersion.Text = "Edgecam Version"
        '
        'cbVersion
        '
        Me.cbVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVersion.Location = New System.Drawing.Point(120, 12)
        Me.cbVersion.Name = "cbVersion"
        Me.cbVersion.Size = New System.Drawing.Size(234, 21)
        Me.cbVersion.TabIndex = 1
        '
        'lFormat
        '
        Me.lFormat.AutoSize = True
        Me.lFormat.Location = New System.Drawing.Point(12, 42)
        Me.lFormat.Name = "lFormat"
        Me.lFormat.Size = New System.Drawing.Size(67, 13)
        Me.lFormat.TabIndex = 2
        Me.lFormat.Text = "Exportformat"
        '
        'cbFormat
        '
        Me.cbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFormat.Location = New System.Drawing.Point(120, 39)
        Me.cbFormat.Name = "cbFormat"
        Me.cbFormat.Size = New System.Drawing.Size(234, 21)
        Me.cbFormat.TabIndex = 3
        '
        'bOK
        '
        Me.bOK.Location = New System.Drawing.Point(120, 75)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(114, 30)
        Me.bOK.TabIndex = 4
        Me.bOK.Text = "OK"
        Me.bOK.UseVisualStyleBackColor = True
        '
        'bCancel
        '
        Me.bCancel.Location = New System.Drawing.Point(240, 75)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(114, 30)
        Me.bCancel.TabIndex = 5
        Me.bCancel.Text = "Abbrechen"
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'wKonfigWindow
        '
        Me.AcceptButton = Me.bOK
        Me.CancelButton = Me.bCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(366, 117)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.cbFormat)
        Me.Controls.Add(Me.lFormat)
        Me.Controls.Add(Me.cbVersion)
        Me.Controls.Add(Me.lVersion)
        Me.Name = "wKonfigWindow"
        Me.Text = "Konfiguration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lVersion As System.Windows.Forms.Label
    Friend WithEvents cbVersion As System.Windows.Forms.ComboBox
    Friend WithEvents lFormat As System.Windows.Forms.Label
    Friend WithEvents cbFormat As System.Windows.Forms.ComboBox
    Friend WithEvents bOK As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
End Class
