' Collects a CSV path and a workbook path, remembers both per user in the registry, and on
' confirmation runs a conversion. btOK_Click checks that both files exist and that the workbook
' can be opened for writing, then resets the shared tables with InitData. It then calls
' ReadSS3Data, which starts an external link program and waits for it to finish. That program
' writes a temp file, and the last line of that file is passed as a job path to
' Convert_SircadData. Convert_SircadData applies fixed settings through Do_ConvSetting, shows
' ReadDataForm, and runs ConvertSR.Convert_new only on OK. MainForm_Load must run before
' ReadSS3Data, because the temp file path is built from tempFolder, which Load sets.
Imports System.IO
Imports System.IO.Path
Imports Microsoft.Win32
Imports ClientDll
Imports UpdateMSExcel.ScadSTAStructure
Imports UpdateMSExcel.SIRCADdata
Imports C1.C1Excel
Namespace UpdateMSExcel
Public Class MainForm
    Public Shared RevitType As Integer = 2 '0:R5,1:R6,2:R7,3:R8

    'レジストリキー名
    Public Shared rKeyName As String = "SOFTWARE\VB and VBA Program Settings\SSC-モデル編集 for ARCHICAD21"

    'レジストリ サブキー名
    Public Shared SubKeyFilePath_CSV As String = "CSVFilePath_CSV"
    ''' <summary>
    ''' Both names are value names stored directly under rKeyName, not real subkeys; GetRegValue
    ''' reads them through ReadSubKeyString and SetRegValue writes them.
    ''' </summary>
    Public Shared SubKeyFilePath_Excel As String = "CSVFilePath_Excel"

    ''' <summary>
    ''' Set only in MainForm_Load and always ends in a directory separator, so ReadSS3Data can
    ''' append a file name by plain concatenation.
    ''' </summary>
    Public Shared tempFolder As String
    ''' <summary>
    ''' Assigned in ReadSS3Data as the link program inside the bin folder next to the running
    ''' assembly.
    ''' </summary>
    Public Shared VBLnkpath As String

    ''' <summary>
    ''' フォームロード時
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '前回保存値の取得
        GetRegValue()

        'テンポラリフォルダの取得
        tempFolder = My.Computer.FileSystem.SpecialDirectories.Temp

        ' fpath is built by plain concatenation, so the folder must end in a separator: the
        ' system's own, since Mono's process start drops the backslashes of the link program's
        ' arguments.
        If Strings.Right(tempFolder, 1) <> Path.DirectorySeparatorChar Then
            ' Example: "/tmp" becomes "/tmp/", and a path that already ends in the separator is
            ' left unchanged.
            tempFolder &= Path.DirectorySeparatorChar
        End If
    End Sub

    ''' <summary>
    ''' OKボタンクリック時
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click

        '入力チェック(CSVファイル)
        If Not File.Exists(tbCSV.Text) Then
            ' The CSV is checked before the workbook, and nothing has been changed yet, so the
            ' form simply stays open for correction.
            MessageBox.Show("指定されたCSVファイルが見つかりませんでした。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        '入力チェック(エクセルファイル)
        If Not File.Exists(tbExcel.Text) Then
            MessageBox.Show("指定されたエクセルファイルが見つかりませんでした。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Every input control is disabled for the rest of the run so the user cannot start a
        ' second run or edit the paths midway.
        If MessageBox.Show("更新を実行しますか?", "更新", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Me.btOK.Enabled = False
            Me.btCancel.Enabled = False
            Me.btCSV.Enabled = False
            Me.btExcel.Enabled = False
            Me.tbCSV.Enabled = False
            Me.tbExcel.Enabled = False

            ' The paths are saved before the write test, so they are remembered even if the
            ' workbook turns out to be locked.
            SetRegValue()

            'ファイルに書き込みができるかを確認する
            Try
                ' OpenWrite opens the existing file without truncating it and fails if another
                ' process holds it. The stream is closed at once, so the file content is
                ' untouched.
                Dim fs As System.IO.FileStream = System.IO.File.OpenWrite(tbExcel.Text)
                fs.Close()
                fs.Dispose()
            Catch ex As Exception

                ' Re-enabling the controls lets the user close the workbook and press OK again
                ' without restarting the form.
                Me.btOK.Enabled = True
                Me.btCancel.Enabled = True
                Me.btCSV.Enabled = True
                Me.btExcel.Enabled = True
                Me.tbCSV.Enabled = True
                Me.tbExcel.Enabled = True

                MessageBox.Show("エクセルファイルにアクセスできません。" & vbLf & "ファイルを開いている場合は閉じてから実行してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Exit Sub
            End Try


            ' The tables must be emptied before ReadSS3Data so a run never sees entries left over
            ' from an earlier one.
            InitData()

            ' On failure a message is shown and ReleaseCom is called. The form closes afterwards
            ' whether the read succeeded or not.
            If ReadSS3Data() = False Then
                MessageBox.Show("CSVの読み込みに失敗しました", "エラー")
                Call BasicTool.ReleaseCom()
            End If

            '閉じる
            Me.Close()

        End If
    End Sub

    ''' <summary>
    ''' キャンセルボタンクリック時
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        'フォームを閉じる
        Me.Close()
    End Sub

    ''' <summary>
    ''' 参照ボタンクリック時(CSV)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCSV.Click
        'OpneFileDialogクラスのインスタンスを作成
        Dim ofd As New OpenFileDialog()

        '最初に表示するフォルダを指定する。
        ofd.InitialDirectory = System.IO.Path.GetDirectoryName(tbCSV.Text)

        '最初に表示するファイルを指定する
        ofd.FileName = System.IO.Path.GetFileName(tbCSV.Text)

        '[ファイルの種類]ボックスに表示するフィルタを指定
        ofd.Filter = _
            "csvファイル(*.csv)|*.csv"

        '上部に表示する説明テキストを指定
        ofd.Title = "csvファイルを選択してください"

        'ダイアログを表示する
        If ofd.ShowDialog() = DialogResult.OK Then
            'ファイル名が選択されたとき、Textboxに表示する
            tbCSV.Text = ofd.FileName

        End If
    End Sub

    ''' <summary>
    ''' 参照ボタンクリック時(エクセル)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btExcel.Click
        'OpneFileDialogクラスのインスタンスを作成
        Dim ofd As New OpenFileDialog()

        '最初に表示するフォルダを指定する。
        ofd.InitialDirectory = System.IO.Path.GetDirectoryName(tbExcel.Text)

        '最初に表示するファイルを指定する
        ofd.FileName = System.IO.Path.GetFileName(tbExcel.Text)

        '[ファイルの種類]ボックスに表示するフィルタを指定
        ofd.Filter = _
            "Excelファイル(*.xlsx)|*.xlsx"

        '上部に表示する説明テキストを指定
        ofd.Title = "更新するExcelファイルを選択してください"

        'ダイアログを表示する
        If ofd.ShowDialog() = DialogResult.OK Then
            'ファイル名が選択されたとき、Textboxに表示する
            tbExcel.Text = ofd.FileName

        End If
    End Sub

    ''' <summary>
    ''' データの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub InitData()
        ' Each shared table is replaced by a new empty instance rather than cleared, and
        ' NewProfileIndex returns to -1, the state later stages start from.
        SS3Datas_Column_RC = New Dictionary(Of String, Dictionary(Of String, RCxSTA))
        SS3Datas_Column_S = New Dictionary(Of String, Dictionary(Of String, SCxSTA))
        SS3Datas_Girder_RC = New Dictionary(Of String, Dictionary(Of String, RGxSTA))
        SS3Datas_Girder_S = New Dictionary(Of String, Dictionary(Of String, SGxSTA))
        SS3Datas_Wall = New Dictionary(Of String, Dictionary(Of String, WWxSTA))
        SS3Datas_BWall = New Dictionary(Of String, Dictionary(Of String, BWxSTA))
        SS3Datas_Slab = New Dictionary(Of String, Dictionary(Of String, SLxSTA))
        SS3Datas_VSlab = New Dictionary(Of String, Dictionary(Of String, VOIDxSTA))
        SS3Datas_VBrace = New Dictionary(Of String, Dictionary(Of String, VBRAxSTA))
        SS3Datas_Column_Grid = New Dictionary(Of String, String)
        RCS_Dictionary = New Dictionary(Of String, Integer)
        SCS_Dictionary = New Dictionary(Of String, Integer)
        Column_Dictionary = New Dictionary(Of String, Integer)
        SS3Datas_Girder_Grid = New Dictionary(Of String, String)
        RGS_Dictionary = New Dictionary(Of String, Integer)
        SGS_Dictionary = New Dictionary(Of String, Integer)
        Girder_Dictionary = New Dictionary(Of String, Integer)
        SS3Datas_Wall_Grid = New Dictionary(Of String, String)
        FloorName_Dictionary = New Dictionary(Of Integer, String)
        ProfileName_Dictionary = New Dictionary(Of String, Integer)
        NewProfileName_Dictionary = New Dictionary(Of String, Integer)
        Floor_Dictionary_Kai = New Dictionary(Of String, Integer)
        NewProfileIndex = -1
    End Sub

    ''' <summary>
    ''' レジストリ値を読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetRegValue()

        Dim getPath As String

        'レジストリキーを開く
        Dim rKey As RegistryKey = Registry.CurrentUser.OpenSubKey(rKeyName)

        ' Defaults are set in the user's documents folder before the key is opened, so they stay
        ' in place when the key is missing or a value is empty.
        Me.tbCSV.Text = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\新しいファイル.csv"
        Me.tbExcel.Text = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\新しいファイル.xlsx"

        If rKey Is Nothing Then
            '初期設定 

            Exit Sub
        End If

        'キーが存在する

        'CSVファイルパス
        getPath = Me.ReadSubKeyString(rKey, SubKeyFilePath_CSV)
        ' An empty or missing value leaves the default path in the text box.
        If getPath <> "" Then Me.tbCSV.Text = getPath
        'Excelファイルパス
        getPath = Me.ReadSubKeyString(rKey, SubKeyFilePath_Excel)
        If getPath <> "" Then Me.tbExcel.Text = getPath

        'キーを閉じる
        rKey.Close()

    End Sub

    ''' <summary>
    ''' レジストリ値を書き込む
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetRegValue()
        ' CreateSubKey opens the key or creates it on first use. The CSV path is stored as an
        ' expandable string and the workbook path as a plain string.
        Dim rKey As RegistryKey = Registry.CurrentUser.CreateSubKey(rKeyName)

        'CSVファイルパス
        rKey.SetValue(SubKeyFilePath_CSV, Me.tbCSV.Text, RegistryValueKind.ExpandString)
        'Excelファイルパス
        rKey.SetValue(SubKeyFilePath_Excel, Me.tbExcel.Text, RegistryValueKind.String)

        'キーを閉じる
        rKey.Close()

    End Sub


    ''' <summary>
    ''' レジストリキーのサブキーの値を読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ReadSubKeyString(ByVal rKey As RegistryKey, ByVal subKey As String) As String
        ' Returns an empty string when the value name is absent, so callers can treat "" as not
        ' set.
        Dim result As String = ""

        Dim NameArray() As String = rKey.GetValueNames
        ' Checking GetValueNames first avoids calling GetValue on a missing name. The empty
        ' default given to GetValue covers the same case again.
        If NameArray.Contains(subKey) Then
            result = CStr(rKey.GetValue(subKey, ""))
        End If

        Return result

    End Function

    ''' <summary>
    ''' CSV読み取り
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ReadSS3Data() As Boolean
        ' The result stays True unless the temp file yields no line. The early Exit Function after
        ' a failed conversion also leaves it True.
        ReadSS3Data = True  'とりあえず成功 

        Dim fpath As String
        Dim inpath As String
        Dim OutJobPath As String
        Dim AppName As String
        Dim fno As Integer

        ' Example: for a CSV at D:\work\job1.csv, inpath is "D:\work\" and OutJobPath is "job1".
        ' The program arguments then become "F6/" + fpath + ",D:\work\,job1".
        fpath = tempFolder & "UPD-MSEDoOption.tmp"
        inpath = System.IO.Path.GetDirectoryName(Me.tbCSV.Text) & Path.DirectorySeparatorChar
        OutJobPath = System.IO.Path.GetFileNameWithoutExtension(Me.tbCSV.Text)
        AppName = ""

        'Archicadへの接続チェック
        Dim TARGET_Application As Integer = 6

        'ユーザー指定の言語でアプリケーションパスの取得
        Dim strTempPath As String = IO.Path.GetTempPath & "\SSC-Updater for MS Excel"
        ' The location of the running assembly is the base for VBLnkpath, which is built below as
        ' its folder plus "\bin\AC21UEVBLnk.exe".
        Dim strVBX_Path As String = System.Reflection.Assembly.GetExecutingAssembly.Location

        ' ExcelPath is shared state, so later conversion stages read the chosen workbook path from
        ' it, not from the form.
        ExcelPath = Me.tbExcel.Text

        '作業フォルダが存在するかを確認する
        If System.IO.Directory.Exists(strTempPath) Then
            'フォルダが存在する場合

        Else
            'フォルダが存在しない場合は作成する
            System.IO.Directory.CreateDirectory(strTempPath)
        End If

        ' TARGET_Application is fixed at 6 above, so only the last case is taken and AppName is
        ' always "F6/".
        Select Case TARGET_Application
            Case 1
                AppName = "F1/"
            Case 2
                AppName = "F4/"
            Case 3
                AppName = "F3/"
            Case 4
                AppName = "F2/"
            Case 5
                AppName = "F5/"
            Case 6
                AppName = "F6/"
        End Select

        'アプリケーションパスの設定
        VBLnkpath = String.Format("{0}\bin\{1}", IO.Path.GetDirectoryName(strVBX_Path), "AC21UEVBLnk.exe")

        Dim ExcelGetProcess As Process
        'ArchicadVBのAC21UEVBLnk.exeを実行する時間より先にデーター処理の作業をすすめてしまう
        'これを防止するためにWaitForExitを設定し、実行完了を待つ
        ExcelGetProcess = Process.Start(VBLnkpath, AppName & fpath & "," & inpath & "," & OutJobPath)
        '↓重要　これがないと先に進んじゃう。
        ExcelGetProcess.WaitForExit()
        ExcelGetProcess.Close()
        ExcelGetProcess.Dispose()

        ' Only the last line of the temp file is kept, because each loop pass overwrites Lpath. If
        ' the file is missing, empty or unreadable, Lpath stays "" and the error is swallowed.
        fno = 0
        Dim Lpath As String = ""
        Try
            If Dir(fpath) <> "" Then
                fno = FreeFile()
            End If
            FileOpen(fno, fpath, OpenMode.Input)
            If (fno > 0) Then
                Do Until EOF(fno)
                    Lpath = LineInput(fno)
                Loop
            End If
        Catch ex As Exception

        Finally
            If fno > 0 Then
                FileClose(fno)
            End If
        End Try

        ' An empty Lpath is the only case that makes this function return False.
        If Len(Lpath) > 0 Then
            '取得したパスは（）の2ファイルなのかチェック
            If Not Convert_SircadData(Lpath) Then
                Exit Function
            End If
        Else
            ReadSS3Data = False
        End If
    End Function

    ''' <summary>
    ''' SircadデータよりSSCファイルを作成する処理
    ''' </summary>
    ''' <param name="JobPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Convert_SircadData(ByVal JobPath As String)
        ' The function has no declared return type, so it returns Object. It gives False when
        ' Do_ConvSetting fails and True after the dialog step.
        Convert_SircadData = Nothing

        '１．共通設定処理
        If Do_ConvSetting(JobPath) = False Then
            Return False
        End If

        'データの初期化 
        Call SIRCADdata.Init()

        'Jobフォルダの親（Job名が含まれるパス）の取得
        Dim UserSelectFullPass As String    '選択されれたファイルのフルパス
        Dim JobFolderName As String
        ' Example: JobPath "D:\data\JOB01.ext" gives "JOB01.ext" after the last backslash and then
        ' "JOB01" before the last dot. That name becomes JobName.
        Dim i As Integer = InStrRev(JobPath, "\")
        UserSelectFullPass = Mid(JobPath, i + 1)
        '拡張子を外す 
        i = InStrRev(UserSelectFullPass, ".")
        JobFolderName = Mid(UserSelectFullPass, 1, i - 1)
        JobName = JobFolderName
        ' JobDataPath is the full job path, file name included, with a trailing backslash added:
        ' "D:\data\JOB01.ext\".
        JobDataPath = JobPath

        If Strings.Right(JobDataPath, 1) <> "\" Then
            JobDataPath &= "\"
        End If

        Dim RetWindow As DialogResult = DialogResult.Abort

        ' データ読込
        Dim constFoam As New ReadDataForm
        RetWindow = constFoam.ShowDialog()
        ' ReadDataForm is disposed whatever the dialog returns; the conversion runs only when it
        ' returns OK. Any other result still returns True.
        constFoam.Dispose()
        constFoam = Nothing
        If RetWindow = DialogResult.OK Then

            '5-1-1 ELU 
            Dim ret As Boolean
            ret = ConvertSR.Convert_new()

        End If
        Return True
    End Function

    ''' <summary>
    ''' Sircad⇒SSCの共通設定処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Do_ConvSetting(ByVal JobPath As String) As Boolean
        ' The initial False is never returned by the shown code, because every path reaches Return
        ' True.
        Do_ConvSetting = False

        '共通設定クリア
        Call SSCFormatStructure.SettingData.Initialize()

        '2-1.SIRCAD Schdデータ読込 

        '2-2.SIRCAD｜S Sizeデータ読込
        ConvertSIRCADSettingData.KisoFlag = True
        ' All these flags are forced True on every call, with no user choice, so the conversion
        ' always runs with every member category enabled.
        ConvertSIRCADSettingData.KuiFlag = True
        ConvertSIRCADSettingData.KuiKisoGroupFlag = True
        ConvertSIRCADSettingData.RChaiFlag = True
        ConvertSIRCADSettingData.RPhaiFlag = True
        ConvertSIRCADSettingData.SChaiFlag = True
        ConvertSIRCADSettingData.SPhaiFlag = True
        ConvertSIRCADSettingData.RGhaiFlag = True
        ConvertSIRCADSettingData.RBhaiFlag = True
        ConvertSIRCADSettingData.SGhaiFlag = True
        ConvertSIRCADSettingData.SBhaiFlag = True
        ConvertSIRCADSettingData.SLhaiFlag = True
        ConvertSIRCADSettingData.VBhaiFlag = True
        ConvertSIRCADSettingData.BchaiFlag = True
        ConvertSIRCADSettingData.WWhaiFlag = True
        ConvertSIRCADSettingData.OOhaiFlag = True       '③その他
        ConvertSIRCADSettingData.PolyParam1 = True
        ConvertSIRCADSettingData.PolyParam2 = True
        ConvertSIRCADSettingData.PolyParam3 = True
        ConvertSIRCADSettingData.PolyParam4 = True
        ConvertSIRCADSettingData.DeleteRevitModelFlag = True
        ''2-3.SIRCAD 鉄筋(立体)データ読込
        ConvRebar = True

        ''2-4.SIRCAD オーダーデータ読込

        ConvAllRebar = True 

        'これが無いと配筋データを取り込まない
        ConvAllSkeleton = True 

        ''２－4. 配筋部材データの取込
        ConvSumupFlag = True  '集計表作成
        ' The rebar, sum-up and origin flags are likewise set unconditionally and are read by the
        ' later conversion stages.
        OriSetFlg = True  'Originパラメータ値再設定


        ''　（１）鉄骨部材の取込
        Chk_RebarCol = True 'プロファイル再登録
        '　（２）鉄筋部材の取込
        Chk_RebarObi = True '帯筋のパラメータ設定
        Chk_RebarGir = True '大梁主筋算定
        Chk_RebarAba = True '大梁主筋算定 

        Chk_RebarH_G = True '配筋データの復元
        Chk_RebarH_A = True

        '複数プロファイルへの対応
        Chk_RebarKis = True '単一Prof⇒複数
        Chk_RebarKui = True

        ''パス設定
        TablePath = My.Application.Info.DirectoryPath
        ' Example: an application folder "C:\App" becomes "C:\App\Table\". The result is also
        ' saved with SaveSetting under Program.apn, section "SSC Setting".
        If Strings.Right(TablePath, 1) <> "\" Then
            TablePath &= "\"
        End If

        TablePath &= "Table\"
        Call SaveSetting(Program.apn, "SSC Setting", "TablePath", TablePath)

        FamilyPath = My.Application.Info.DirectoryPath

        'Masterフォルダ取得
        FamilyPath = My.Computer.FileSystem.GetParentPath(FamilyPath)

        ' FamilyPath is the parent of the application folder plus "Families\". For example,
        ' "C:\Tools\App" becomes "C:\Tools\Families\".
        If Strings.Right(FamilyPath, 1) <> "\" Then
            FamilyPath &= "\"
        End If

        FamilyPath &= "Families\"

        'コンバート条件 レジストリ保存
        SaveSetting(Program.apn, "SSC Setting", "ConvTekinXs", CStr(SIRCADdata.ConvTekinXs))
        ' Each conversion bound is saved as text through CStr. SaveSetting writes under the same
        ' per-user VB and VBA Program Settings root that rKeyName points into.
        SaveSetting(Program.apn, "SSC Setting", "ConvTekinXe", CStr(SIRCADdata.ConvTekinXe))
        SaveSetting(Program.apn, "SSC Setting", "ConvTekinYs", CStr(SIRCADdata.ConvTekinYs))
        SaveSetting(Program.apn, "SSC Setting", "ConvTekinYe", CStr(SIRCADdata.ConvTekinYe))
        SaveSetting(Program.apn, "SSC Setting", "ConvTekinZs", CStr(SIRCADdata.ConvTekinZs))
        SaveSetting(Program.apn, "SSC Setting", "ConvTekinZe", CStr(SIRCADdata.ConvTekinZe))

        Return True
    End Function

    ''' <summary>
    ''' データ更新
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateExcelData() As Boolean
        ' The result is set True and never changed, whatever the dialog returns.
        UpdateExcelData = True  'とりあえず成功 

        Dim RetWindow As DialogResult = DialogResult.Abort

        'データ更新処理
        Dim constFoam As New ConvertExcelForm
        ' ShowDialog blocks until ConvertExcelForm closes, so the update work finishes inside this
        ' call.
        RetWindow = constFoam.ShowDialog()
        ' The form is disposed whatever it returns.
        constFoam.Dispose()
        constFoam = Nothing

    End Function
End Class
End Namespace
