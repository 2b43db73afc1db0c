<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessagePJ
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MessagePJ))
        Me.LText = New System.Windows.Forms.Label()
        Me.PicBox1 = New System.Windows.Forms.PictureBox()
        Me.BOk = New System.Windows.Forms.Button()
        Me.LPocet = New System.Windows.Forms.Label()
        CType(Me.PicBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LText
        '
        Me.LText.AutoSize = True
        Me.LText.Location = New System.Drawing.Point(65, 29)
        Me.LText.Name = "LText"
        Me.LText.Size = New System.Drawing.Size(34, 13)
        Me.LText.TabIndex = 0
        Me.LText.Text = "LText"
        '
        'PicBox1
        '
        Me.PicBox1.Location = New System.Drawing.Point(12, 12)
        Me.PicBox1.Name = "PicBox1"
        Me.PicBox1.Size = New System.Drawing.Size(47, 47)
        Me.PicBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicBox1.TabIndex = 2
        Me.PicBox1.TabStop = False
        '
        'BOk
        '
        Me.BOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BOk.Image = CType(resources.GetObject("BOk.Image"), System.Drawing.Image)
        Me.BOk.Location = New System.Drawing.Point(286, 68)
        Me.BOk.Name = "BOk"
        Me.BOk.Size = New System.Drawing.Size(75, 23)
        Me.BOk.TabIndex = 1
        Me.BOk.Text = "Ok"
        Me.BOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BOk.UseVisualStyleBackColor = True
        '
        'LPocet
        '
        Me.LPocet.AutoSize = True
        Me.LPocet.Location = New System.Drawing.Point(65, 46)
        Me.LPocet.Name = "LPocet"
        Me.LPocet.Size = New System.Drawing.Size(41, 13)
        Me.LPocet.TabIndex = 3
        Me.LPocet.Text = "LPocet"
        '
        'MessagePJ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(373, 94)
        Me.Controls.Add(Me.LPocet)
        Me.Controls.Add(Me.PicBox1)
        Me.Controls.Add(Me.BOk)
        Me.Controls.Add(Me.LText)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MessagePJ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zpráva"
        CType(Me.PicBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LText As Label
    Friend WithEvents BOk As Button
    Friend WithEvents PicBox1 As PictureBox
    Friend WithEvents LPocet As Label
End Class
