' Runs the job-data import as a modal progress window. Load marks the form with Tag "Init", and
' the first Activated calls ReadSircadData and closes with OK or Abort. ReadSircadData runs the
' span, definition, placement and polygon readers and, when rebar conversion is on, the detail
' reader, updating a label and gauge between them. The polygon and detail steps first run the
' external program at MainForm.VBLnkpath and wait for it before reading its output. Tag doubles as
' a lock: FormClosing cancels any close while it is non-empty.
Namespace UpdateMSExcel
Public Class ReadDataForm

    Private Sub ConvForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Starts from the current result, Abort as set in Load, so an activation that does not see
        ' "Init" closes with that value.
        Dim result As DialogResult = Me.DialogResult
        If Me.Tag.ToString = "Init" Then
            Me.BringToFront()
            Me.Refresh()
            ' Only the activation that finds "Init" runs the read; changing Tag first keeps a
            ' later activation from starting it again.
            Me.Tag = "Conv"
            Guage.Minimum = 0
            Guage.Value = 0
            Guage.Maximum = 0
            GuageLbl.Text = ""
            result = DialogResult.OK
            Dim bRtn As Boolean = ReadSircadData()
            If bRtn = False Then
                result = DialogResult.Abort
            End If
        End If
        GuageLbl.Text = ""
        ' Tag must be empty before the result is set and the form closed, otherwise FormClosing
        ' cancels the close (and Mono, which closes when DialogResult is set, drops the result).
        Me.Tag = ""
        Me.DialogResult = result
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blocks every close, including the user's, until the Activated handler has cleared Tag.
    ''' </summary>
    Private Sub ConvForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.Tag = "" Then
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub ConvForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Tag = "Init"
        GuageLbl.Text = ""
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = 0
        Guage.Style = ProgressBarStyle.Blocks
        ' Abort is the default outcome unless Activated replaces it.
        Me.DialogResult = DialogResult.Abort
    End Sub


    ''' <summary>
    ''' Steps run in a fixed order and the first failure skips the rest. Returns False after a
    ''' message, also when a step throws.
    ''' </summary>
    Private Function ReadSircadData() As Boolean

        Guage.Minimum = 0
        Guage.Value = 0
        ' The gauge range comes from the Zpos upper bound, but each step below only jumps Value to
        ' Maximum, so the bar shows completed steps rather than progress within one.
        Guage.Maximum = UBound(SIRCADdata.BasicGrid.Zpos)
        Guage.Style = ProgressBarStyle.Blocks

        Dim j As Integer = 0
        Dim blnRead As Boolean = False

        Try


            '建物形状データ取得
            GuageLbl.Text = "建物形状読込中..." : GuageLbl.Refresh()
            ' The span read comes first; any step returning False jumps to end_Read with blnRead
            ' still False.
            If SIRCADReadKEI.ReadSpan = False Then
                GoTo end_Read
            End If
            Guage.Value = Guage.Maximum : Guage.Style = ProgressBarStyle.Blocks

            '定義データ取得
            GuageLbl.Text = "定義データ読込中..." : GuageLbl.Refresh()
            If SIRCADReadSTAData() = False Then
                GoTo end_Read
            End If
            Guage.Value = Guage.Maximum : Guage.Style = ProgressBarStyle.Blocks
            '配置データ取得
            GuageLbl.Text = "配置データ読込中..." : GuageLbl.Refresh()
            If SIRCADReadHAIData() = False Then
                GoTo end_Read
            End If
            Guage.Value = Guage.Maximum : Guage.Style = ProgressBarStyle.Blocks
            '各種データ取得
            GuageLbl.Text = "データ読込中..." : GuageLbl.Refresh()
            If SIRCADReadPolyData() = False Then
                GoTo end_Read
            End If

            Guage.Value = Guage.Maximum : Guage.Style = ProgressBarStyle.Blocks

            ' Reset to a one-element array before the optional rebar step, so it holds no earlier
            ' rebar strings even when ConvRebar is False.
            SIRCADdata.MaterialArray_RebarStrs = New String(0) {}

            '鉄筋拾い用データの取得
            If SIRCADdata.ConvRebar = True Then
                GuageLbl.Text = "鉄筋作成データ読込中..." : GuageLbl.Refresh()
                If SIRCADReadDetail() = False Then
                    GoTo end_Read
                End If
            End If
            Guage.Value = Guage.Maximum : Guage.Style = ProgressBarStyle.Blocks
            blnRead = True
end_Read:
            ' Failures from SIRCADReadSTAData have already shown this same message once, so the
            ' user sees it twice.
            If blnRead = False Then
                MsgBox("データを読み込めませんでした！！！", vbOKOnly + vbExclamation, "")
            End If
        Catch ex As Exception
            Dim szWork As String = ""
            MsgBox("データを読み込めませんでした！！！" & vbCrLf & ex.Message, vbOKOnly + vbExclamation, "")
        End Try

        Return blnRead

    End Function

    ''' <summary>
    ''' Reads the definition tables in a fixed order through one AndAlso chain, so the first reader
    ''' returning 0 skips every later one. The integer first argument picks which table of a family
    ''' goes into each poi/sta pair of SIRCADdata. Five further readers then run with their results
    ''' ignored, and VBRA, BRAC and YUKA must all return non-zero for True. On False it shows its
    ''' own message; the cursor in use at entry is restored either way.
    ''' </summary>
    Private Shared Function SIRCADReadSTAData() As Boolean
        Dim BnlRtn As Boolean = False
        Dim SaveCursor As Cursor = Cursor.Current
        If (SIRCADReadSTA.Access3FFsta() <> 0) _
        AndAlso (SIRCADReadSTA.Access3KUIinp() <> 0) _
        AndAlso (SIRCADReadSTA.Access3RCsta(0, SIRCADdata.RCpoi, SIRCADdata.RCsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RCsta(2, SIRCADdata.FCCpoi, SIRCADdata.FCCsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RCsta(1, SIRCADdata.RPpoi, SIRCADdata.RPsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3SCsta(0, SIRCADdata.SCpoi, SIRCADdata.SCsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3SCsta(1, SIRCADdata.SPpoi, SIRCADdata.SPsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RGsta(0, SIRCADdata.GGGpoi, SIRCADdata.GGGsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RGsta(1, SIRCADdata.CGGpoi, SIRCADdata.CGGsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RGsta(2, SIRCADdata.FGGpoi, SIRCADdata.FGGsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RGsta(3, SIRCADdata.CFGpoi, SIRCADdata.CFGsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RGsta(4, SIRCADdata.BBBpoi, SIRCADdata.BBBsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RGsta(5, SIRCADdata.CBBpoi, SIRCADdata.CBBsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RGsta(6, SIRCADdata.FBBpoi, SIRCADdata.FBBsta) <> 0) _
        AndAlso (SIRCADReadSTA.Access3RGsta(7, SIRCADdata.CFBpoi, SIRCADdata.CFBsta) <> 0) _
          AndAlso (SIRCADReadSTA.Access3SGsta(0, SIRCADdata.SGGpoi, SIRCADdata.SGGsta) <> 0) _
               AndAlso (SIRCADReadSTA.Access3SGsta(1, SIRCADdata.SCGpoi, SIRCADdata.SCGsta) <> 0) _
               AndAlso (SIRCADReadSTA.Access3SGsta(2, SIRCADdata.SBBpoi, SIRCADdata.SBBsta) <> 0) _
               AndAlso (SIRCADReadSTA.Access3SGsta(3, SIRCADdata.SCBpoi, SIRCADdata.SCBsta) <> 0) _
             Then
            Call SIRCADReadSTA.Access3SLsta()
            Call SIRCADReadSTA.Access3VOIDsta() '開口STAの取得
            Call SIRCADReadSTA.Access3WWsta()
            Call SIRCADReadSTA.Access3BWsta()
            Call SIRCADReadSTA.Access3KKsta()
            If (SIRCADReadSTA.Access3VBRAsta(SIRCADdata.VBRApoi, SIRCADdata.VBRAsta) <> 0) _
                AndAlso (SIRCADReadSTA.Access3BRACsta(SIRCADdata.BRACpoi, SIRCADdata.BRACsta) <> 0) _
                AndAlso (SIRCADReadSTA.Access3YUKAsta(SIRCADdata.YUKApoi, SIRCADdata.YUKAsta) <> 0) _
                Then
                BnlRtn = True
            End If
        End If
        If BnlRtn = False Then
            MsgBox("データを読み込めませんでした！！！", vbOKOnly + vbExclamation, "")
        End If
        SIRCADReadSTAData = BnlRtn
        Cursor.Current = SaveCursor
    End Function
    ''' <summary>
    ''' 配置データ取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SIRCADReadHAIData() As Boolean
        ' Replaces MSParam with a freshly initialised instance before the readers fill it, then
        ' calls each placement reader in turn while ignoring their results, so this step returns
        ' True unless a reader throws.
        Dim BnlRtn As Boolean = False
        Dim SaveCursor As Cursor = Cursor.Current
        '=============================================================
        SIRCADdata.MSParam = New ScadHAIStructure.MSParamStructure
        SIRCADdata.MSParam.Init()

        Call SIRCADReadHAI.Access3FFhai()
        Call SIRCADReadHAI.Access3RChai()
        Call SIRCADReadHAI.Access3FCChai()
        Call SIRCADReadHAI.Access3SChai()
        Call SIRCADReadHAI.Access3PPhai()
        Call SIRCADReadHAI.Access3RGhai()
        Call SIRCADReadHAI.Access3GGThai()
        Call SIRCADReadHAI.Access3SGhai()
        Call SIRCADReadHAI.Access3KOBAThai()
        Call SIRCADReadHAI.Access3SLABThai()
        Call SIRCADReadHAI.Access3WWhai()
        Call SIRCADReadHAI.Access3XWThai()
        Call SIRCADReadHAI.Access3KABEhai()
        Call SIRCADReadHAI.Access3WWThai()
        Call SIRCADReadHAI.Access3VBRAhai()
        Call SIRCADReadHAI.Access3VVThai()
        Call SIRCADReadHAI.Access3HBRAhai()
        Call SIRCADReadHAI.Access3YUKAhai()

        BnlRtn = True
        SIRCADReadHAIData = BnlRtn
        Cursor.Current = SaveCursor
    End Function
    ''' <summary>
    ''' 各種データの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SIRCADReadPolyData() As Boolean
        Dim RetFlg As Boolean = False
        Dim BnlRtn As Boolean = False
        '以下各種データ取得
        Dim MoveSide As String = "0"
        Dim BlockArr As String = "0"
        Dim BlockCell As String = "0"
        Dim BlockRC As String = "0"
        '移動変数のコピー
        If ConvertSIRCADSettingData.PolyParam1 = True Then MoveSide = "1"
        If ConvertSIRCADSettingData.PolyParam2 = True Then BlockArr = "1"
        If ConvertSIRCADSettingData.PolyParam3 = True Then BlockCell = "1"
        If ConvertSIRCADSettingData.PolyParam4 = True Then BlockRC = "1"
        '=============================================================
        Dim proc_1 As Process = System.Diagnostics.Process.Start(MainForm.VBLnkpath, " S5/" + SIRCADdata.JobDataPath + "/" + MoveSide + "/" + BlockArr + "/" + BlockCell + "/" + BlockRC)
        ' Waits for the external program so its output is complete before ReadPolygonArrayNew
        ' reads it; the exit code is not checked, and the step's result is that reader's return
        ' value.
        proc_1.WaitForExit()
        proc_1.Close()
        proc_1.Dispose()
        'データの格納
        RetFlg = False
        'すべてのフアイルを読み込む
        RetFlg = SIRCADReadHAI.ReadPolygonArrayNew()
        BnlRtn = RetFlg
        SIRCADReadPolyData = BnlRtn

    End Function
    ''' <summary>
    ''' 鉄筋拾い用データから材料強度を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SIRCADReadDetail() As Boolean
        '鉄筋拾い用
        Dim proc_1 As Process = System.Diagnostics.Process.Start(MainForm.VBLnkpath, " S7/" + SIRCADdata.JobDataPath + "/" + CStr(GlobalClass.SircadConvFlag) + "/" + CStr(GlobalClass.SSCtable))
        ' Runs the external program with " S7/<JobDataPath>/<SircadConvFlag>/<SSCtable>" and waits
        ' for it; GetRebarMaterial is called only when ReadDetailArrayNew succeeds, and that
        ' read's result is returned.
        proc_1.WaitForExit()
        proc_1.Close()
        proc_1.Dispose()
        Dim BnlRtn As Boolean = False
        Dim RetFlg As Boolean = False
        'すべてのフアイルを読み込む
        RetFlg = SIRCADReadHAI.ReadDetailArrayNew()
        If RetFlg = True Then
            Call SIRCADReadHAI.GetRebarMaterial()
        End If
        BnlRtn = RetFlg
        SIRCADReadDetail = BnlRtn

    End Function


End Class
End Namespace
