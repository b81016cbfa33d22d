Namespace CSFFmpegExample
Partial Class frmMediaProperties
    Inherits System.Windows.Forms.Form

    Private WithEvents propertyGrid1 As System.Windows.Forms.PropertyGrid
    Private Sub InitializeComponent()
        Me.propertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.SuspendLayout()
        '
        'propertyGrid1
        '
        Me.propertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.propertyGrid1.Name = "propertyGrid1"
        Me.propertyGrid1.Size = New System.Drawing.Size(703, 410)
        Me.propertyGrid1.TabIndex = 87
        '
        'frmMediaProperties
        '
        Me.ClientSize = New System.Drawing.Size(703, 410)
        Me.Controls.Add(Me.propertyGrid1)
        Me.Name = "frmMediaProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMediaProperties"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
