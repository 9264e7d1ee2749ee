Namespace App.Resources
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportForm))
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.ProgressGauge = New System.Windows.Forms.ProgressBar()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'DetailLabel
        '
        Me.DetailLabel.AutoSize = True
        Me.DetailLabel.Location = New System.Drawing.Point(12, 57)
        Me.DetailLabel.Name = "GuageLbl2"
        Me.DetailLabel.Size = New System.Drawing.Size(45, 12)
        Me.DetailLabel.TabIndex = 5
        Me.DetailLabel.Text = StringTable.DecodeAt1498Len16()
        '
        'ProgressGauge
        '
        Me.ProgressGauge.Location = New System.Drawing.Point(12, 25)
        Me.ProgressGauge.Name = "Guage"
        Me.ProgressGauge.Size = New System.Drawing.Size(350, 25)
        Me.ProgressGauge.TabIndex = 4
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(12, 9)
        Me.StatusLabel.Name = "GuageLbl"
        Me.StatusLabel.Size = New System.Drawing.Size(51, 12)
        Me.StatusLabel.TabIndex = 3
        Me.StatusLabel.Text = StringTable.DecodeAt16084Len14()
        '
        'ImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 74)
        Me.Controls.Add(Me.DetailLabel)
        Me.Controls.Add(Me.ProgressGauge)
        Me.Controls.Add(Me.StatusLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = StringTable.ReadSegment15624()
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto Re-ordering"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents ProgressGauge As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
End Class
End Namespace
