Namespace UpdateMSExcel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConvertExcelForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするのに使用します。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConvertExcelForm))
        Me.GuageLbl2 = New System.Windows.Forms.Label()
        Me.Guage = New System.Windows.Forms.ProgressBar()
        Me.GuageLbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'GuageLbl2
        '
        Me.GuageLbl2.AutoSize = True
        Me.GuageLbl2.Location = New System.Drawing.Point(12, 57)
        Me.GuageLbl2.Name = "GuageLbl2"
        Me.GuageLbl2.Size = New System.Drawing.Size(45, 12)
        Me.GuageLbl2.TabIndex = 5
        Me.GuageLbl2.Text = "***中 ..."
        '
        'Guage
        '
        Me.Guage.Location = New System.Drawing.Point(12, 25)
        Me.Guage.Name = "Guage"
        Me.Guage.Size = New System.Drawing.Size(350, 25)
        Me.Guage.TabIndex = 4
        '
        'GuageLbl
        '
        Me.GuageLbl.AutoSize = True
        Me.GuageLbl.Location = New System.Drawing.Point(12, 9)
        Me.GuageLbl.Name = "GuageLbl"
        Me.GuageLbl.Size = New System.Drawing.Size(51, 12)
        Me.GuageLbl.TabIndex = 3
        Me.GuageLbl.Text = "変換中 ..."
        '
        'ConvertExcelForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 74)
        Me.Controls.Add(Me.GuageLbl2)
        Me.Controls.Add(Me.Guage)
        Me.Controls.Add(Me.GuageLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ConvertExcelForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "エクセルファイルの更新(SS3)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GuageLbl2 As System.Windows.Forms.Label
    Friend WithEvents Guage As System.Windows.Forms.ProgressBar
    Friend WithEvents GuageLbl As System.Windows.Forms.Label
End Class
End Namespace
