<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewStrediska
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewStrediska))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TBHledej = New System.Windows.Forms.TextBox()
        Me.LVStrediska = New System.Windows.Forms.ListView()
        Me.BOk = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LPocet = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RBNazev = New System.Windows.Forms.RadioButton()
        Me.RBCislo = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Hledej"
        '
        'TBHledej
        '
        Me.TBHledej.Location = New System.Drawing.Point(50, 23)
        Me.TBHledej.Name = "TBHledej"
        Me.TBHledej.Size = New System.Drawing.Size(100, 20)
        Me.TBHledej.TabIndex = 24
        '
        'LVStrediska
        '
        Me.LVStrediska.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVStrediska.FullRowSelect = True
        Me.LVStrediska.HideSelection = False
        Me.LVStrediska.Location = New System.Drawing.Point(7, 47)
        Me.LVStrediska.Name = "LVStrediska"
        Me.LVStrediska.Size = New System.Drawing.Size(367, 210)
        Me.LVStrediska.TabIndex = 25
        Me.LVStrediska.UseCompatibleStateImageBehavior = False
        Me.LVStrediska.View = System.Windows.Forms.View.Details
        '
        'BOk
        '
        Me.BOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BOk.Image = My.Resources.Resources.Ok_20px01
        Me.BOk.Location = New System.Drawing.Point(299, 263)
        Me.BOk.Name = "BOk"
        Me.BOk.Size = New System.Drawing.Size(75, 23)
        Me.BOk.TabIndex = 27
        Me.BOk.Text = "Ok"
        Me.BOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BOk.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 260)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Počet:"
        '
        'LPocet
        '
        Me.LPocet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LPocet.AutoSize = True
        Me.LPocet.Location = New System.Drawing.Point(51, 260)
        Me.LPocet.Name = "LPocet"
        Me.LPocet.Size = New System.Drawing.Size(13, 13)
        Me.LPocet.TabIndex = 29
        Me.LPocet.Text = "0"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RBNazev)
        Me.GroupBox1.Controls.Add(Me.RBCislo)
        Me.GroupBox1.Location = New System.Drawing.Point(156, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(218, 31)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hledadat dle:"
        '
        'RBNazev
        '
        Me.RBNazev.AutoSize = True
        Me.RBNazev.Location = New System.Drawing.Point(82, 12)
        Me.RBNazev.Name = "RBNazev"
        Me.RBNazev.Size = New System.Drawing.Size(56, 17)
        Me.RBNazev.TabIndex = 27
        Me.RBNazev.TabStop = True
        Me.RBNazev.Text = "Názvu"
        Me.RBNazev.UseVisualStyleBackColor = True
        '
        'RBCislo
        '
        Me.RBCislo.AutoSize = True
        Me.RBCislo.Location = New System.Drawing.Point(6, 12)
        Me.RBCislo.Name = "RBCislo"
        Me.RBCislo.Size = New System.Drawing.Size(70, 17)
        Me.RBCislo.TabIndex = 28
        Me.RBCislo.TabStop = True
        Me.RBCislo.Text = "Střediska"
        Me.RBCislo.UseVisualStyleBackColor = True
        '
        'ViewStrediska
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(381, 291)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LPocet)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BOk)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TBHledej)
        Me.Controls.Add(Me.LVStrediska)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ViewStrediska"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Střediska"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents TBHledej As TextBox
    Friend WithEvents LVStrediska As ListView
    Friend WithEvents BOk As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents LPocet As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RBNazev As RadioButton
    Friend WithEvents RBCislo As RadioButton
End Class
