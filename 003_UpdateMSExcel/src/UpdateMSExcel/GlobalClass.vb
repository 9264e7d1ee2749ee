' Holds program-wide settings and imported-data state as Shared fields, so every caller reads and
' writes one copy without passing values around. Nothing here initializes or checks them. The
' arrays such as SS2SouNam and SS2GLvl stay Nothing until some caller dimensions them, and the
' unassigned Strings also start as Nothing.
Namespace UpdateMSExcel
Public Class GlobalClass
    ''' <summary>
    ''' Starts at 0, the first system type in the list beside it, until a caller sets it.
    ''' </summary>
    Public Shared SystemType As Integer = 0 '0:TD-Win 1:TD-Dos 2:SS2ST@@/AC
    Public Shared SystemTName As String = ""
    Public Shared SetLevelFlag As Boolean = False '連続データ表示済フラグ
    Public Shared OSVer As String 'OSのバージョン
    Public Shared OSFullName As String ''OSの名前と実際に使われているバージョン情報を表す
    Public Shared OSName As String 'OS名
    Public Shared KX As Integer 'X方向フレーム数
    Public Shared KY As Integer 'Y方向フレーム数
    Public Shared KZ As Integer 'フレーム数
    Public Shared xHariUp As Integer
    Public Shared yHariUp As Integer
    Public Shared xHariDn As Integer
    Public Shared yHariDn As Integer
    Public Shared HariTekinInfo As ScadPolyStructure.HaitiIti

    '///// ハイスー取込みで使用するデータ /////
    Public Shared SS2Z0 As Integer
    Public Shared SS2Zn As Long
    Public Shared SS2SouNam() As String
    Public Shared CSVFileReSet As Boolean
    Public Shared SS2GLvl() As String
    Public Shared SS2BLvl() As String
    Public Shared SS2SLvl() As String
    '///// ハイスー取込みで使用するデータ /////

    '///// Sircad3D-Win/SS3(UW用)からの取込み確認用 /////
    Public Shared SS3HenkanFlag As Boolean
    ''' <summary>
    ''' Both flags start at their language defaults (0 and False), which for SircadConvFlag is the
    ''' initial-value code listed beside it.
    ''' </summary>
    Public Shared SircadConvFlag As Integer '0:初期値 1:SS3で入力 2:SCADで入力
    Public Shared SSCtable As Integer '0:SCAD-GPstd 1:SS3-d2tdat特殊
    Public Shared KisoKuiFlg As Boolean
    '///// Sircad3D-Win/SS3(UW用)からの取込み確認用 /////

End Class

End Namespace
