' Imports routines from a native helper DLL and adds Shared string helpers for Shift-JIS text:
' byte-limited truncation, splitting at a delimiter, trimming, and cutting at NUL. Each helper
' works only on its arguments. The file also holds numeric limit constants and the rebar material
' structures, where RebarMATList nests one RebarMAT per member kind and each RebarMAT holds one
' MATType per bar role and direction.
Option Strict Off
Option Explicit On

Namespace UpdateMSExcel
Public Class MyboxLib
    '///// Import Function //////////////////////////////////////////////////
    '---- 関数群
    Declare Function ChrType Lib "MyboxLib.dll" (ByVal Chr As String) As Boolean
    Declare Sub ErrorMessage Lib "MyboxLib.dll" (ByVal Title As String, ByVal Message As String)
    Declare Sub MakeDirectory Lib "MyboxLib.dll" (ByVal Dat As String)
    Declare Sub WarningMessage Lib "MyboxLib.dll" (ByVal Title As String, ByVal Message As String)
    Declare Function BitOperation Lib "MyboxLib.dll" (ByRef Src As Object, ByVal Pos As Integer, ByVal Flag As Integer) As Boolean
    Declare Function GetFileVerInfo Lib "MyboxLib.dll" (ByVal File As String, ByRef VSF As Object) As Boolean
    Declare Function HiWord Lib "MyboxLib.dll" (ByVal Src As Object) As Integer
    Declare Function LoWord Lib "MyboxLib.dll" (ByVal Src As Object) As Integer
    Declare Sub SetHiWord Lib "MyboxLib.dll" (ByVal Src As Integer, ByRef Dst As Object)
    Declare Sub SetLoWord Lib "MyboxLib.dll" (ByVal Src As Integer, ByRef Dst As Object)
    Declare Sub Str2Byte Lib "MyboxLib.dll" (ByVal Src As String, ByRef Dst As Object, ByVal DataLength As Integer)
    ''' <summary>
    ''' Auto lets the marshaler pick the character set for this call. The other Declare statements
    ''' default to ANSI strings.
    ''' </summary>
    Declare Auto Sub SwapStruct Lib "MyboxLib.dll" (ByRef Data1 As Object, ByRef Data2 As Object, ByVal DataLength As Integer)
    '///// Import Function //////////////////////////////////////////////////


    '///// Public Method ////////////////////////////////////////////////////
    '---- 文字切り取り
    Public Shared Function LeftB(ByVal Dat As String, ByVal Length As Integer) As String
        Dim Dat0 As String = "", Dat1 As String = ""
        LeftB = ""
        Dim Len1 As Integer = 0
        Dim i As Integer = 0
        Dim Len0 As Integer = 0
        ' Counts Shift-JIS bytes per character and stops before the first character that would
        ' exceed Length, so a double-byte character is never split. With Length 3 and "aあb", "a"
        ' (1) and "あ" (2) fit and "b" is dropped. A Length of 0 or less gives "".
        For i = 1 To Len(Dat)
            Dat0 = Mid(Dat, i, 1)
            Dat1 = Dat0
            Len0 = System.Text.Encoding.GetEncoding("shift-jis").GetByteCount(Dat1.ToString())
            If Len1 + Len0 > Length Then Exit For
            LeftB = LeftB & Dat0
            Len1 = Len1 + Len0
        Next i
    End Function
    '---- 変数に文字列,デリミタで区切られている区間の文字を取り出し,変数へは代入しない
    Public Shared Function LeftVarTerm(ByRef Text As String, ByVal Term As String) As String
        ' Returns the text before the first Term and leaves the rest after it in Text through
        ' ByRef. For example, "a,b,c" with "," returns "a" and Text becomes "b,c". When Term is
        ' absent, the whole text is returned and Text is unchanged.
        Dim Txt As String = Text
        Dim Txt1 As String = ""
        If InStr(Txt, Term) <> 0 Then
            Txt1 = Mid(Txt, InStr(Txt, Term) + 1)
            Txt = Left(Txt, InStr(Txt, Term) - 1)
            Text = Txt1
        End If
        LeftVarTerm = Txt
    End Function
    '--- 空白トリム関数 ---'
    Public Shared Function NoSpc(ByVal Dat As String) As String
        Dim Txt As String = Dat
        Dim Old As String = ""
        ' Repeats until a pass changes nothing, because stripping a tab or NUL can expose spaces
        ' that Trim must then remove.
        Do
            Old = Txt
            Txt = Trim(Txt)
            Do While Left(Txt, 1) = Chr(0) Or Left(Txt, 1) = Chr(9)
                Txt = Mid(Txt, 2)
            Loop
            Do While Right(Txt, 1) = Chr(0) Or Right(Txt, 1) = Chr(9)
                Txt = Left(Txt, Len(Txt) - 1)
            Loop
        Loop Until Old = Txt
        NoSpc = Txt
    End Function
    '--- 文字列の一番前にある NULL を除去する
    Public Shared Function CutNullChar(ByVal Str As String) As String
        ' The appended NUL guarantees InStr finds one, so a string without NUL comes back whole.
        ' Otherwise everything from the first NUL on is dropped, so "ab" & Chr(0) & "cd" gives
        ' "ab".
        Dim Txt As String = Str & Chr(0)
        CutNullChar = Left(Txt, InStr(Txt, Chr(0)) - 1)
    End Function
    Public Shared Pai As Double
    '///// Public Method ////////////////////////////////////////////////////
    Public Const IntMax As Integer = 32767
    Public Const LongMax As Long = 2147483647
    Public Const SnglMax As Single = 3.402823E+38!
    Public Const DblMax As Double = 1.79769313486231E+308
End Class

End Namespace

'----------------------------------------------------------------------------------------
'  メーカー毎のデータ構造型
'----------------------------------------------------------------------------------------
Namespace UpdateMSExcel
Public Structure RebarMATList
    Dim Col As RebarMAT         ' 柱
    Dim Gir As RebarMAT         ' 梁
End Structure
Public Structure RebarMAT
    Dim Shukin_X As MATType     ' 主筋      (X方向)
    Dim Shukin_Y As MATType     ' 主筋      (Y方向)
    Dim ObiAbara_X As MATType   ' 帯筋・肋筋  (X方向)
    Dim ObiAbara_Y As MATType   ' 帯筋・肋筋  (Y方向)
    Dim Void_X As MATType       ' 開口補強筋 (X方向)
    Dim Void_Y As MATType       ' 開口補強筋 (Y方向)
End Structure
''' <summary>
''' Each field holds the material name for one bar diameter.
''' </summary>
Public Structure MATType
    Dim D9 As String            '  9φの材料
    Dim D10 As String           ' 10φの材料
    Dim D13 As String           ' 13φの材料
    Dim D16 As String           ' 16φの材料
    Dim D19 As String           ' 19φの材料
    Dim D22 As String           ' 22φの材料
    Dim D25 As String           ' 25φの材料
    Dim D29 As String           ' 29φの材料
    Dim D32 As String           ' 32φの材料
    Dim D35 As String           ' 35φの材料
    Dim D38 As String           ' 38φの材料
    Dim D41 As String           ' 41φの材料
End Structure

End Namespace
