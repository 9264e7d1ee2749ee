Option Strict Off
Option Explicit On

Imports System.IO

Namespace UpdateMSExcel
''' <summary>
''' All state is held in shared fields, so one application setup applies per process.
''' HaspCodeSetAppInfo and HaspCodeSetOptionName fill AppInfo, CodeFile and appOptions.
''' HaspCodeGetLicense then reads the dongle and the CODE file and cross-checks them. After that,
''' the accessor methods return the cached options, user name, expiration date and license form.
''' </summary>
Friend Class HaspCode

    '***************************************************
    ' Projectレベルでは、HaspCode.AppInfo へのアクセスに、
    ' HaspCode.Name 等のサブプロパティを使うエラーが発生する
    '***************************************************

    'CODEファイル構造体定義
    Friend Structure CodeFileByte100Structure
        ''' <summary>
        ''' Raw text bytes of each field, cut from the body of a format-100 CODE file. Each array is
        ''' sized from the file's length header and later decoded as ANSI text and parsed.
        ''' </summary>
        Friend HaspFormatByte() As Byte
        Friend UserIDByte() As Byte
        Friend UserNameByte() As Byte
        Friend AppIDByte() As Byte
        Friend AppVerByte() As Byte
        ''' <summary>
        ''' Slot 0 is never filled; options run from index 1, as in every option array of this
        ''' class.
        ''' </summary>
        Friend OptionIDs() As CodeFileOptionsByteStructure
        Friend ExpirationDateByte() As Byte
        Friend LastRunRevByte() As Byte
    End Structure
    ''' <summary>
    ''' Wraps one byte array so that each option can carry its own field length.
    ''' </summary>
    Friend Structure CodeFileOptionsByteStructure
        Friend OptionIDsByte() As Byte
    End Structure

    ''' <summary>
    ''' Same byte layout as the format-100 structure, with one more trailing field that format 110
    ''' reads last.
    ''' </summary>
    Friend Structure CodeFileByteStructure
        Friend HaspFormatByte() As Byte
        Friend UserIDByte() As Byte
        Friend UserNameByte() As Byte
        Friend AppIDByte() As Byte
        Friend AppVerByte() As Byte
        Friend OptionIDs() As CodeFileOptionsByteStructure
        Friend ExpirationDateByte() As Byte
        Friend LastRunRevByte() As Byte
        Friend LicenseFormByte() As Byte
    End Structure

    '構造体定義
    Friend Structure HaspCodeData100Structure
        ''' <summary>
        ''' Values parsed from a format-100 file. The format has no license form, so
        ''' AccessReadCodeFile100 supplies 0 when copying into HaspCodeDataStructure.
        ''' </summary>
        Friend CodeFormat As Short
        Friend HaspFormat As Short
        Friend UserID As String
        Friend UserName As String
        Friend AppID As Integer
        Friend AppVer As Short
        Friend OptionIDs() As Integer
        Friend ExpirationDate As Date
        Friend LastRunRev As Short
    End Structure

    ''' <summary>
    ''' Common shape for both sources. The CODE file readers fill every field, but AccessHasp fills
    ''' only HaspFormat, UserID, UserName and AppID.
    ''' </summary>
    Friend Structure HaspCodeDataStructure
        Friend CodeFormat As Short
        Friend HaspFormat As Short
        Friend UserID As String
        Friend UserName As String
        Friend AppID As Integer
        Friend AppVer As Short
        ''' <summary>
        ''' Index 0 unused. UBound gives the option count copied into HaspCodeOptionID.
        ''' </summary>
        Friend OptionIDs() As Integer
        Friend ExpirationDate As Date
        Friend LastRunRev As Short
        ''' <summary>
        ''' 2 makes HaspCodeIsDemo return True and 4 makes HaspCodeIsLimited return True. Format-100
        ''' files always yield 0, which satisfies neither.
        ''' </summary>
        Friend LicenseForm As Integer

    End Structure

    '構造定義
    Friend Structure HaspCodeApplicationInfo
        ''' <summary>
        ''' Must equal the AppID found in both the CODE file and the dongle for a license to be
        ''' granted.
        ''' </summary>
        Friend ID As Long
        ''' <summary>
        ''' Used as the title of every message box and as the registry section name for the "LR"
        ''' value.
        ''' </summary>
        Friend Name As String
        ''' <summary>
        ''' Major*100+Minor, compared with the AppVer stored in the CODE file.
        ''' </summary>
        Friend Version As Integer
        Friend Revision As Integer
        Friend OptionExist As Boolean
        Friend AppPath As String
    End Structure

    ''' <summary>
    ''' Only supplies display names for the message shown by HaspCodeCheckOption.
    ''' </summary>
    Friend Structure appOptionStructure
        Friend appOptionID As Long
        Friend appOptionName As String
    End Structure
    '変数定義
    Private Const CodeFormatVersion As Short = 110
    ''' <summary>
    ''' The only HASP format either CODE file reader accepts; the format-110 reader compares against
    ''' the literal 300 instead of this constant.
    ''' </summary>
    Private Const HaspFormatVersion As Short = 300
    Private Shared stcCodeData As HaspCodeDataStructure 'CODEファイルから取得したデータを保持
    Private Shared stcHaspData As HaspCodeDataStructure 'HASPプロテクトから取得したデータを保持
    ''' <summary>
    ''' Full path of the CODE file, built by HaspCodeSetAppInfo and possibly extended with
    ''' ".&lt;UserID&gt;" by HaspCodeGetLicense.
    ''' </summary>
    Private Shared CodeFile As String
    ''' <summary>
    ''' Slot 0 is a placeholder created by HaspCodeSetAppInfo; registered names start at index 1.
    ''' </summary>
    Private Shared appOptions() As appOptionStructure
    ''' <summary>
    ''' Highest valid index of HaspCodeOptionID; 0 means no options are licensed.
    ''' </summary>
    Private Shared HaspCodeOptionCount As Integer
    Private Shared HaspCodeOptionID() As Long
    ''' <summary>
    ''' Filled only by HaspCodeSetAppInfo and read by every other method.
    ''' </summary>
    Private Shared AppInfo As HaspCodeApplicationInfo
    ''' <summary>
    ''' This field and the two below stay at their default values until HaspCodeGetLicense succeeds.
    ''' </summary>
    Private Shared UserName As String
    Private Shared ExpirationDate As Date
    Private Shared LicenseForm As Integer '体験版or製品版を区別できる

    ' HASPプロテクトとのインターフェース (Genuine.dll)
    Private Declare Function HaspLogin Lib "Genuine.dll" Alias "HaspLogin" (ByVal ProgramNo As Short) As Short
    ''' <summary>
    ''' Called only after a successful login and read attempt; an early exit on login failure skips
    ''' it.
    ''' </summary>
    Private Declare Function HaspLogout Lib "Genuine.dll" Alias "HaspLogout" () As Short
    ''' <summary>
    ''' The first array element is passed by reference, which hands the DLL the start of the
    ''' 112-byte buffer to fill.
    ''' </summary>
    Private Declare Function HaspRead Lib "Genuine.dll" Alias "HaspRead" (ByRef Dat As Byte) As Short

    ''' <summary>
    ''' Must be called before HaspLogin; AccessHasp passes 11.
    ''' </summary>
    Private Declare Sub SetHaspType Lib "Genuine.dll" (ByVal HaspType As Short)

    ''' <summary>
    ''' Must run before HaspCodeGetLicense. It fixes AppInfo and looks in AppPath for the first file
    ''' matching "&lt;AppID&gt;.code*". If nothing matches, Dir returns "" and CodeFile is left as
    ''' the bare folder path, which AccessCodeFile later rejects. The function always returns True
    ''' and also clears the option list and registered names.
    ''' </summary>
    Friend Shared Function HaspCodeSetAppInfo(ByVal AppID As Long, ByVal AppName As String, ByVal MajorVersion As Integer, ByVal MinorVersion As Integer, ByVal Revision As Integer, ByVal OptionExist As Boolean, ByVal AppPath As String) As Boolean
        HaspCodeSetAppInfo = True

        'AppInfoへのセット
        AppInfo.ID = AppID
        ' Example: AppName "Calc", major 2, minor 5 gives "Calc Ver.2.05", and Version becomes
        ' 205.
        AppInfo.Name = AppName & " Ver." & Format(MajorVersion) & "." & Format(MinorVersion, "00")
        AppInfo.Version = MajorVersion * 100 + MinorVersion
        AppInfo.Revision = Revision
        AppInfo.OptionExist = OptionExist
        AppInfo.AppPath = AppPath

        'CODEファイルのパス(AppPath)をセット
        CodeFile = AppPath

        '最後の文字が"\"でない場合には追加
        If Right(CodeFile, 1) <> "\" Then CodeFile = CodeFile & "\"
        'CodeFileをセット
        CodeFile = CodeFile & Dir(CodeFile & AppID & ".code*")

        'オプションIDを初期化
        HaspCodeOptionCount = 0
        ' A count of 0 with a one-slot array means HaspCodeCheckOption finds nothing until a
        ' license is read.
        ReDim HaspCodeOptionID(HaspCodeOptionCount)
        ' Resets the names to the single placeholder, so names registered earlier are lost;
        ' register names after this call.
        ReDim appOptions(0)

    End Function

    ''' <summary>
    ''' Appends an ID/name pair for messages. It returns False, leaving the stored name unchanged,
    ''' if the ID is already registered. It needs appOptions to have been created by
    ''' HaspCodeSetAppInfo.
    ''' </summary>
    Friend Shared Function HaspCodeSetOptionName(ByVal OptionID As Long, ByVal OptionName As String) As Boolean
        HaspCodeSetOptionName = False '見つからなかった場合のデフォルト値

        Dim I As Integer = 1
        ' The scan starts at 1 to skip the placeholder slot.
        For I = 1 To appOptions.Length - 1
            If appOptions(I).appOptionID = OptionID Then Exit Function
        Next
        ' Grows the array by one, keeping existing entries. For example, a length of 3
        ' (placeholder plus two names) becomes 4, and the new pair goes into index 3.
        ReDim Preserve appOptions(appOptions.Length)
        appOptions(appOptions.Length - 1).appOptionID = OptionID
        appOptions(appOptions.Length - 1).appOptionName = OptionName
        HaspCodeSetOptionName = True
    End Function

    ''' <summary>
    ''' The checks run in fixed order: dongle read, CODE file read, then field cross-check. Any
    ''' failure returns False, and a message is shown unless SilentOption is set. Only when
    ''' everything matches does it write the run revision to the registry and cache the options,
    ''' user name, expiration date and license form. The expiration date is stored but not compared
    ''' with today here.
    ''' </summary>
    Friend Shared Function HaspCodeGetLicense(Optional ByVal SilentOption As Boolean = False) As Boolean

        Dim blnState As Boolean
        Dim HaspErrorCode As Short
        Dim iOptionLoop As Integer

        HaspCodeGetLicense = False 'デフォルト
        HaspErrorCode = 0  '初期化

        'HASPプロテクトからデータを取得
        If Not AccessHasp(SilentOption, HaspErrorCode) Then
            'HASPプロテクトが見つからない場合
            If Not SilentOption Then
                ' AccessHasp sets a nonzero code only when HaspLogin or HaspRead fails. An
                ' exception leaves it at 0, which selects the message without a code.
                If HaspErrorCode = 0 Then
                    MsgBox("『" & AppInfo.Name & "』を起動するための適切な HASPプロテクト が見つかりません！！！", MsgBoxStyle.Exclamation, AppInfo.Name)
                Else
                    MsgBox("HASPエラー: " & HaspErrorCode & vbCrLf & vbCrLf & "『" & AppInfo.Name & "』を起動するための適切な HASPプロテクト が見つかりません！！！", MsgBoxStyle.Exclamation, AppInfo.Name)
                End If
            End If
            Exit Function
        End If

        'ファイル名が一致しない場合（複数ユーザどうしが同じCODEファイルを最新にしないための対応を加えた 2004/09/17)
        If (Dir(CodeFile & "." & Trim(stcHaspData.UserID)) <> "") Then
            ' If a per-user file "<CodeFile>.<UserID>" exists next to the shared one, it is used
            ' instead, so users sharing a folder each read their own file.
            CodeFile = CodeFile & "." & Trim(stcHaspData.UserID)
        End If

        'CodeFileからデータを取得
        If Not AccessCodeFile(CodeFile) Then
            'HASPプロテクトからデータが取得できなかった場合
            If Not SilentOption Then
                ' Also reached when no "<AppID>.code*" file was found, since CodeFile is then only
                ' a folder path.
                MsgBox("『" & AppInfo.Name & "』を起動するための適切な CODEファイル が見つかりません！！！", MsgBoxStyle.Exclamation, AppInfo.Name)
            End If
            Exit Function
        End If

        '最終起動revをセット
        stcCodeData.LastRunRev = GetSetting("ソフトウェアセンター", AppInfo.Name, "LR", "0")

        'CODEファイルとHASPプロテクトからデータを取得できた場合
        ' 2003/12/07 HASPとCODEは
        blnState = False
        ' Both UserID and UserName must match between file and dongle after trimming. The AppID
        ' must be equal in file, dongle and AppInfo, and the file's AppVer must equal
        ' AppInfo.Version. The dongle carries no version, so the version is checked against the
        ' file only.
        If (Trim(stcCodeData.UserID) <> Trim(stcHaspData.UserID)) Then
            'ユーザIDが一致しない場合
        Else
            If (Trim(stcCodeData.UserName) <> Trim(stcHaspData.UserName)) Then
                'ユーザー名が不一致
            Else
                'ユーザIDが一致する場合で、なおかつユーザー名が一致した場合
                If stcCodeData.AppID = stcHaspData.AppID Then
                    If AppInfo.ID = stcCodeData.AppID Then
                        If AppInfo.ID = stcHaspData.AppID Then
                            ' Example: a build set up as version 2.05 (205) is refused by a file
                            ' whose AppVer is 204, even if IDs and names match.
                            If AppInfo.Version = stcCodeData.AppVer Then
                                blnState = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If Not blnState Then
            If Not SilentOption Then
                MsgBox("『" & AppInfo.Name & "』を起動するための適切な CODEファイル または HASPプロテクト が見つかりません！！！", MsgBoxStyle.Exclamation, AppInfo.Name)
            End If
            Exit Function
        End If

        'CODEファイルとHASPプロテクトからデータを取得できた場合
        ' 同一ApplicationならOK
        ' 最終起動revをレジストリ書き込み
        stcCodeData.LastRunRev = AppInfo.Revision
        ' Stores the current revision under the section named by AppInfo.Name. The name includes
        ' the version, so each version keeps its own "LR" value. The GetSetting value read above
        ' is overwritten before this write.
        SaveSetting("ソフトウェアセンター", AppInfo.Name, "LR", stcCodeData.LastRunRev)
        'オプション用プロパティをセット
        HaspCodeOptionCount = UBound(stcCodeData.OptionIDs)
        ' HaspCodeOptionID gets the same upper bound as the file's option array; slot 0 stays 0
        ' and is never matched by HaspCodeCheckOption.
        ReDim HaspCodeOptionID(HaspCodeOptionCount)
        For iOptionLoop = 1 To (HaspCodeOptionCount)
            HaspCodeOptionID(iOptionLoop) = stcCodeData.OptionIDs(iOptionLoop)
        Next
        ' Only the file's copy of the name is cached; it already matched the dongle's after
        ' trimming.
        UserName = Trim(stcCodeData.UserName)
        ExpirationDate = stcCodeData.ExpirationDate
        LicenseForm = stcCodeData.LicenseForm


        '成功した場合
        HaspCodeGetLicense = True
    End Function

    ''' <summary>
    ''' Returns True without contacting the dongle or changing any cached state.
    ''' </summary>
    Friend Shared Function HaspCodeReleaceLicense(Optional ByVal SilentOption As Boolean = False) As Boolean

        HaspCodeReleaceLicense = True '取り敢えず

    End Function

    ''' <summary>
    ''' Returns whether OptionID is among the licensed options. Before HaspCodeGetLicense succeeds,
    ''' the count is 0 and the result is always False. With MsgFlg set, a miss also shows a message
    ''' naming the option if it was registered through HaspCodeSetOptionName.
    ''' </summary>
    Friend Shared Function HaspCodeCheckOption(ByVal OptionID As Integer, Optional ByVal MsgFlg As Boolean = False) As Boolean

        Dim i As Integer

        '見つける
        For i = HaspCodeOptionCount To 1 Step -1
            ' The scan runs downward to 1. If no match is found, the loop ends with i = 0, which
            ' the next line turns into False. Example: options {_, 5, 9} with count 2 give i = 2
            ' for 9, and i = 0 for 7.
            If HaspCodeOptionID(i) = OptionID Then Exit For
        Next

        '見つかったインデックス>0なら "TRUE" 
        HaspCodeCheckOption = i > 0
        'オプションキーがみつからない場合
        If MsgFlg And Not HaspCodeCheckOption Then
            'メッセージ表示
            Dim sOptionName As String = ""
            ' Looks up the display name, skipping the placeholder slot; the first registered match
            ' wins.
            For i = 1 To appOptions.Length - 1
                If appOptions(i).appOptionID = OptionID Then
                    sOptionName = appOptions(i).appOptionName
                    Exit For
                End If
            Next
            ' An unregistered option ID falls back to a message without a name.
            If sOptionName = "" Then
                MessageBox.Show("取得しているライセンスでは、このオプションはご利用できません！！！", AppInfo.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show("取得しているライセンスでは 『 " & sOptionName & " 』 をご利用できません！！！", AppInfo.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If

        End If

    End Function

    ''' <summary>
    ''' Returns Nothing until a successful HaspCodeGetLicense call.
    ''' </summary>
    Friend Shared Function HaspCodeGetUserName() As String
        HaspCodeGetUserName = UserName
    End Function

    ''' <summary>
    ''' Returns the default Date value until a successful HaspCodeGetLicense call.
    ''' </summary>
    Friend Shared Function HaspCodeGetExpirationDate() As Date
        HaspCodeGetExpirationDate = ExpirationDate
    End Function

    ''' <summary>
    ''' Only the value 2 counts here; format-100 files give 0 and so are never reported as demo.
    ''' </summary>
    Friend Shared Function HaspCodeIsDemo() As Boolean
        If LicenseForm = 2 Then Return True
        Return False

    End Function
    '制限版かどうか
    Friend Shared Function HaspCodeIsLimited() As Boolean
        ' Only the value 4 counts here; the value 2 is handled by HaspCodeIsDemo instead.
        If LicenseForm = 4 Then Return True
        Return False
    End Function


    '■HASPプロテクトをアクセスしてデータを取得
    Private Shared Function AccessHasp(Optional ByVal SilentOption As Boolean = False, Optional ByRef HaspErrorCode As Short = 0) As Boolean

        ' Selects the key type, logs in, reads a 112-byte block and decodes the leading fields
        ' into stcHaspData. Login or read failures return False with the DLL's code in
        ' HaspErrorCode. Any exception is shown, unless silent, and returns False while leaving
        ' the code unchanged.
        Dim abytData() As Byte '(数値の定数が入る変数は数値でないといけない)
        Dim iRet As Short
        Dim iHaspType As Short
        Dim iHaspRet As Short

        AccessHasp = False

        Try

            'ハードウェアキのタイプを特定（2桁の場合、1x10+キータイプ）
            iHaspType = 1
            ' Per the comment above, a two-digit type is 1×10 plus the key type, so type 1 is
            ' passed as 11.
            SetHaspType(CShort(iHaspType + 10))
            iRet = HaspLogin(-32767)
            ' The buffer is allocated only after login succeeds, so a failed login never reaches
            ' HaspRead.
            If iRet = 0 Then
                '初期化
                ReDim abytData(111) 'CODEファイルは112Byte
            Else
                HaspErrorCode = iRet  'エラーコード返す
                Exit Function
            End If

            iHaspRet = HaspRead(abytData(0))
            If iHaspRet = 0 Then
                '*** HASPプロテクトからデータを取得
                stcHaspData.HaspFormat = BitConverter.ToInt16(abytData, 0)
                stcHaspData.UserID = Trim(System.Text.Encoding.Default.GetString(abytData, 2, 8))
                stcHaspData.UserName = Trim(System.Text.Encoding.Default.GetString(abytData, 10, 50))
                stcHaspData.AppID = BitConverter.ToInt32(abytData, 60)

                AccessHasp = True
            Else
                HaspErrorCode = iHaspRet  'エラーコード返す
            End If

            ' Logout runs after both a successful and a failed HaspRead.
            HaspLogout()

        Catch ex As Exception
            If Not SilentOption Then MessageBox.Show(ex.Message.ToString, AppInfo.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            AccessHasp = False
        End Try

    End Function

    '■CODEファイルをアクセスしてデータを取得 (旧バージョン)
    Private Shared Function AccessReadCodeFile100(ByVal File As String, ByRef HaspCode As HaspCodeDataStructure) As Boolean

        ' The body is read from the end toward the start, taking every second byte. A format-100
        ' file has an Int16 format code followed by Int16 upper bounds for each field and for the
        ' option count. One Int16 per option follows, then bounds for the date and revision
        ' fields, then the body. Any read, slice or parse error returns False. A file is accepted
        ' only with format 100 and HASP format 300, and it is reported as format 110 with license
        ' form 0.
        Dim intCodeFormat As Integer = 100
        Dim stcCodeFileData As CodeFileByte100Structure
        Dim OpenError As Boolean
        Dim abytCodeDataReversed() As Byte
        Dim HaspCodeData100 As HaspCodeData100Structure

        AccessReadCodeFile100 = False 'デフォルト

        OpenError = False

        '２文字づつ入れ替えてファイルから1バイトデータでファイルから読み込む
        'ファイルサイズ取得  (stcCodeFileDataではファイルサイズ違い.=1byte補正 for VB?)
        ' EOFの代わりにファイル長で代用.  2009.5.8
        ' データ中に０の代わりに、' '(スペース)が数値部分に混入しないように。2015/8/5
        Dim OpenFile As FileStream
        Dim BinRead As BinaryReader
        Dim abytCodeDataUinversed() As Byte
        Dim Dat As Short
        Dim intLoop As Integer
        Dim DataPos As Integer
        Dim OptionLoop As Integer

        ' The stream is opened before the Try, and the Finally below closes both reader and stream
        ' on every path through the Try.
        OpenFile = New FileStream(File, FileMode.Open, FileAccess.Read)
        BinRead = New BinaryReader(OpenFile)

        Try

            'データをファイルから取得
            'CodeFile レイアウト
            'codeFormat, hasp フォメット、　USERID 以外
            'はフィールド長の上位 2bytes が つく
            '　今後 Version up 時に細工やすいようにするために !!!
            'on code layout change, change all corresponding part
            'getting user id file.

            '第１ステップ　インデックス＋項目数読みとり
            With stcCodeFileData 'OLD 101 版一応対応させておく
                ' The format code is read here but only checked after the file is closed; a value
                ' other than 100 returns False.
                HaspCodeData100.CodeFormat = BinRead.ReadInt16

                ' Each value is an upper bound, so the array holds Dat+1 bytes. For example, Dat =
                ' 7 gives an 8-byte field.
                Dat = BinRead.ReadInt16
                ReDim .HaspFormatByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .UserIDByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .UserNameByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .AppIDByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .AppVerByte(Dat)
                Dat = BinRead.ReadInt16
                ' Dat is the highest option index, so Dat = 3 means options 1–3. A per-option
                ' bound follows for each of them, and slot 0 gets none.
                ReDim .OptionIDs(Dat)  'Dat が最高添字数
                For intLoop = 1 To .OptionIDs.Length - 1
                    Dat = BinRead.ReadInt16
                    ReDim .OptionIDs(intLoop).OptionIDsByte(Dat)
                Next
                Dat = BinRead.ReadInt16
                ReDim .ExpirationDateByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .LastRunRevByte(Dat)

                'EOFの代わりに、今のファイルポインタから最終尾までを読み込む
                ReDim abytCodeDataUinversed(OpenFile.Length - OpenFile.Position + 1)
                ' The ReDim only supplies a count: remaining length plus 1. ReadBytes stops at end
                ' of file and returns a new array, so the array ends up holding exactly the bytes
                ' after the header.
                abytCodeDataUinversed = BinRead.ReadBytes(abytCodeDataUinversed.Length - 1)

            End With

        Catch ex As Exception
            OpenError = True
        Finally
            BinRead.Close()
            OpenFile.Close()
        End Try

        If OpenError Then Exit Function
        ' Example of the reversal below: a 6-byte body b0..b5 gives bound (6-1)/2-1 = 1.5, which
        ' rounds to 2, making 3 slots. The loop then takes positions 4, 2 and 0, yielding b4, b2,
        ' b0; odd positions are skipped.
        If HaspCodeData100.CodeFormat = intCodeFormat Then

            'reversed
            ReDim abytCodeDataReversed((abytCodeDataUinversed.Length - 1) / 2 - 1)
            intLoop = 0
            For DataPos = UBound(abytCodeDataUinversed) - 1 To 0 Step -2
                abytCodeDataReversed(intLoop) = abytCodeDataUinversed(DataPos)
                intLoop = intLoop + 1
            Next
            '構造体にセット
            Try
                ' Fields are cut in header order from one running position. If the header promises
                ' more bytes than the body holds, the index goes out of range and is caught as a
                ' read error.
                DataPos = 0
                For intLoop = 0 To UBound(stcCodeFileData.HaspFormatByte)
                    stcCodeFileData.HaspFormatByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.UserIDByte)
                    stcCodeFileData.UserIDByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.UserNameByte)
                    stcCodeFileData.UserNameByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.AppIDByte)
                    stcCodeFileData.AppIDByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.AppVerByte)
                    stcCodeFileData.AppVerByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                ' Options start at 1, matching the option bounds read in the header.
                For OptionLoop = 1 To UBound(stcCodeFileData.OptionIDs)
                    For intLoop = 0 To UBound(stcCodeFileData.OptionIDs(OptionLoop).OptionIDsByte)
                        stcCodeFileData.OptionIDs(OptionLoop).OptionIDsByte(intLoop) = abytCodeDataReversed(DataPos)
                        DataPos = DataPos + 1
                    Next
                Next
                For intLoop = 0 To UBound(stcCodeFileData.ExpirationDateByte)
                    stcCodeFileData.ExpirationDateByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.LastRunRevByte)
                    stcCodeFileData.LastRunRevByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
            Catch ex As Exception
                OpenError = True
            End Try

            If OpenError Then Exit Function

            'データ変換
            Try
                With HaspCodeData100
                    ' The numeric and date fields are ANSI text parsed with CShort, CInt and
                    ' CDate. These parse under the current culture, and any text that does not
                    ' parse sends control to the Catch and returns False.
                    .HaspFormat = CShort(Trim(System.Text.Encoding.Default.GetString(stcCodeFileData.HaspFormatByte)))
                    .UserID = Trim(System.Text.Encoding.Default.GetString(stcCodeFileData.UserIDByte))
                    .UserName = Trim(System.Text.Encoding.Default.GetString(stcCodeFileData.UserNameByte))
                    .AppID = CInt(System.Text.Encoding.Default.GetString(stcCodeFileData.AppIDByte))
                    .AppVer = CShort(System.Text.Encoding.Default.GetString(stcCodeFileData.AppVerByte))
                    ReDim .OptionIDs(UBound(stcCodeFileData.OptionIDs))
                    For intLoop = 1 To UBound(stcCodeFileData.OptionIDs)
                        .OptionIDs(intLoop) = CInt(System.Text.Encoding.Default.GetString(stcCodeFileData.OptionIDs(intLoop).OptionIDsByte))
                    Next
                    .ExpirationDate = CDate(System.Text.Encoding.Default.GetString(stcCodeFileData.ExpirationDateByte))
                    .LastRunRev = CShort(System.Text.Encoding.Default.GetString(stcCodeFileData.LastRunRevByte))
                End With
            Catch ex As Exception
                OpenError = True
            End Try

            If OpenError Then Exit Function

            'HASPフォーマットが 300 なら
            If HaspCodeData100.HaspFormat = HaspFormatVersion Then

                '取得したデータをプロパティにセット
                HaspCode.CodeFormat = CodeFormatVersion
                ' The structure passed in is written only here, after every check passed, so on
                ' failure the caller's copy is untouched.
                HaspCode.HaspFormat = HaspCodeData100.HaspFormat
                HaspCode.UserID = HaspCodeData100.UserID
                HaspCode.UserName = HaspCodeData100.UserName
                HaspCode.AppID = HaspCodeData100.AppID
                HaspCode.AppVer = HaspCodeData100.AppVer
                HaspCode.OptionIDs = HaspCodeData100.OptionIDs
                HaspCode.ExpirationDate = HaspCodeData100.ExpirationDate
                HaspCode.LastRunRev = HaspCodeData100.LastRunRev
                HaspCode.LicenseForm = 0 'とりあえず、互換で、体験版と製品版の違いを区別

                '正常な場合
                AccessReadCodeFile100 = True

            End If

        End If

    End Function

    '■CODEファイルをアクセスしてデータを取得
    Private Shared Function AccessReadCodeFile110(ByVal File As String, ByRef HaspCode As HaspCodeDataStructure) As Boolean

        ' Same body encoding and slicing as the format-100 reader, with one more trailing
        ' license-form field that is parsed into LicenseForm. The format code and parsed fields
        ' are written into HaspCode as they are read. A False result can therefore leave it partly
        ' filled, which AccessCodeFile discards. It succeeds only for format 110 with HASP format
        ' 300.
        Dim stcCodeFileData As CodeFileByteStructure
        'データが 格納されている Byte 配列
        Dim abytCodeDataUinversed() As Byte
        'データが 反転している Byte 配列
        Dim abytCodeDataReversed() As Byte

        Dim OpenError As Boolean
        Dim Dat As Short
        Dim DataPos As Integer
        Dim intLoop As Integer
        Dim OptionLoop As Integer

        AccessReadCodeFile110 = False 'デフォルト

        OpenError = False 'デフォルト

        'EOFの代わりにファイル長で代用.  2009.5.8
        Dim OpenFile As FileStream
        Dim BinRead As BinaryReader

        OpenFile = New FileStream(File, FileMode.Open, FileAccess.Read)
        BinRead = New BinaryReader(OpenFile)

        Try

            'データをファイルから取得
            'CodeFile レイアウト
            'codeFormat, hasp フォメット、　USERID 以外
            'はフィールド長の上位 2bytes が つく
            '　今後 Version up 時に細工やすいようにするために !!!
            'on code layout change, change all corresponding part
            'getting user id file.

            '第１ステップ　インデックス＋項目数読みとり
            With stcCodeFileData ' New 2000
                ' Unlike the format-100 reader, the format code goes straight into the caller's
                ' structure.
                HaspCode.CodeFormat = BinRead.ReadInt16
                Dat = BinRead.ReadInt16
                ReDim .HaspFormatByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .UserIDByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .UserNameByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .AppIDByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .AppVerByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .OptionIDs(Dat)  'Dat が最高添字数
                For intLoop = 1 To .OptionIDs.Length - 1
                    Dat = BinRead.ReadInt16
                    ReDim .OptionIDs(intLoop).OptionIDsByte(Dat)
                Next
                Dat = BinRead.ReadInt16
                ReDim .ExpirationDateByte(Dat)
                Dat = BinRead.ReadInt16
                ReDim .LastRunRevByte(Dat)
                ' The license-form bound is the last header value; everything after it is body.
                Dat = BinRead.ReadInt16
                ReDim .LicenseFormByte(Dat)

                'EOFの代わりに、今のファイルポインタから最終尾までを読み込む
                ReDim abytCodeDataUinversed(OpenFile.Length - OpenFile.Position + 1)
                abytCodeDataUinversed = BinRead.ReadBytes(abytCodeDataUinversed.Length - 1)

            End With

        Catch ex As Exception
            OpenError = True
        Finally
            BinRead.Close()
            OpenFile.Close()
        End Try

        If OpenError Then Exit Function
        ' The literal 110 equals CodeFormatVersion; any other value returns False.
        If HaspCode.CodeFormat = 110 Then

            'reversed
            ReDim abytCodeDataReversed((abytCodeDataUinversed.Length - 1) / 2 - 1)
            intLoop = 0
            ' Takes every second byte from the end backward, exactly as in AccessReadCodeFile100.
            For DataPos = UBound(abytCodeDataUinversed) - 1 To 0 Step -2
                abytCodeDataReversed(intLoop) = abytCodeDataUinversed(DataPos)
                intLoop = intLoop + 1
            Next

            '構造体にセット
            Try
                DataPos = 0
                For intLoop = 0 To UBound(stcCodeFileData.HaspFormatByte)
                    stcCodeFileData.HaspFormatByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.UserIDByte)
                    stcCodeFileData.UserIDByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.UserNameByte)
                    stcCodeFileData.UserNameByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.AppIDByte)
                    stcCodeFileData.AppIDByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.AppVerByte)
                    stcCodeFileData.AppVerByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For OptionLoop = 1 To UBound(stcCodeFileData.OptionIDs)
                    For intLoop = 0 To UBound(stcCodeFileData.OptionIDs(OptionLoop).OptionIDsByte)
                        stcCodeFileData.OptionIDs(OptionLoop).OptionIDsByte(intLoop) = abytCodeDataReversed(DataPos)
                        DataPos = DataPos + 1
                    Next
                Next
                For intLoop = 0 To UBound(stcCodeFileData.ExpirationDateByte)
                    stcCodeFileData.ExpirationDateByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                For intLoop = 0 To UBound(stcCodeFileData.LastRunRevByte)
                    stcCodeFileData.LastRunRevByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
                ' The license form occupies the last bytes cut from the reversed body.
                For intLoop = 0 To UBound(stcCodeFileData.LicenseFormByte)
                    stcCodeFileData.LicenseFormByte(intLoop) = abytCodeDataReversed(DataPos)
                    DataPos = DataPos + 1
                Next
            Catch ex As Exception
                OpenError = True
            End Try

            If OpenError Then Exit Function

            'データ変換
            Try
                With HaspCode
                    .HaspFormat = CShort(Trim(System.Text.Encoding.Default.GetString(stcCodeFileData.HaspFormatByte)))
                    .UserID = Trim(System.Text.Encoding.Default.GetString(stcCodeFileData.UserIDByte))
                    .UserName = Trim(System.Text.Encoding.Default.GetString(stcCodeFileData.UserNameByte))
                    .AppID = CInt(System.Text.Encoding.Default.GetString(stcCodeFileData.AppIDByte))
                    .AppVer = CShort(System.Text.Encoding.Default.GetString(stcCodeFileData.AppVerByte))
                    ReDim .OptionIDs(UBound(stcCodeFileData.OptionIDs))
                    For intLoop = 1 To UBound(stcCodeFileData.OptionIDs)
                        .OptionIDs(intLoop) = CInt(System.Text.Encoding.Default.GetString(stcCodeFileData.OptionIDs(intLoop).OptionIDsByte))
                    Next
                    .ExpirationDate = CDate(System.Text.Encoding.Default.GetString(stcCodeFileData.ExpirationDateByte))
                    .LastRunRev = CShort(System.Text.Encoding.Default.GetString(stcCodeFileData.LastRunRevByte))
                    ' Parsed as Short and widened into the Integer LicenseForm field; non-numeric
                    ' text returns False via the Catch.
                    .LicenseForm = CShort(System.Text.Encoding.Default.GetString(stcCodeFileData.LicenseFormByte))
                End With
            Catch ex As Exception
                OpenError = True
            End Try

            If OpenError Then Exit Function

            'FIXED: 17apr2000
            'Added to have only successfull Code file read for CodeFormatVersion.
            'HASPフォーマットが 300 なら
            If HaspCode.HaspFormat = 300 Then
                '正常な場合
                AccessReadCodeFile110 = True
            End If

        End If

    End Function

    ''' <summary>
    ''' An empty path or a missing file returns False. Otherwise it reads the first Int16 to choose
    ''' the reader for format 100 or 110. Only on success does the parsed data replace stcCodeData,
    ''' so a failed read keeps the previous contents.
    ''' </summary>
    Private Shared Function AccessCodeFile(ByVal File As String) As Boolean

        Dim CodeFormat As Short
        Dim HaspCodeData As HaspCodeDataStructure
        Dim Success As Boolean

        AccessCodeFile = False

        'データクリア・デフォルトセット
        HaspCodeData = Nothing

        Success = False 'デフォルト

        'CODEファイルが存在するなら
        If File <> "" Then
            ' A CodeFile that is only a folder path fails this test, because FileExists is false
            ' for directories.
            If My.Computer.FileSystem.FileExists(File) Then

                Dim blnCatchError = False
                Dim oFs = New FileStream(File, FileMode.Open, FileAccess.Read)
                Dim [oR] = New BinaryReader(oFs)
                Try
                    ' Reads only the format code; the chosen reader reopens the file and reads it
                    ' again from the start.
                    CodeFormat = [oR].ReadInt16
                Catch ex As Exception
                    blnCatchError = True
                Finally
                    [oR].Close()
                    oFs.Close()
                End Try
                If blnCatchError Then Exit Function

                'フォーマットサイズ"100"
                Select Case CodeFormat
                    ' A format other than 100 or 110 matches no Case. Success is then still set,
                    ' and stcCodeData becomes the empty structure, which HaspCodeGetLicense
                    ' compares field by field.
                    Case 100
                        If Not (AccessReadCodeFile100(File, HaspCodeData)) Then Exit Function
                        'フォーマットサイズ"110"
                    Case 110
                        If Not (AccessReadCodeFile110(File, HaspCodeData)) Then Exit Function
                End Select

                'データ取得成功！
                Success = True

            End If
        End If

        'Successならstclicensedataにセット
        If Success Then
            ' The whole structure, including its OptionIDs array, replaces the shared file data
            ' that HaspCodeGetLicense reads.
            stcCodeData = HaspCodeData
        End If

        AccessCodeFile = Success

    End Function

End Class
End Namespace
