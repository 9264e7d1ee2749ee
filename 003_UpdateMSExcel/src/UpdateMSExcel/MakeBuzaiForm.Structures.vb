' Declares value-type records nested in the form for member geometry: an integer grid position
' with two direction points, a bare XYZ point with an extra integer field, and two end-section
' records giving left- and right-end levels, slope sign, length and a presence flag. The H-section
' variant adds web and flange widths, fillet radii and a type string. Being structures, assigning
' one or reading it from an array copies every field, so edits made to the copy must be written
' back. A new instance starts with zeros, Visible False and KouzaiType Nothing.
Imports ClientDll
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Namespace UpdateMSExcel
Partial Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region "構造体宣言"
    ''' <summary>
    ''' 梁配置場所構造体定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure HashiraHaiti
        ''' <summary>Ｘ座標位置</summary>
        Public X As Integer
        ''' <summary>Ｙ座標位置</summary>
        Public Y As Integer
        ''' <summary>Ｚ座標位置</summary>
        Public Z As Integer
        ''' <summary>部材幅Ｂ方向(-)X座標</summary>
        Public CBx As Double
        ''' <summary>部材幅Ｂ方向(-)Y座標</summary>
        Public CBy As Double
        ''' <summary>部材幅Ｂ方向(-)Z座標</summary>
        Public CBz As Double
        ''' <summary>部材高さＨ方向(+)X座標</summary>
        Public CTx As Double
        ''' <summary>部材高さＨ方向(+)Y座標</summary>
        Public CTy As Double
        ''' <summary>部材高さＨ方向(+)Z座標</summary>
        Public CTz As Double
    End Structure

    ''' <summary>
    ''' １点のXYZ座標構造体定義
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure XYZP
        ''' <summary>
        ''' Coordinates are Double here, unlike the integer X, Y and Z of HashiraHaiti, so a value
        ''' converted from here into HashiraHaiti is rounded to a whole number.
        ''' </summary>
        Public X As Double
        Public Y As Double
        Public Z As Double
        ''' <summary>
        ''' P is the one integer field and stays 0 in a new instance.
        ''' </summary>
        Public P As Integer
    End Structure

    ''' <summary>
    ''' 段面形状構造体を定義します
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure HariDanmenStructure
        ''' <summary>左端部下端位置</summary>
        Friend LBB As Double
        ''' <summary>左端部天端位置</summary>
        Friend LDD As Double
        ''' <summary>右端部下端位置</summary>
        Friend RBB As Double
        ''' <summary>右端部天端位置</summary>
        Friend RDD As Double
        ''' <summary>形状の向き 0:水平 正:右上がり 負:右下がり</summary>
        Friend Yori As Double
        ''' <summary>梁長さ</summary>
        Friend Length As Double
        ''' <summary>梁の有り無し</summary>
        Friend Visible As Boolean
    End Structure

    ''' <summary>
    ''' Ｈ形鋼の段面形状構造体を定義します
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure SHariDanmenStructure
        ''' <summary>左端部上端部位置</summary>
        Friend LHH As Double
        ''' <summary>左端部下端部位置</summary>
        Friend LBB As Double
        ''' <summary>左端部Wスラブ幅</summary>
        Friend LTW As Double
        ''' <summary>左端部Tスラブ幅</summary>
        Friend LTF As Double
        ''' <summary>左端部隅肉半径</summary>
        Friend LRR As Single
        ''' <summary>右端部上端部位置</summary>
        Friend RHH As Double
        ''' <summary>右端部下端部位置</summary>
        Friend RBB As Double
        ''' <summary>右端部Wスラブ幅</summary>
        Friend RTW As Double
        ''' <summary>右端部Tスラブ幅</summary>
        Friend RTF As Double
        ''' <summary>右端部隅肉半径</summary>
        Friend RRR As Single
        ''' <summary>形状の向き 0:水平 正:右上がり 負:右下がり</summary>
        Friend Yori As Double
        ''' <summary>梁長さ</summary>
        Friend Length As Double
        ''' <summary>梁の有り無し</summary>
        Friend Visible As Boolean
        ''' <summary>大ばりの種別(SS4仕様)</summary>
        Friend KouzaiType As String
    End Structure
#End Region

End Class
End Namespace
