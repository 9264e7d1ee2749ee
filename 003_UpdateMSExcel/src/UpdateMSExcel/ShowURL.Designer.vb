Namespace UpdateMSExcel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowURL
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowURL))
        Me.lb1 = New System.Windows.Forms.Label()
        Me.lb2 = New System.Windows.Forms.Label()
        Me.lb3 = New System.Windows.Forms.Label()
        Me.btOpen = New System.Windows.Forms.Button()
        Me.btEnd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb1
        '
        Me.lb1.AutoSize = True
        Me.lb1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb1.Location = New System.Drawing.Point(16, 16)
        Me.lb1.Name = "lb1"
        Me.lb1.Size = New System.Drawing.Size(441, 13)
        Me.lb1.TabIndex = 0
        Me.lb1.Text = "『ユーザーライセンス管理ツール』がインストールされていません。"
        '
        'lb2
        '
        Me.lb2.AutoSize = True
        Me.lb2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb2.Location = New System.Drawing.Point(16, 48)
        Me.lb2.Name = "lb2"
        Me.lb2.Size = New System.Drawing.Size(511, 26)
        Me.lb2.TabIndex = 1
        Me.lb2.Text = "開発元ホームページから『ユーザーライセンス管理ツール』をダウンロードし、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "インストールをお願いします。"
        '
        'lb3
        '
        Me.lb3.AutoSize = True
        Me.lb3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb3.Location = New System.Drawing.Point(16, 104)
        Me.lb3.Name = "lb3"
        Me.lb3.Size = New System.Drawing.Size(392, 13)
        Me.lb3.TabIndex = 2
        Me.lb3.Text = "開発元：㈱テスト企画   http://www.vendor.example"
        '
        'btOpen
        '
        Me.btOpen.Location = New System.Drawing.Point(120, 152)
        Me.btOpen.Name = "btOpen"
        Me.btOpen.Size = New System.Drawing.Size(209, 33)
        Me.btOpen.TabIndex = 3
        Me.btOpen.Text = "ダウンロードページを開く"
        Me.btOpen.UseVisualStyleBackColor = True
        '
        'btEnd
        '
        Me.btEnd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btEnd.Location = New System.Drawing.Point(336, 152)
        Me.btEnd.Name = "btEnd"
        Me.btEnd.Size = New System.Drawing.Size(81, 33)
        Me.btEnd.TabIndex = 4
        Me.btEnd.Text = "終了"
        Me.btEnd.UseVisualStyleBackColor = True
        '
        'ShowURL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btEnd
        Me.ClientSize = New System.Drawing.Size(565, 202)
        Me.Controls.Add(Me.btEnd)
        Me.Controls.Add(Me.btOpen)
        Me.Controls.Add(Me.lb3)
        Me.Controls.Add(Me.lb2)
        Me.Controls.Add(Me.lb1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ShowURL"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ShowURL"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb1 As System.Windows.Forms.Label
    Friend WithEvents lb2 As System.Windows.Forms.Label
    Friend WithEvents lb3 As System.Windows.Forms.Label
    Friend WithEvents btOpen As System.Windows.Forms.Button
    Friend WithEvents btEnd As System.Windows.Forms.Button
End Class
End Namespace
