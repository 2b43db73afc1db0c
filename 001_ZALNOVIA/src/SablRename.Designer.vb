<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SablRename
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SablRename))
        Me.TBNewName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BStorno = New System.Windows.Forms.Button()
        Me.BOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TBNewName
        '
        Me.TBNewName.Location = New System.Drawing.Point(15, 27)
        Me.TBNewName.Name = "TBNewName"
        Me.TBNewName.Size = New System.Drawing.Size(157, 20)
        Me.TBNewName.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Zadejte nový název šablony"
        '
        'BStorno
        '
        Me.BStorno.Image = My.Resources.Resources.konec02
        Me.BStorno.Location = New System.Drawing.Point(259, 25)
        Me.BStorno.Name = "BStorno"
        Me.BStorno.Size = New System.Drawing.Size(75, 23)
        Me.BStorno.TabIndex = 1
        Me.BStorno.Text = "Storno"
        Me.BStorno.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BStorno.UseVisualStyleBackColor = True
        '
        'BOk
        '
        Me.BOk.Image = My.Resources.Resources.Ok_20px01
        Me.BOk.Location = New System.Drawing.Point(178, 25)
        Me.BOk.Name = "BOk"
        Me.BOk.Size = New System.Drawing.Size(75, 23)
        Me.BOk.TabIndex = 0
        Me.BOk.Text = "Ok"
        Me.BOk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BOk.UseVisualStyleBackColor = True
        '
        'SablRename
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(339, 66)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TBNewName)
        Me.Controls.Add(Me.BStorno)
        Me.Controls.Add(Me.BOk)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SablRename"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zadejte nový název šablony"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BOk As Button
    Friend WithEvents BStorno As Button
    Friend WithEvents TBNewName As TextBox
    Friend WithEvents Label1 As Label
End Class
