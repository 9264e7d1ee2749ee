' Holds the whole program's shared conversion state as Shared fields, so every caller reads and
' writes one copy. It keeps job names read from user settings, grid and level values, model
' extents, section groups and placement groups. The section groups pair a Poi structure with a sta
' array. The placement groups use multi-dimensional hai, fks and joi arrays, with num arrays for
' counts. Later parts hold polygon and detail arrays, material lists and rebar conversion flags.
' Init resets a subset of these fields; any field it skips keeps whatever an earlier conversion
' left in it.
Option Strict Off
Option Explicit On
Imports ClientDll
'*****************************************************************************
'           設計プログラム用のデータ
'*****************************************************************************
Namespace UpdateMSExcel
''' <summary>
''' Has no instance members, so creating an instance gives no separate data; every access goes
''' through the class name.
''' </summary>
Public Class SIRCADdata

    Public Shared JobName As String     'JOB_P

    ''' <summary>
    ''' Init reloads JobName and JobPath from user settings each time it runs, but leaves
    ''' JobDataPath, TablePath and FamilyPath at whatever values they already hold.
    ''' </summary>
    Public Shared JobPath As String     'パス名
    Public Shared JobDataPath As String
    Public Shared TablePath As String
    Public Shared FamilyPath As String

    Public Shared Nspx As Integer               '建物の揺れ方向 X分割数(UI+Nspx*LEN_X)
    Public Shared Nspy As Integer               '建物の揺れ方向 Y分割数(UI+Nspy*LEN_Y)
    Public Shared Nspz As Integer               '建物の揺れ方向 Z分割数(UI+Nspz*LEN_Z)
    Public Shared KijyunKAI As Integer          '骨組情報
    ''' <summary>
    ''' Long, unlike KijyunKAI, which is Integer; Init sets both to 0.
    ''' </summary>
    Public Shared KijyunGL As Long              '骨組情報
    ''' <summary>
    ''' Init resets neither GLpos nor Z1level, so they carry over between conversions.
    ''' </summary>
    Public Shared GLpos As Double
    Public Shared Z1level As Double

    Public Shared NearDist As Integer           '距離算定機能

    ''' <summary>
    ''' Init resets this to 0.0 while leaving GLpos and Z1level untouched.
    ''' </summary>
    Public Shared Z0level As Double             '構造体と基礎の接合面のＺ座標

    ''' <summary>
    ''' Both Tekkotu settings are Strings, even where the comment speaks of true/false, and Init
    ''' clears them to "". PlateNutUse is an Integer and Init resets it to 0.
    ''' </summary>
    Public Shared TekkotuKoho As String         '鉄骨長期/短期の面積を計算する基本とする「柱鉄骨断面積の計算方法」
    Public Shared TekkotuHariTosi As String     '梁勾配をデータに持たせる.true：持たせる(Ver.11以降)、false：持たせない(Ver.10まで)
    Public Shared PlateNutUse As Integer        '梁端プレートをナットとして使用する（True/False）

    ''' <summary>
    ''' Init starts each Min near +1.797E+308 and each Max near -1.797E+308, so a running minimum or
    ''' maximum built by comparison takes the first point's value. For example, a first X of 5
    ''' becomes both ModelMinX and ModelMaxX.
    ''' </summary>
    Public Shared ModelMinX As Double
    Public Shared ModelMaxX As Double
    Public Shared ModelMinY As Double
    Public Shared ModelMaxY As Double
    Public Shared ModelMinZ As Double
    Public Shared ModelMaxZ As Double
    Public Shared ModelAreaX As Double
    Public Shared ModelAreaY As Double
    Public Shared ModelAreaZ As Double
    ''' <summary>
    ''' Init resets the ModelArea values to 0 but leaves the BasicArea values as they are.
    ''' </summary>
    Public Shared BasicAreaX As Double
    Public Shared BasicAreaY As Double
    Public Shared BasicAreaZ As Double
    ''' <summary>
    ''' Init uses this as the upper bound when it sizes PolygonArrayNew, so a value of n gives n+1
    ''' slots (indices 0..n); Init sets it to 0, giving one slot.
    ''' </summary>
    Public Shared Polygon3DArrayNewNum As Integer

    Public Shared KEI001 As ScadKEIStructure.KEI001Structure
    Public Shared KEI002 As ScadKEIStructure.KEI002Structure
    Public Shared BasicGrid As ScadKEIStructure.BasicGridStructure
    ''' <summary>
    ''' Init does not ReDim Tjiku, Tmove or Tnam, so their shape and contents persist across Init
    ''' calls.
    ''' </summary>
    Public Shared Tjiku(,,) As ScadKEIStructure.KeiToriStructure
    Public Shared Tmove(,,) As ScadKEIStructure.KeiMoveStructure
    Public Shared Tnam As ScadKEIStructure.KeiTnameStructure

    '断面グループ（ＳＴＡ）
    Public Shared FFS As ScadSTAStructure.FFxSTA
    ''' <summary>
    ''' Of these single section structures, Init calls Initialize only on RCS, SCS and RGS; FFS and
    ''' the rest keep their prior values.
    ''' </summary>
    Public Shared RCS As ScadSTAStructure.RCxSTA
    Public Shared SCS As ScadSTAStructure.SCxSTA
    Public Shared RGS As ScadSTAStructure.RGxSTA
    Public Shared SGS As ScadSTAStructure.SGxSTA
    Public Shared SLS As ScadSTAStructure.SLxSTA
    Public Shared VOIDS As ScadSTAStructure.VOIDxSTA
    Public Shared WWS As ScadSTAStructure.WWxSTA
    Public Shared BWS As ScadSTAStructure.BWxSTA
    Public Shared KKS As ScadSTAStructure.KKxSTA
    Public Shared VBS As ScadSTAStructure.VBRAxSTA
    Public Shared BRAC As ScadSTAStructure.BRACxSTA   'ver4.0.0.3以降

    ''' <summary>
    ''' Each Poi structure is paired with the sta array that follows it. For most pairs, Init calls
    ''' Initialize on the Poi, shrinks the array to index 0 and then initializes element 0.
    ''' </summary>
    Public Shared FFpoi As ScadSTAStructure.PoiStructure
    Public Shared FFsta() As ScadSTAStructure.FFxSTA
    Public Shared KUIsta() As ScadSTAStructure.KUIxSTA
    ''' <summary>
    ''' Init reallocates KUIsta to one element but does not touch KUIS.
    ''' </summary>
    Public Shared KUIS As ScadSTAStructure.KUIxSTA
    Public Shared RCpoi As ScadSTAStructure.PoiStructure
    Public Shared RCsta() As ScadSTAStructure.RCxSTA
    Public Shared FCCpoi As ScadSTAStructure.PoiStructure
    Public Shared FCCsta() As ScadSTAStructure.RCxSTA
    Public Shared SCpoi As ScadSTAStructure.PoiStructure
    Public Shared SCsta() As ScadSTAStructure.SCxSTA
    Public Shared RPpoi As ScadSTAStructure.PoiStructure
    Public Shared RPsta() As ScadSTAStructure.RCxSTA
    Public Shared SPpoi As ScadSTAStructure.PoiStructure
    Public Shared SPsta() As ScadSTAStructure.SCxSTA

    Public Shared GGGpoi As ScadSTAStructure.PoiStructure
    Public Shared GGGsta() As ScadSTAStructure.RGxSTA
    Public Shared CGGpoi As ScadSTAStructure.PoiStructure
    Public Shared CGGsta() As ScadSTAStructure.RGxSTA
    Public Shared FGGpoi As ScadSTAStructure.PoiStructure
    Public Shared FGGsta() As ScadSTAStructure.RGxSTA
    Public Shared CFGpoi As ScadSTAStructure.PoiStructure
    Public Shared CFGsta() As ScadSTAStructure.RGxSTA
    Public Shared SGGpoi As ScadSTAStructure.PoiStructure
    Public Shared SGGsta() As ScadSTAStructure.SGxSTA
    Public Shared SCGpoi As ScadSTAStructure.PoiStructure
    Public Shared SCGsta() As ScadSTAStructure.SGxSTA
    Public Shared BBBpoi As ScadSTAStructure.PoiStructure
    Public Shared BBBsta() As ScadSTAStructure.RGxSTA
    Public Shared CBBpoi As ScadSTAStructure.PoiStructure
    Public Shared CBBsta() As ScadSTAStructure.RGxSTA
    Public Shared FBBpoi As ScadSTAStructure.PoiStructure
    Public Shared FBBsta() As ScadSTAStructure.RGxSTA
    Public Shared CFBpoi As ScadSTAStructure.PoiStructure
    Public Shared CFBsta() As ScadSTAStructure.RGxSTA
    Public Shared SBBpoi As ScadSTAStructure.PoiStructure
    Public Shared SBBsta() As ScadSTAStructure.SGxSTA
    Public Shared SCBpoi As ScadSTAStructure.PoiStructure
    Public Shared SCBsta() As ScadSTAStructure.SGxSTA
    Public Shared SLBpoi As ScadSTAStructure.PoiStructure
    Public Shared SLBsta() As ScadSTAStructure.SLxSTA
    Public Shared VOIDpoi As ScadSTAStructure.PoiStructure
    Public Shared VOIDsta() As ScadSTAStructure.VOIDxSTA

    Public Shared WWWpoi As ScadSTAStructure.PoiStructure
    Public Shared WWWsta() As ScadSTAStructure.WWxSTA
    Public Shared BWWpoi As ScadSTAStructure.PoiStructure
    Public Shared BWWsta() As ScadSTAStructure.BWxSTA
    Public Shared KKKpoi As ScadSTAStructure.PoiStructure
    Public Shared KKKsta() As ScadSTAStructure.KKxSTA
    ''' <summary>
    ''' Init does not reset the VBRA, BRAC or YUKA section pairs, unlike the pairs above them.
    ''' </summary>
    Public Shared VBRApoi As ScadSTAStructure.PoiStructure
    Public Shared VBRAsta() As ScadSTAStructure.VBRAxSTA
    Public Shared BRACpoi As ScadSTAStructure.PoiStructure
    Public Shared BRACsta() As ScadSTAStructure.BRACxSTA   'ver4.0.0.3以降
    Public Shared YUKApoi As ScadSTAStructure.PoiStructure
    Public Shared YUKAsta() As ScadSTAStructure.YUKAxSTA

    '*************************************************************************
    '   配置グループ（ＨＡＩ）
    '*************************************************************************
    '建物基本データ
    Public Shared MSParam As ScadHAIStructure.MSParamStructure           'モデル設計パラメータ

    ''' <summary>
    ''' Init resets none of the single placement structures from FFH down to KABEH, nor MSParam.
    ''' </summary>
    Public Shared FFH As ScadHAIStructure.FFxHAITI               'FF梁(複数階)
    Public Shared FFF As ScadHAIStructure.FFxFUKASHI             'FF梁付属節点

    ''' <summary>
    ''' Three-dimensional. Init reallocates it as FFhai(0,0,0), a single element, discarding all
    ''' previous placements.
    ''' </summary>
    Public Shared FFhai(,,) As ScadHAIStructure.FFxHAITI       'FF梁(単独選択)
    Public Shared FFfks(,,) As ScadHAIStructure.FFxFUKASHI     'FF梁付属節点

    Public Shared RCH As ScadHAIStructure.RCxHAITI
    Public Shared RCF As ScadHAIStructure.RCxFUKASHI
    Public Shared FCCH As ScadHAIStructure.FCCxHAITI

    Public Shared RPH As ScadHAIStructure.PPxHAITI
    Public Shared SCH As ScadHAIStructure.SCxHAITI
    Public Shared SCJ As ScadHAIStructure.SCxJOINT
    Public Shared SPH As ScadHAIStructure.PPxHAITI

    Public Shared RGH As ScadHAIStructure.RGxHAITI
    Public Shared RGF As ScadHAIStructure.RGxFUKASHI

    '片持梁用
    Public Shared GGTH As ScadHAIStructure.GGTxHAITI

    Public Shared SGH As ScadHAIStructure.SGxHAITI
    Public Shared SGJ As ScadHAIStructure.SGxJOINT

    Public Shared KOBAH As ScadHAIStructure.KOBAxHAITI
    Public Shared SLABH As ScadHAIStructure.SLABxHAITI
    Public Shared YUKAH As ScadHAIStructure.YUKAxHAITI

    Public Shared WWH As ScadHAIStructure.WWxHAITI
    Public Shared WWF As ScadHAIStructure.WWxFUKASHI
    Public Shared WWTH As ScadHAIStructure.WWTxHAITI

    '無筋梁
    Public Shared XWH As ScadHAIStructure.XWxHAITI

    Public Shared VBRAH As ScadHAIStructure.VBRAxHAITI
    Public Shared VVTH As ScadHAIStructure.VVTxHAITI
    Public Shared HBRA As ScadHAIStructure.HBRAxHAITI

    Public Shared KABEH As ScadHAIStructure.KABExHAITI

    'ＨＡＩ グループ
    Public Shared RChai(,,) As ScadHAIStructure.RCxHAITI          'パラメータ(複数階/単独)
    Public Shared RCfks(,,) As ScadHAIStructure.RCxFUKASHI        'パラメータ(複数階/単独)

    ''' <summary>
    ''' FCChai is two-dimensional, while RChai and RCfks are three-dimensional. Init reallocates
    ''' RChai and RCfks but not FCChai.
    ''' </summary>
    Public Shared FCChai(,) As ScadHAIStructure.FCCxHAITI        'パラメータ(複数階/単独)

    Public Shared SChai(,,) As ScadHAIStructure.SCxHAITI
    Public Shared SCjoi(,,) As ScadHAIStructure.SCxJOINT
    Public Shared PPhai(,) As ScadHAIStructure.PPxHAITI
    ''' <summary>
    ''' Init reallocates PPnum together with PPhai, each to a single element.
    ''' </summary>
    Public Shared PPnum() As Integer

    ''' <summary>
    ''' Four-dimensional, like RGfks, SGhai, SGjoi, WWhai, WWfks, VBRAhai and KABEhai. Init
    ''' reallocates the RG, SG and WW sets to all-zero bounds.
    ''' </summary>
    Public Shared RGhai(,,,) As ScadHAIStructure.RGxHAITI          'パラメータ(複数階/単独)
    Public Shared RGfks(,,,) As ScadHAIStructure.RGxFUKASHI        'パラメータ(複数階/単独)

    ''' <summary>
    ''' Init reallocates neither GGThai nor GGTnum.
    ''' </summary>
    Public Shared GGThai(,) As ScadHAIStructure.GGTxHAITI        'パラメータ(複数階/単独)
    Public Shared GGTnum() As Integer

    Public Shared SGhai(,,,) As ScadHAIStructure.SGxHAITI
    Public Shared SGjoi(,,,) As ScadHAIStructure.SGxJOINT

    ''' <summary>
    ''' Init reallocates the KOBA and SLAB hai/num pairs together, each to one element.
    ''' </summary>
    Public Shared KOBAhai(,) As ScadHAIStructure.KOBAxHAITI
    Public Shared KOBAnum() As Integer
    Public Shared SLABhai(,) As ScadHAIStructure.SLABxHAITI   'SLABmei(SLABnum)
    Public Shared SLABnum() As Integer

    Public Shared WWhai(,,,) As ScadHAIStructure.WWxHAITI          'パラメータ(複数階/単独)
    Public Shared WWfks(,,,) As ScadHAIStructure.WWxFUKASHI        'パラメータ(複数階/単独)

    ''' <summary>
    ''' Init does not reallocate WWThai, VBRAhai, VVThai, HBRAhai, YUKAhai, KABEhai or their num
    ''' arrays.
    ''' </summary>
    Public Shared WWThai(,) As ScadHAIStructure.WWTxHAITI        'パラメータ(複数階/単独)
    Public Shared WWTnum() As Integer

    Public Shared XWhai(,) As ScadHAIStructure.XWxHAITI          'パラメータ(複数階/単独)
    Public Shared XWnum() As Integer         'XWxmei(XWxnum)

    Public Shared VBRAhai(,,,) As ScadHAIStructure.VBRAxHAITI    'パラメータ(複数階/単独)
    Public Shared VBRAnum() As Integer
    Public Shared VVThai(,) As ScadHAIStructure.VVTxHAITI        'パラメータ(複数階/単独)
    Public Shared VVTnum() As Integer
    Public Shared HBRAhai(,) As ScadHAIStructure.HBRAxHAITI    'パラメータ(複数階/単独)
    Public Shared HBRAnum() As Integer

    Public Shared YUKAhai(,,) As ScadHAIStructure.YUKAxHAITI    'パラメータ(複数階/単独)

    Public Shared KABEhai(,,,) As ScadHAIStructure.KABExHAITI    'パラメータ(複数階/単独)

    '通り芯情報格納変数
    Public Shared PPhaiInfo() As ScadHAIStructure.KORECxHAITI               '基礎小梁芯情報
    ''' <summary>
    ''' Init reallocates XWnum and KOBAnum but none of these Info arrays. Keeping their lengths
    ''' equal to the matching counts therefore depends on the code that fills them.
    ''' </summary>
    Public Shared XWhaiInfo() As ScadHAIStructure.KORECxHAITI               '無筋梁芯情報 配列数はXWnumと同数
    Public Shared KOBhaiInfo() As ScadHAIStructure.KORECxHAITI              '小梁芯情報  配列数はKOBAnumと同数
    Public Shared SLBhaiInfo() As ScadHAIStructure.KORECxHAITI              '片持小梁情報 配列数はSLBsta(i)と同数
    Public Shared HBRAhaiInfo() As ScadHAIStructure.KORECxHAITI             '方杖情報　   配列数はHBRAnum(i)と同数
    Public Shared GGThaiInfo() As ScadHAIStructure.KORECxHAITI              '片持梁情報   配列数はGGTnum(i)と同数
    Public Shared WWThaiInfo() As ScadHAIStructure.KORECxHAITI              '境界梁情報
    Public Shared VVThaiInfo() As ScadHAIStructure.KORECxHAITI              '境界下梁情報


    '*****************************************************************************
    '*                                                                           *
    '*                   主筋登録用データ作成関連                                *
    '*                                                                           *
    '*****************************************************************************
    Public Shared PolygonArrayNew() As ScadPolyStructure.Polygon3DStructure      'ポリゴンデータ（一般図用：平面４頂点(Z=const)）

    ''' <summary>
    ''' Each count is the upper bound that Init uses for its Detail array. The Kis and Kui counts
    ''' and arrays are not reset by Init.
    ''' </summary>
    Public Shared Detail3DArrayNewNum_Col As Integer
    Public Shared Detail3DArrayNewNum_Gir As Integer
    Public Shared Detail3DArrayNewNum_Kis As Integer
    Public Shared Detail3DArrayNewNum_Kui As Integer
    Public Shared Detail3DArrayNew_Col() As ScadPolyStructure.srDetail3D2Structure 'サイコロ1個1構造体
    Public Shared Detail3DArrayNew_Gir() As ScadPolyStructure.srDetail3D2Structure
    Public Shared Detail3DArrayNew_Kis() As ScadPolyStructure.Detail3D_KisoKuiStructure
    Public Shared Detail3DArrayNew_Kui() As ScadPolyStructure.Detail3D_KisoKuiStructure

    ''' <summary>
    ''' RebarMATList is the element type used here; this array is not reset by Init.
    ''' </summary>
    Public Shared MaterialArray_Rebar_Floor() As RebarMATList '階の重複の確認用 鉄筋の生成に使用

    Public Shared MaterialArray_Conc() As MaterialStructure.ConcStructure
    Public Shared MaterialArray_Rebar() As MaterialStructure.RebarStructure
    Public Shared MaterialArray_Steel() As MaterialStructure.SteelStructure
    ''' <summary>
    ''' Init resets none of these material arrays or their counts.
    ''' </summary>
    Public Shared MaterialArrayNum_Conc As Integer
    Public Shared MaterialArrayNum_Rebar As Integer
    Public Shared MaterialArrayNum_Steel As Integer
    Public Shared MaterialArray_RebarStrs() As String

    Public Shared RebaCeaterMode As Integer
    '配筋コンバート範囲指定用
    Public Shared ConvTekinXs As Integer
    Public Shared ConvTekinXe As Integer
    Public Shared ConvTekinYs As Integer
    Public Shared ConvTekinYe As Integer
    Public Shared ConvTekinZs As Integer
    Public Shared ConvTekinZe As Integer
    Public Shared ConvTekin_YN As Integer

    '配筋コンバート対象選択用
    Public Shared Chk_RebarCol As Boolean
    Public Shared Chk_RebarGir As Boolean
    Public Shared Chk_RebarObi As Boolean
    Public Shared Chk_RebarAba As Boolean
    Public Shared Chk_RebarKis As Boolean
    Public Shared Chk_RebarKui As Boolean
    Public Shared Chk_RebarH_G As Boolean
    Public Shared Chk_RebarH_A As Boolean
    ''' <summary>
    ''' These Boolean flags start as False when the class is first used; Init never changes them.
    ''' </summary>
    Public Shared ConvAllRebar As Boolean
    Public Shared ConvRebar As Boolean
    Public Shared ConvSumupFlag As Boolean

    Public Shared OriSetFlg As Boolean
    Public Shared SetOriX As Double
    Public Shared SetOriY As Double

    ''' <summary>
    ''' These initializers run once, when the class is first used. Init does not reset PinAkiSunpo
    ''' or AddFloorNum, so a later conversion sees the values an earlier one set.
    ''' </summary>
    Public Shared PinAkiSunpo As Short = 0
    Public Shared GShukinGRP As Byte
    Public Shared AddFloorNum As Byte = 0

    ''' <summary>
    ''' Starts as True rather than the Boolean default, and Init leaves it unchanged.
    ''' </summary>
    Public Shared ConvAllSkeleton As Boolean = True

    Public Shared Sub Init()    'コンバート前にデータの初期化を行う

        '建物基本データの初期化
        JobName = GetSetting(Program.apn, "SSC Setting", "JobName", "")
        JobPath = GetSetting(Program.apn, "SSC Setting", "JobPath", "")
        Nspx = 0
        Nspy = 0
        Nspz = 0
        KijyunKAI = 0
        KijyunGL = 0
        NearDist = 0
        Z0level = 0.0#
        TekkotuKoho = ""
        TekkotuHariTosi = ""
        PlateNutUse = 0

        ' 1.79769313486231E+308 is close to the largest finite Double. Any real coordinate is
        ' smaller than the starting Min values and larger than the starting Max values.
        ModelMinX = 1.79769313486231E+308
        ModelMaxX = -1.79769313486231E+308
        ModelMinY = 1.79769313486231E+308
        ModelMaxY = -1.79769313486231E+308
        ModelMinZ = 1.79769313486231E+308
        ModelMaxZ = -1.79769313486231E+308
        ModelAreaX = 0.0#
        ModelAreaY = 0.0#
        ModelAreaZ = 0.0#

        'KEI001
        KEI001.Initialize()
        ' KEI002 and BasicGrid are reset here too, but Tjiku, Tmove and Tnam are not.
        KEI002.Initialize()
        BasicGrid.Initialize()

        'FF
        FFpoi.Initialize()
        ' ReDim without Preserve discards the old contents. An upper bound of 0 leaves exactly one
        ' element, at index 0.
        ReDim FFsta(0)
        ReDim KUIsta(0)
        ReDim FFhai(0, 0, 0)
        ReDim FFfks(0, 0, 0)

        'RC
        RCS.Initialize()
        RCpoi.Initialize()
        ReDim RCsta(0)
        ' ReDim leaves element 0 at its default value; calling the structure's Initialize on it
        ' sets it up as well.
        RCsta(0).Initialize()
        ReDim FCCsta(0)
        FCCsta(0).Initialize()
        ReDim RChai(0, 0, 0)
        ReDim RCfks(0, 0, 0)

        'S
        SCS.Initialize()
        SCpoi.Initialize()
        ReDim SCsta(0)
        SCsta(0).Initialize()
        ReDim SChai(0, 0, 0)
        ReDim SCjoi(0, 0, 0)
        RPpoi.Initialize()
        ReDim RPsta(0)
        RPsta(0).Initialize()
        SPpoi.Initialize()
        ReDim SPsta(0)
        SPsta(0).Initialize()
        ' PPhai and PPnum are cleared here, in the S block, next to RP and SP.
        ReDim PPhai(0, 0)
        ReDim PPnum(0)

        'RG
        RGS.Initialize()
        GGGpoi.Initialize()
        ReDim GGGsta(0)
        GGGsta(0).Initialize()
        CGGpoi.Initialize()
        ReDim CGGsta(0)
        CGGsta(0).Initialize()
        FGGpoi.Initialize()
        ReDim FGGsta(0)
        FGGsta(0).Initialize()
        CFGpoi.Initialize()
        ReDim CFGsta(0)
        CFGsta(0).Initialize()
        SGGpoi.Initialize()
        ' Unlike the neighbouring groups, element 0 of SGGsta and SCGsta gets no Initialize call
        ' and stays at the default ReDim produced.
        ReDim SGGsta(0)
        SCGpoi.Initialize()
        ReDim SCGsta(0)
        ' Each bound is 0, so these four-dimensional arrays shrink to a single element.
        ReDim RGhai(0, 0, 0, 0)
        ReDim RGfks(0, 0, 0, 0)
        ReDim SGhai(0, 0, 0, 0)
        ReDim SGjoi(0, 0, 0, 0)
        BBBpoi.Initialize()
        ReDim BBBsta(0)
        BBBsta(0).Initialize()
        CBBpoi.Initialize()
        ReDim CBBsta(0)
        CBBsta(0).Initialize()
        FBBpoi.Initialize()
        ReDim FBBsta(0)
        FBBsta(0).Initialize()
        CFBpoi.Initialize()
        ReDim CFBsta(0)
        CFBsta(0).Initialize()
        ReDim KOBAhai(0, 0)
        ReDim KOBAnum(0)
        ' The slab section pair, the VOID pair and the SLAB placement arrays are cleared here in
        ' the RG block.
        SLBpoi.Initialize()
        ReDim SLBsta(0)
        SLBsta(0).Initialize()
        VOIDpoi.Initialize()
        ReDim VOIDsta(0)
        VOIDsta(0).Initialize()
        ReDim SLABhai(0, 0)
        ReDim SLABnum(0)

        'WW
        WWWpoi.Initialize()
        ReDim WWWsta(0)
        WWWsta(0).Initialize()
        BWWpoi.Initialize()
        ReDim BWWsta(0)
        BWWsta(0).Initialize()
        KKKpoi.Initialize()
        ReDim KKKsta(0)
        KKKsta(0).Initialize()
        ReDim WWhai(0, 0, 0, 0)
        ReDim WWfks(0, 0, 0, 0)
        ReDim XWhai(0, 0)
        ReDim XWnum(0)

        ' The counter is zeroed before it is used as the bound, so PolygonArrayNew has exactly one
        ' slot (index 0) after Init.
        Polygon3DArrayNewNum = 0
        ReDim PolygonArrayNew(Polygon3DArrayNewNum)

        ' The Col and Gir detail arrays follow the same counter-then-ReDim pattern, each ending
        ' with one slot at index 0.
        Detail3DArrayNewNum_Col = 0
        ReDim Detail3DArrayNew_Col(Detail3DArrayNewNum_Col)  'サイコロ
        Detail3DArrayNewNum_Gir = 0
        ReDim Detail3DArrayNew_Gir(Detail3DArrayNewNum_Gir)  'サイコロ

    End Sub

End Class
End Namespace
