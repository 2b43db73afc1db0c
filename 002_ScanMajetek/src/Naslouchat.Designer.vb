<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Naslouchat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Naslouchat))
        Me.LSledovat = New System.Windows.Forms.Label()
        Me.BKonec = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LSledovat
        '
        Me.LSledovat.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LSledovat.Location = New System.Drawing.Point(12, 9)
        Me.LSledovat.Name = "LSledovat"
        Me.LSledovat.Size = New System.Drawing.Size(501, 145)
        Me.LSledovat.TabIndex = 3
        Me.LSledovat.Text = "Probíhá on-line sledování"
        Me.LSledovat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BKonec
        '
        Me.BKonec.Location = New System.Drawing.Point(428, 173)
        Me.BKonec.Name = "BKonec"
        Me.BKonec.Size = New System.Drawing.Size(75, 23)
        Me.BKonec.TabIndex = 2
        Me.BKonec.Text = "Ukončit"
        Me.BKonec.UseVisualStyleBackColor = True
        '
        'Naslouchat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.PaleGreen
        Me.ClientSize = New System.Drawing.Size(527, 206)
        Me.Controls.Add(Me.LSledovat)
        Me.Controls.Add(Me.BKonec)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Naslouchat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Naslouchat"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LSledovat As Label
    Friend WithEvents BKonec As Button
End Class
