' Shows a progress form that runs the material-loading steps once, when it is first activated, and
' then closes itself with OK or Abort as its dialog result. Load puts "Init" in Tag and sets Abort
' as the default result. Activated sees "Init", switches Tag to "Conv", runs GetMaterials, then
' clears Tag and closes. FormClosing cancels any close while Tag is not empty, so the form cannot
' be dismissed partway through the run. Two lookups sit beside this: concrete unit weight by
' strength band, and steel grade name by a one-character code.
Namespace UpdateMSExcel
Public Class GetMaterialsForm
    Private Sub ConvForm_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        '最初だけ実行
        If Me.Tag = "Init" Then

            ' Activated fires again every time the form regains focus, so changing Tag away from
            ' "Init" here makes this block run only once; BringToFront and Refresh paint the form
            ' before the blocking work starts.
            Me.BringToFront()
            Me.Refresh()
            Me.Tag = "Conv"

            '初期化
            Guage.Minimum = 0
            Guage.Value = 0
            Guage.Maximum = 0
            GuageLbl.Text = ""

            '以下、メイン処理 ．．．
            Dim result As DialogResult = Windows.Forms.DialogResult.OK
            If GetMaterials() = False Then
                result = Windows.Forms.DialogResult.Abort
            End If
            GuageLbl.Text = ""
            ' Tag must be empty before the result is set and the form closed, because FormClosing
            ' cancels any close while Tag holds a value.
            Me.Tag = ""
            Me.DialogResult = result
            Me.Close()
        End If
    End Sub

    Private Sub ConvForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.Tag <> "" Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub ConvForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' "Init" is the marker Activated waits for. While Tag is set, FormClosing also cancels
        ' closes, and the Abort result set below stands unless the run reaches its end.
        Me.Tag = "Init"
        Me.Text = Commons.ProductName
        GuageLbl.Text = ""
        '
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = 0
        Guage.Style = ProgressBarStyle.Blocks
        '
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub
    Private Function GetMaterials() As Boolean
        GetMaterials = False

        '
        Dim i As Integer

        Dim OldTime As DateTime
        OldTime = Now
        GuageLbl.Text = "マテリアル チェック中①..."
        GuageLbl.Refresh()

        '1秒 WAIT
        OldTime = Now
        ' Busy-waits for about one second, pumping messages with DoEvents so the label text just
        ' set gets painted and the form stays responsive; the loop ends once Now passes OldTime
        ' plus one second.
        Do
            Application.DoEvents()
        Loop Until Now > DateAdd(DateInterval.Second, 1, OldTime)


        Guage.Minimum = 0
        Guage.Value = 0
        ' Uses the upper bound of BasicGrid.Zpos as the range; Value is forced to Maximum after
        ' the reads, so the bar jumps straight to full with no intermediate steps.
        Guage.Maximum = UBound(BasicGrid.Zpos)
        Guage.Style = ProgressBarStyle.Blocks

        '新配列に展開
        i = 0

        '実行
        ReadMateFile_Conc()     'DUMMY ... マテリアルネームを拾うために必須 !!
        ReadMateFile_Steel()    '        〃
        ReadMateFile_Bar()      '        〃

        '最後の処理
        Guage.Value = Guage.Maximum
        Guage.Style = ProgressBarStyle.Blocks


        GetMaterials = True

    End Function
    ''' <summary>
    ''' コンクリート単位体積重量取得
    ''' </summary>
    ''' <param name="FC"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUnitWeight(ByVal FC As Single) As Single

        ' Picks the weight by FC band, where 36 and 48 belong to the lower band. For example, FC
        ' 30 gives 24, FC 40 gives 24.5 and FC 60 gives 25.0. A NaN FC matches no branch and
        ' leaves 0.
        GetUnitWeight = 0

        If FC <= 36 Then
            GetUnitWeight = 24
        ElseIf 36 < FC And FC <= 48 Then
            GetUnitWeight = 24.5
        ElseIf 48 < FC Then
            GetUnitWeight = 25.0
        End If

    End Function
    ''' <summary>
    ''' SsysSteelノード番号から鋼種名を得る
    ''' </summary>
    ''' <param name="MM"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSteelName(ByVal MM As String) As String
        ' Any code not listed, including an empty string, falls through to Case Else and returns
        ' "SS400", the same as code "1".
        GetSteelName = ""

        Select Case MM
            Case "1"
                GetSteelName = "SS400"
            Case "2"
                GetSteelName = "SM400"
            Case "3"
                GetSteelName = "SM490"
            Case "4"
                GetSteelName = "SM520"
            Case "5"
                GetSteelName = "STK400"
            Case "6"
                GetSteelName = "STK490"
            Case "7"
                GetSteelName = "STKR400"
            Case "8"
                GetSteelName = "STKR490"
            Case "A"
                GetSteelName = "SN400"
            Case "B"
                GetSteelName = "SN490"
            Case "C"
                GetSteelName = "SS490"
            Case "D"
                GetSteelName = "SS540"
            Case "E"
                GetSteelName = "BCR295"
            Case "F"
                GetSteelName = "BCP235"
            Case "G"
                GetSteelName = "BCP295"
            Case "H"
                GetSteelName = "BCP325"
            Case "X"
                GetSteelName = "SPS1"
            Case "Y"
                GetSteelName = "SPS2"
            Case "Z"
                GetSteelName = "SPS3"
            Case Else
                GetSteelName = "SS400"
        End Select

    End Function
End Class
End Namespace
