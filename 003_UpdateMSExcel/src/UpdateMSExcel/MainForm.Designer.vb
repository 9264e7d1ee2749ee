Namespace UpdateMSExcel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btCSV = New System.Windows.Forms.Button()
        Me.tbCSV = New System.Windows.Forms.TextBox()
        Me.lbCSV = New System.Windows.Forms.Label()
        Me.lbExcel = New System.Windows.Forms.Label()
        Me.tbExcel = New System.Windows.Forms.TextBox()
        Me.btExcel = New System.Windows.Forms.Button()
        Me.C1XLBook1 = New C1.C1Excel.C1XLBook()
        Me.SuspendLayout()
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.Location = New System.Drawing.Point(365, 73)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(90, 23)
        Me.btOK.TabIndex = 4
        Me.btOK.Text = "更新(&U)"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.Location = New System.Drawing.Point(461, 73)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(84, 23)
        Me.btCancel.TabIndex = 5
        Me.btCancel.Text = "キャンセル(&C)"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btCSV
        '
        Me.btCSV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCSV.Location = New System.Drawing.Point(470, 12)
        Me.btCSV.Name = "btCSV"
        Me.btCSV.Size = New System.Drawing.Size(75, 23)
        Me.btCSV.TabIndex = 1
        Me.btCSV.Text = "参照"
        Me.btCSV.UseVisualStyleBackColor = True
        '
        'tbCSV
        '
        Me.tbCSV.Location = New System.Drawing.Point(85, 14)
        Me.tbCSV.Name = "tbCSV"
        Me.tbCSV.ReadOnly = True
        Me.tbCSV.Size = New System.Drawing.Size(379, 19)
        Me.tbCSV.TabIndex = 0
        '
        'lbCSV
        '
        Me.lbCSV.AutoSize = True
        Me.lbCSV.Location = New System.Drawing.Point(12, 17)
        Me.lbCSV.Name = "lbCSV"
        Me.lbCSV.Size = New System.Drawing.Size(62, 12)
        Me.lbCSV.TabIndex = 4
        Me.lbCSV.Text = "CSVファイル"
        '
        'lbExcel
        '
        Me.lbExcel.AutoSize = True
        Me.lbExcel.Location = New System.Drawing.Point(12, 42)
        Me.lbExcel.Name = "lbExcel"
        Me.lbExcel.Size = New System.Drawing.Size(67, 12)
        Me.lbExcel.TabIndex = 7
        Me.lbExcel.Text = "Excelファイル"
        '
        'tbExcel
        '
        Me.tbExcel.Location = New System.Drawing.Point(85, 39)
        Me.tbExcel.Name = "tbExcel"
        Me.tbExcel.ReadOnly = True
        Me.tbExcel.Size = New System.Drawing.Size(379, 19)
        Me.tbExcel.TabIndex = 2
        '
        'btExcel
        '
        Me.btExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btExcel.Location = New System.Drawing.Point(470, 37)
        Me.btExcel.Name = "btExcel"
        Me.btExcel.Size = New System.Drawing.Size(75, 23)
        Me.btExcel.TabIndex = 3
        Me.btExcel.Text = "参照"
        Me.btExcel.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(557, 108)
        Me.Controls.Add(Me.lbExcel)
        Me.Controls.Add(Me.tbExcel)
        Me.Controls.Add(Me.btExcel)
        Me.Controls.Add(Me.lbCSV)
        Me.Controls.Add(Me.tbCSV)
        Me.Controls.Add(Me.btCSV)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "エクセルファイルの更新(SS3)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btCSV As System.Windows.Forms.Button
    Friend WithEvents tbCSV As System.Windows.Forms.TextBox
    Friend WithEvents lbCSV As System.Windows.Forms.Label
    Friend WithEvents lbExcel As System.Windows.Forms.Label
    Friend WithEvents tbExcel As System.Windows.Forms.TextBox
    Friend WithEvents btExcel As System.Windows.Forms.Button
    Friend WithEvents C1XLBook1 As C1.C1Excel.C1XLBook

End Class
End Namespace
