' Shows a small progress dialog that runs a member-building step the first time it becomes active,
' then closes itself with OK on success or Abort on failure. Load sets Tag to "Init" and presets
' Abort. Activated runs the work only while Tag is "Init", switching it to "Conv" first.
' FormClosing refuses to close until Tag is cleared after the work. MakeBuzai loads cover and
' clearance settings for system type 3, refreshes ConvFugoFlag from the log reader, and then calls
' MakeBuzaiStructure, turning any exception into a message box and a False result.
Imports C1.C1Excel

Namespace UpdateMSExcel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The constructor only builds the controls; the Load and Activated handlers drive everything
    ''' else.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MakeBuzaiForm))
        Me.GuageLbl = New System.Windows.Forms.Label()
        Me.Guage = New System.Windows.Forms.ProgressBar()
        Me.GuageLbl2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'GuageLbl
        '
        Me.GuageLbl.AutoSize = True
        Me.GuageLbl.Location = New System.Drawing.Point(8, 9)
        Me.GuageLbl.Name = "GuageLbl"
        Me.GuageLbl.Size = New System.Drawing.Size(51, 12)
        Me.GuageLbl.TabIndex = 0
        Me.GuageLbl.Text = "変換中 ..."
        '
        'Guage
        '
        Me.Guage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Guage.Location = New System.Drawing.Point(8, 25)
        Me.Guage.Name = "Guage"
        Me.Guage.Size = New System.Drawing.Size(350, 25)
        Me.Guage.TabIndex = 1
        '
        'GuageLbl2
        '
        Me.GuageLbl2.AutoSize = True
        Me.GuageLbl2.Location = New System.Drawing.Point(8, 57)
        Me.GuageLbl2.Name = "GuageLbl2"
        Me.GuageLbl2.Size = New System.Drawing.Size(45, 12)
        Me.GuageLbl2.TabIndex = 2
        Me.GuageLbl2.Text = "***中 ..."
        '
        'MakeBuzaiForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 69)
        Me.ControlBox = False
        Me.Controls.Add(Me.GuageLbl2)
        Me.Controls.Add(Me.Guage)
        Me.Controls.Add(Me.GuageLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MakeBuzaiForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "エクセルファイルの更新(SS3)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GuageLbl2 As System.Windows.Forms.Label

    '確定時の設定値
    Private InchGosa As Double = ConvertTool.mm2inch(0.1) : Private mmGosa As Double = ConvertTool.inch2mm(0.000001)

    Private SigutiToriZ As Integer
    Private SigutiToriX As Integer
    Private SigutiToriY As Integer
    Private UpH As Integer
    Private UpHPos As Integer
    Private HoopKaburi As Integer   'フープ被り（従来40mm)
    Private HoopKaburi2 As Integer   '2013/10/24 11:32背筋は被りを50mmとする(常に50mm)【SS1520】
    ''' <summary>
    ''' The Hari* fields hold beam-end clearances and the FG* fields foundation-beam clearances,
    ''' filled from stored settings in MakeBuzai with defaults such as 40 for top X and 80 for
    ''' bottom X.
    ''' </summary>
    Private HariTopAkiX As Integer  '梁    【梁上端】端部X方向【梁下端】端部X方向 10/08 14:39【SS1441】
    Private HariBtmAkiX As Integer  '梁    【梁上端】端部X方向【梁下端】端部X方向 10/08 14:39【SS1441】
    Private HariLftAkiX As Integer  '梁    【梁上端】端部X方向【梁下端】端部X方向 10/08 14:39【SS1441】
    Private HariRgtAkiX As Integer  '梁    【梁上端】端部X方向【梁下端】端部X方向 10/08 14:39【SS1441】
    Private HariTopAkiY As Integer '梁    【梁上端】端部Y方向【梁下端】端部Y方向 10/08 14:39【SS1441】
    Private HariBtmAkiY As Integer '梁    【梁上端】端部Y方向【梁下端】端部Y方向 10/08 14:39【SS1441】
    Private HariLftAkiY As Integer '梁    【梁上端】端部Y方向【梁下端】端部Y方向 10/08 14:39【SS1441】
    Private HariRgtAkiY As Integer '梁    【梁上端】端部Y方向【梁下端】端部Y方向 10/08 14:39【SS1441】
    Private KisoKaburi As Integer   '2014/04/07 10:42:13
    Private KuiKaburi As Integer
    Private FGTopAkiX As Integer   '2014/07/08 11:12【梁上端】端部X方向【梁下端】端部X方向 
    Private FGBtmAkiX As Integer   '2014/07/08 11:12【梁上端】端部X方向【梁下端】端部X方向 
    Private FGLftAkiX As Integer   '2014/07/08 11:12【梁上端】端部X方向【梁下端】端部X方向 
    Private FGRgtAkiX As Integer   '2014/07/08 11:12【梁上端】端部X方向【梁下端】端部X方向 
    Private FGTopAkiY As Integer   '2014/07/08 11:12【梁上端】端部Y方向【梁下端】端部Y方向 
    Private FGBtmAkiY As Integer   '2014/07/08 11:12【梁上端】端部Y方向【梁下端】端部Y方向 
    Private FGLftAkiY As Integer   '2014/07/08 11:12【梁上端】端部Y方向【梁下端】端部Y方向 
    Private FGRgtAkiY As Integer   '2014/07/08 11:12【梁上端】端部Y方向【梁下端】端部Y方向 
    Private KosioreSyori As Integer  'V4.5.0.12 20170130
    Private NanameHari_YN As Integer
    Private NanameHari_XY As Integer
    Private NanameHari_Dir As Integer
    Private NanameHari_Dist As Integer
    Private TugiteFlag As Boolean

    Dim SHashiraHaitiArray() As HashiraHaiti
    Dim RCHashiraHaitiArray() As HashiraHaiti

    Private Sub ConvForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Activated fires again whenever the form regains focus, for example after the error
        ' message box closes, so the "Init" check makes the conversion run only once.
        If Me.Tag.ToString = "Init" Then
            Me.BringToFront()
            Me.Refresh()

            ' Tag changes before the long work starts, so any re-activation during MakeBuzai skips
            ' this block.
            Me.Tag = "Conv"

            Me.Text = Commons.ProductName

            'ガイジ初期化
            Guage.Minimum = 0
            Guage.Value = 0
            ' Minimum, Value and Maximum all at 0 show an empty bar until a real range is set.
            Guage.Maximum = 0
            GuageLbl.Text = ""
            GuageLbl2.Text = ""

            ' On a modal form, setting DialogResult requests a close, which FormClosing refuses
            ' while Tag is set, so the result is set only once Tag is cleared below.
            Dim result As DialogResult = Windows.Forms.DialogResult.OK

            ' Any False from MakeBuzai, whether from an exception or from MakeBuzaiStructure
            ' itself, turns the result into Abort.
            If MakeBuzai() = False Then
                result = Windows.Forms.DialogResult.Abort
            End If

            GuageLbl2.Text = ""
            GuageLbl.Text = ""
            ' Tag must be cleared before the result and Close, or FormClosing cancels the close.
            Me.Tag = ""
            Me.DialogResult = result
            Me.Close()
        End If
    End Sub

    Private Sub ConvForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Every close is cancelled, including a user's, while Tag still holds "Init" or "Conv", so
        ' the form closes only after the work in Activated has finished.
        If Me.Tag IsNot "" Then
            e.Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' Load runs before the first Activated, so setting Tag here arms the one-time conversion.
    ''' </summary>
    Private Sub ConvForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '初期表示時の設定値
        Me.Tag = "Init"
        GuageLbl.Text = ""
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = 0
        Guage.Style = ProgressBarStyle.Blocks
        GuageLbl2.Text = ""
        ' GuageLbl2 starts hidden and empty; only GuageLbl and the bar are visible at first.
        GuageLbl2.Visible = False
        'ガイジ初期表示
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub


    ''' <summary>
    ''' Returns True only when MakeBuzaiStructure returns True without throwing; it starts as False,
    ''' so an exception leaves it False.
    ''' </summary>
    Private Function MakeBuzai() As Boolean
        MakeBuzai = False

        ' Only system type 3 reads these settings; for other types the fields keep whatever values
        ' they already hold.
        If SystemType = 3 Then 'SS3

            '被り設定 2013/08/27 18:24 SS3 被りを可変に対応 【SS1435】
            HoopKaburi = GetSetting(apn, "SIRCAD Setting", "HoopKaburi", "40") 'フープ被り（従来40mm)
            '2013/10/24 11:32背筋は被りを50mmとする(常に50mm)【SS1520】
            HoopKaburi2 = 50 'フープ被り（従来50mm) '本当は通常被り

            '梁   【梁上端】端部X方向【梁下端】端部X方向 10/08 14:39【SS1441】
            HariTopAkiX = GetSetting(apn, "SIRCAD Setting", "HariTopAkiX", "40")
            ' GetSetting returns the stored string or the quoted default, and assigning it
            ' converts it to Integer, so a missing HariBtmAkiX gives "80" and then 80.
            HariBtmAkiX = GetSetting(apn, "SIRCAD Setting", "HariBtmAkiX", "80")
            HariLftAkiX = GetSetting(apn, "SIRCAD Setting", "HariLftAkiX", "40")
            HariRgtAkiX = GetSetting(apn, "SIRCAD Setting", "HariRgtAkiX", "40")

            '梁   【梁上端】端部Y方向【梁下端】端部Y方向 10/08 14:39【SS1441】
            HariTopAkiY = GetSetting(apn, "SIRCAD Setting", "HariTopAkiY", "80")
            HariBtmAkiY = GetSetting(apn, "SIRCAD Setting", "HariBtmAkiY", "40")
            HariLftAkiY = GetSetting(apn, "SIRCAD Setting", "HariLftAkiY", "40")
            HariRgtAkiY = GetSetting(apn, "SIRCAD Setting", "HariRgtAkiY", "40")
            '2014/07/08 11:12
            '基礎梁   【梁上端】端部X方向【梁下端】端部X方向
            FGTopAkiX = GetSetting(apn, "SIRCAD Setting", "FGTopAkiX", "50")
            ' The foundation-beam defaults differ from the beam ones, for example 110 here against
            ' 80 for HariBtmAkiX.
            FGBtmAkiX = GetSetting(apn, "SIRCAD Setting", "FGBtmAkiX", "110")
            FGLftAkiX = GetSetting(apn, "SIRCAD Setting", "FGLftAkiX", "50")
            FGRgtAkiX = GetSetting(apn, "SIRCAD Setting", "FGRgtAkiX", "50")

            '基礎梁   【梁上端】端部Y方向【梁下端】端部Y方向
            FGTopAkiY = GetSetting(apn, "SIRCAD Setting", "FGTopAkiY", "90")
            FGBtmAkiY = GetSetting(apn, "SIRCAD Setting", "FGBtmAkiY", "70")
            FGLftAkiY = GetSetting(apn, "SIRCAD Setting", "FGLftAkiY", "50")
            FGRgtAkiY = GetSetting(apn, "SIRCAD Setting", "FGRgtAkiY", "50")

        End If

        '2014/06/30 LOGファイルのフォーマットが一定しない事に対応する為、
        '            関数訂正と対の関数を新規に設けて抜根したとの判定を行う。
        '2015/09/13 ConvFugoFlag初期化処理追加
        ConvFugoFlag = False
        ' ConvFugoFlag is reset just above, so if ReadLogFile returns False the flag stays False
        ' instead of keeping an earlier run's value.
        If SIRCADReadlogFile.ReadLogFile Then   '結果判定追加
            ConvFugoFlag = True
        End If

        Try
            ' Any exception from building the structure is caught here, so Activated still clears
            ' Tag and closes the form.
            MakeBuzai = MakeBuzaiStructure()
        Catch ex As Exception
            Dim errMsg As String = ex.Message
            ' Only a fixed message is shown; MakeBuzai stays False, so Activated closes with
            ' Abort.
            MessageBox.Show("部材の変換に失敗しました", "エラー")
        End Try

        Return MakeBuzai

    End Function


End Class
End Namespace
