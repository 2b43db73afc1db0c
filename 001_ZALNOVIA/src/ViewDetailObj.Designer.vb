<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewDetailObj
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewDetailObj))
        Me.LVObj = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TBHledej = New System.Windows.Forms.TextBox()
        Me.LObj = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LVObj
        '
        Me.LVObj.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVObj.HideSelection = False
        Me.LVObj.Location = New System.Drawing.Point(12, 29)
        Me.LVObj.Name = "LVObj"
        Me.LVObj.Size = New System.Drawing.Size(667, 347)
        Me.LVObj.TabIndex = 0
        Me.LVObj.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Hledej"
        '
        'TBHledej
        '
        Me.TBHledej.Location = New System.Drawing.Point(62, 3)
        Me.TBHledej.Name = "TBHledej"
        Me.TBHledej.Size = New System.Drawing.Size(100, 20)
        Me.TBHledej.TabIndex = 2
        '
        'LObj
        '
        Me.LObj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LObj.AutoSize = True
        Me.LObj.Location = New System.Drawing.Point(87, 382)
        Me.LObj.Margin = New System.Windows.Forms.Padding(0)
        Me.LObj.Name = "LObj"
        Me.LObj.Size = New System.Drawing.Size(29, 13)
        Me.LObj.TabIndex = 3
        Me.LObj.Text = "LObj"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 382)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Počet položek:"
        '
        'BOk
        '
        Me.BOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BOk.Image = My.Resources.Resources.Ok_20px01
        Me.BOk.Location = New System.Drawing.Point(604, 382)
        Me.BOk.Name = "BOk"
        Me.BOk.Size = New System.Drawing.Size(75, 23)
        Me.BOk.TabIndex = 5
        Me.BOk.Text = "Ok"
        Me.BOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BOk.UseVisualStyleBackColor = True
        '
        'ViewDetailObj
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(691, 409)
        Me.Controls.Add(Me.BOk)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LObj)
        Me.Controls.Add(Me.TBHledej)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LVObj)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ViewDetailObj"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detail objednávky"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LVObj As ListView
    Friend WithEvents Label1 As Label
    Friend WithEvents TBHledej As TextBox
    Friend WithEvents LObj As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents BOk As Button
End Class
