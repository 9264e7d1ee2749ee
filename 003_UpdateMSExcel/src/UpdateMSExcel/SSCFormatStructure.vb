Option Strict Off
Option Explicit On

Imports System.Math


'-----------------------------------------------------
'   SSC フォーマット用構造体定義クラス
'-----------------------------------------------------
Namespace UpdateMSExcel
Public Class SSCFormatStructure
    ''' <summary>
    ''' Array fields start as Nothing, so Initialize must run before any of them is indexed. Copying
    ''' this structure copies only the array references, so both copies then share the same arrays.
    ''' </summary>
    Public Structure ConvertSettingStructure

        Dim AreaFlag As Integer                 '範囲指定の有無( 0:無し、1:軸、2:座標 )
        Dim AreaX() As Integer                  'X方向範囲      AreaX(0)=開始 AreaX(1)=終了
        Dim AreaY() As Integer                  'Y方向範囲      AreaY(0)=開始 AreaY(1)=終了
        Dim AreaZ() As Integer                  'Z方向範囲      AreaZ(0)=開始 AreaZ(1)=終了
        Dim Buzai() As Integer                  '部材長さの指定 0:中心  1:フェイス
        Dim Stretch() As Integer                '部材引き伸しの有無 1:X   2:Y   3:Z
        Dim PinAki As Double                    'ピン上部節点を１つ上の階へずらすギャップ値
        Dim DeleteFlag As Integer               '片側節点「不要な節点を消滅する」のフラグ（０：しない、１：する）
        Dim RemakeFloor As Integer              '梁の複数階指定にあわせて、床再生成する（初期値：する）
        Dim MakeGrid As Integer                 '通り心作成( 0:しない 1:する )
        '-------------------------------------------------------
        Dim ReadBuildData As Integer            '建物基本データ読込( 0:しない 1:する )
        Dim ReadStaData As Integer              '断面リスト読込  ( 0:しない 1:する )
        Dim ReadHaiData As Integer              '配置リスト読込  ( 0:しない 1:する )
        '-------------------------------------------------------
        Dim RebarFlag As Integer                '鉄筋コンバート実行フラグ（0:しない,1:する）
        Dim Rebar() As Integer                  '新配筋解析モデルの補正方向(1:Y方向　2:X方向)
        Dim RbAreaFlag As Integer               '鉄筋範囲指定の有無
        Dim RbAreaX() As Integer                'X方向範囲
        Dim RbAreaY() As Integer                'Y方向範囲
        Dim RbAreaZ() As Integer                'Z方向範囲
        Dim SKAreaFlag As Integer               '配筋範囲指定の有無
        Dim Col_Syu As Integer                  '主筋位置（0:外側,1:内側）
        Dim Col_Obi As Integer                  '帯筋位置（0:外側,1:内側）
        Dim Gir_Syu_0 As Integer                '主筋位置(上端、0:外側,1:内側)
        Dim Gir_Aba_0 As Integer                '腹筋位置(上端、0:外側,1:内側)
        Dim Gir_Syu_1 As Integer                '主筋位置(下端、0:外側,1:内側)
        Dim Gir_Aba_1 As Integer                '腹筋位置(下端、0:外側,1:内側)
        Dim RbSumupFlag As Integer              '本数集計を行う
        '-------------------------------------------------------

        Public Sub Initialize()
            ' Upper bound 1 gives two elements: index 0 is the start and index 1 is the end.
            ReDim AreaX(1)
            ReDim AreaY(1)
            ReDim AreaZ(1)
            ' Sixteen entries, indices 0 to 15.
            ReDim Buzai(15)
            ' Four entries, indices 0 to 3.
            ReDim Stretch(3)   '建て方コンバートに使用
            ReDim Rebar(1)
            ReDim RbAreaX(1)
            ReDim RbAreaY(1)
            ReDim RbAreaZ(1)
        End Sub

    End Structure

    ''' <summary>
    ''' There is one shared copy for the whole program, and its arrays stay Nothing until
    ''' SettingData.Initialize() has run.
    ''' </summary>
    Public Shared SettingData As ConvertSettingStructure    'コンバート設定情報

End Class
End Namespace
