<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Progress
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Progress))
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.LProgress = New System.Windows.Forms.Label()
        Me.LProc = New System.Windows.Forms.Label()
        Me.LTime = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PB
        '
        Me.PB.Location = New System.Drawing.Point(12, 25)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(254, 14)
        Me.PB.TabIndex = 0
        '
        'LProgress
        '
        Me.LProgress.AutoSize = True
        Me.LProgress.Location = New System.Drawing.Point(12, 9)
        Me.LProgress.Name = "LProgress"
        Me.LProgress.Size = New System.Drawing.Size(80, 13)
        Me.LProgress.TabIndex = 1
        Me.LProgress.Text = "Probíhá proces"
        '
        'LProc
        '
        Me.LProc.AutoSize = True
        Me.LProc.Location = New System.Drawing.Point(240, 9)
        Me.LProc.Name = "LProc"
        Me.LProc.Size = New System.Drawing.Size(35, 13)
        Me.LProc.TabIndex = 2
        Me.LProc.Text = "LProc"
        Me.LProc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LTime
        '
        Me.LTime.AutoSize = True
        Me.LTime.Location = New System.Drawing.Point(12, 42)
        Me.LTime.Name = "LTime"
        Me.LTime.Size = New System.Drawing.Size(36, 13)
        Me.LTime.TabIndex = 5
        Me.LTime.Text = "LTime"
        '
        'Progress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(278, 61)
        Me.ControlBox = False
        Me.Controls.Add(Me.LTime)
        Me.Controls.Add(Me.LProc)
        Me.Controls.Add(Me.LProgress)
        Me.Controls.Add(Me.PB)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Progress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Probíhá proces"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LProgress As Label
    Public WithEvents PB As ProgressBar
    Public WithEvents LTime As Label
    Public WithEvents LProc As Label

End Class
