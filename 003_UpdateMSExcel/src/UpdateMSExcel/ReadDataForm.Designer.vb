Namespace UpdateMSExcel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReadDataForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReadDataForm))
        Me.Guage = New System.Windows.Forms.ProgressBar()
        Me.GuageLbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Guage
        '
        Me.Guage.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Guage.Location = New System.Drawing.Point(8, 25)
        Me.Guage.Name = "Guage"
        Me.Guage.Size = New System.Drawing.Size(350, 25)
        Me.Guage.TabIndex = 8
        '
        'GuageLbl
        '
        Me.GuageLbl.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GuageLbl.AutoSize = True
        Me.GuageLbl.Location = New System.Drawing.Point(8, 9)
        Me.GuageLbl.Name = "GuageLbl"
        Me.GuageLbl.Size = New System.Drawing.Size(51, 12)
        Me.GuageLbl.TabIndex = 7
        Me.GuageLbl.Text = "変換中 ..."
        '
        'ReadDataForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 54)
        Me.ControlBox = False
        Me.Controls.Add(Me.Guage)
        Me.Controls.Add(Me.GuageLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReadDataForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "エクセルファイルの更新(SS3)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Guage As System.Windows.Forms.ProgressBar
    Friend WithEvents GuageLbl As System.Windows.Forms.Label
End Class
End Namespace
