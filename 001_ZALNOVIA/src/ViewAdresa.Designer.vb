<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewAdresa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewAdresa))
        Me.LPocet = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TBHledej = New System.Windows.Forms.TextBox()
        Me.LVAdr = New System.Windows.Forms.ListView()
        Me.BOk = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RBMesto = New System.Windows.Forms.RadioButton()
        Me.RBUlice = New System.Windows.Forms.RadioButton()
        Me.RBIC = New System.Windows.Forms.RadioButton()
        Me.RBJmeno = New System.Windows.Forms.RadioButton()
        Me.RBFirma = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LPocet
        '
        Me.LPocet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LPocet.AutoSize = True
        Me.LPocet.Location = New System.Drawing.Point(47, 360)
        Me.LPocet.Margin = New System.Windows.Forms.Padding(0)
        Me.LPocet.Name = "LPocet"
        Me.LPocet.Size = New System.Drawing.Size(13, 13)
        Me.LPocet.TabIndex = 29
        Me.LPocet.Text = "0"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 360)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Počet:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Hledej"
        '
        'TBHledej
        '
        Me.TBHledej.Location = New System.Drawing.Point(51, 22)
        Me.TBHledej.Name = "TBHledej"
        Me.TBHledej.Size = New System.Drawing.Size(100, 20)
        Me.TBHledej.TabIndex = 25
        '
        'LVAdr
        '
        Me.LVAdr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVAdr.BackColor = System.Drawing.SystemColors.Window
        Me.LVAdr.FullRowSelect = True
        Me.LVAdr.HideSelection = False
        Me.LVAdr.Location = New System.Drawing.Point(11, 46)
        Me.LVAdr.Name = "LVAdr"
        Me.LVAdr.Size = New System.Drawing.Size(721, 308)
        Me.LVAdr.TabIndex = 26
        Me.LVAdr.UseCompatibleStateImageBehavior = False
        Me.LVAdr.View = System.Windows.Forms.View.Details
        '
        'BOk
        '
        Me.BOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BOk.Image = Global.ZALNOVIA.My.Resources.Resources.Ok_20px01
        Me.BOk.Location = New System.Drawing.Point(657, 360)
        Me.BOk.Name = "BOk"
        Me.BOk.Size = New System.Drawing.Size(75, 23)
        Me.BOk.TabIndex = 30
        Me.BOk.Text = "Ok"
        Me.BOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BOk.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RBMesto)
        Me.GroupBox1.Controls.Add(Me.RBUlice)
        Me.GroupBox1.Controls.Add(Me.RBIC)
        Me.GroupBox1.Controls.Add(Me.RBJmeno)
        Me.GroupBox1.Controls.Add(Me.RBFirma)
        Me.GroupBox1.Location = New System.Drawing.Point(157, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(575, 31)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hledadat dle:"
        '
        'RBMesto
        '
        Me.RBMesto.AutoSize = True
        Me.RBMesto.Location = New System.Drawing.Point(270, 12)
        Me.RBMesto.MinimumSize = New System.Drawing.Size(60, 0)
        Me.RBMesto.Name = "RBMesto"
        Me.RBMesto.Size = New System.Drawing.Size(60, 17)
        Me.RBMesto.TabIndex = 31
        Me.RBMesto.TabStop = True
        Me.RBMesto.Text = "Město"
        Me.RBMesto.UseVisualStyleBackColor = True
        '
        'RBUlice
        '
        Me.RBUlice.AutoSize = True
        Me.RBUlice.Location = New System.Drawing.Point(204, 12)
        Me.RBUlice.MinimumSize = New System.Drawing.Size(60, 0)
        Me.RBUlice.Name = "RBUlice"
        Me.RBUlice.Size = New System.Drawing.Size(60, 17)
        Me.RBUlice.TabIndex = 30
        Me.RBUlice.TabStop = True
        Me.RBUlice.Text = "Ulice"
        Me.RBUlice.UseVisualStyleBackColor = True
        '
        'RBIC
        '
        Me.RBIC.AutoSize = True
        Me.RBIC.Location = New System.Drawing.Point(138, 12)
        Me.RBIC.MinimumSize = New System.Drawing.Size(60, 0)
        Me.RBIC.Name = "RBIC"
        Me.RBIC.Size = New System.Drawing.Size(60, 17)
        Me.RBIC.TabIndex = 29
        Me.RBIC.TabStop = True
        Me.RBIC.Text = "IČ"
        Me.RBIC.UseVisualStyleBackColor = True
        '
        'RBJmeno
        '
        Me.RBJmeno.AutoSize = True
        Me.RBJmeno.Location = New System.Drawing.Point(72, 12)
        Me.RBJmeno.MinimumSize = New System.Drawing.Size(60, 0)
        Me.RBJmeno.Name = "RBJmeno"
        Me.RBJmeno.Size = New System.Drawing.Size(60, 17)
        Me.RBJmeno.TabIndex = 27
        Me.RBJmeno.TabStop = True
        Me.RBJmeno.Text = "Jméno"
        Me.RBJmeno.UseVisualStyleBackColor = True
        '
        'RBFirma
        '
        Me.RBFirma.AutoSize = True
        Me.RBFirma.Location = New System.Drawing.Point(6, 12)
        Me.RBFirma.MinimumSize = New System.Drawing.Size(60, 0)
        Me.RBFirma.Name = "RBFirma"
        Me.RBFirma.Size = New System.Drawing.Size(60, 17)
        Me.RBFirma.TabIndex = 28
        Me.RBFirma.TabStop = True
        Me.RBFirma.Text = "Firma"
        Me.RBFirma.UseVisualStyleBackColor = True
        '
        'ViewAdresa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(743, 393)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BOk)
        Me.Controls.Add(Me.LPocet)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TBHledej)
        Me.Controls.Add(Me.LVAdr)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ViewAdresa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Adresy"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LPocet As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TBHledej As TextBox
    Friend WithEvents LVAdr As ListView
    Friend WithEvents BOk As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RBMesto As RadioButton
    Friend WithEvents RBUlice As RadioButton
    Friend WithEvents RBIC As RadioButton
    Friend WithEvents RBJmeno As RadioButton
    Friend WithEvents RBFirma As RadioButton
End Class
