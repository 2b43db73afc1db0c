<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CisFirmy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CisFirmy))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TBDatabaze = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TBNazFirmy = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TBCisFirmy = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BSmaz = New System.Windows.Forms.Button()
        Me.BUloz = New System.Windows.Forms.Button()
        Me.GVData = New System.Windows.Forms.DataGridView()
        Me.BKonec = New System.Windows.Forms.Button()
        Me.BClear = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GVData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TBDatabaze)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TBNazFirmy)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TBCisFirmy)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(535, 96)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Frima"
        '
        'TBDatabaze
        '
        Me.TBDatabaze.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBDatabaze.Location = New System.Drawing.Point(92, 59)
        Me.TBDatabaze.Name = "TBDatabaze"
        Me.TBDatabaze.Size = New System.Drawing.Size(437, 20)
        Me.TBDatabaze.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Databáze firmy:"
        '
        'TBNazFirmy
        '
        Me.TBNazFirmy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBNazFirmy.Location = New System.Drawing.Point(92, 36)
        Me.TBNazFirmy.Name = "TBNazFirmy"
        Me.TBNazFirmy.Size = New System.Drawing.Size(437, 20)
        Me.TBNazFirmy.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Jméno firmy:"
        '
        'TBCisFirmy
        '
        Me.TBCisFirmy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBCisFirmy.Location = New System.Drawing.Point(92, 13)
        Me.TBCisFirmy.Name = "TBCisFirmy"
        Me.TBCisFirmy.Size = New System.Drawing.Size(437, 20)
        Me.TBCisFirmy.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "IČ firmy"
        '
        'BSmaz
        '
        Me.BSmaz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BSmaz.BackColor = System.Drawing.Color.PeachPuff
        Me.BSmaz.Location = New System.Drawing.Point(12, 346)
        Me.BSmaz.Name = "BSmaz"
        Me.BSmaz.Size = New System.Drawing.Size(94, 23)
        Me.BSmaz.TabIndex = 3
        Me.BSmaz.Text = "Smaž firmu"
        Me.BSmaz.UseVisualStyleBackColor = False
        '
        'BUloz
        '
        Me.BUloz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BUloz.BackColor = System.Drawing.Color.PaleGreen
        Me.BUloz.Location = New System.Drawing.Point(112, 346)
        Me.BUloz.Name = "BUloz"
        Me.BUloz.Size = New System.Drawing.Size(94, 23)
        Me.BUloz.TabIndex = 4
        Me.BUloz.Text = "Ulož firmu"
        Me.BUloz.UseVisualStyleBackColor = False
        '
        'GVData
        '
        Me.GVData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GVData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GVData.Location = New System.Drawing.Point(13, 114)
        Me.GVData.Name = "GVData"
        Me.GVData.Size = New System.Drawing.Size(534, 223)
        Me.GVData.TabIndex = 5
        '
        'BKonec
        '
        Me.BKonec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BKonec.BackColor = System.Drawing.Color.PeachPuff
        Me.BKonec.Image = My.Resources.Resources.konec02
        Me.BKonec.Location = New System.Drawing.Point(452, 346)
        Me.BKonec.Name = "BKonec"
        Me.BKonec.Size = New System.Drawing.Size(94, 23)
        Me.BKonec.TabIndex = 25
        Me.BKonec.Text = "Konec"
        Me.BKonec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BKonec.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BKonec.UseVisualStyleBackColor = False
        '
        'BClear
        '
        Me.BClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BClear.BackColor = System.Drawing.SystemColors.Control
        Me.BClear.Location = New System.Drawing.Point(212, 346)
        Me.BClear.Name = "BClear"
        Me.BClear.Size = New System.Drawing.Size(94, 23)
        Me.BClear.TabIndex = 26
        Me.BClear.Text = "Vyčistit formulář"
        Me.BClear.UseVisualStyleBackColor = False
        '
        'CisFirmy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(559, 381)
        Me.Controls.Add(Me.BClear)
        Me.Controls.Add(Me.BKonec)
        Me.Controls.Add(Me.GVData)
        Me.Controls.Add(Me.BUloz)
        Me.Controls.Add(Me.BSmaz)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CisFirmy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zadejte firmy"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.GVData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TBNazFirmy As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TBCisFirmy As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents BSmaz As Button
    Friend WithEvents BUloz As Button
    Friend WithEvents GVData As DataGridView
    Friend WithEvents BKonec As Button
    Friend WithEvents BClear As Button
    Friend WithEvents TBDatabaze As TextBox
    Friend WithEvents Label3 As Label
End Class
