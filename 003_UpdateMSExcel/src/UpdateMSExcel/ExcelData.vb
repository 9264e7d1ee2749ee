' Keeps, as shared members of one class, the string keys used to look up fields for RC and steel
' columns, RC and steel girders, slabs, walls, grids and floors. It also holds shared dictionaries
' that pair such keys with integers, plus nested lookups of records typed RCxSTA, SCxSTA and so
' on. Nothing is created here: every dictionary field starts as Nothing and must be assigned
' before use, including before either Add method runs. The two Add methods fill the floor lookups
' in opposite directions, and both skip a key already present, so the first value registered for a
' key wins.
Imports UpdateMSExcel.ScadSTAStructure

Namespace UpdateMSExcel
Public Class ExcelData
    '列の設定
    Public Const RCS_TFUTO As String = "TOP_D_reinforcement_main"
    Public Const RCS_THOSO As String = "TOP_D_reinforcement_2nd_main"
    Public Const RCS_TRNamesShukinC1 As String = "TOP_strength_reinforcement_main"
    Public Const RCS_TRNamesShukinC2 As String = "TOP_strength_reinforcement_2nd_main"
    ''' <summary>
    ''' The eight count keys run main, 2nd main for X 1st, X 2nd, Y 1st, then Y 2nd, so the suffix 0
    ''' to 7 follows that order; for example RCS_TOP5 is the 2nd main count in Y, 1st layer.
    ''' </summary>
    Public Const RCS_TOP0 As String = "TOP_count_main_X_1st"
    Public Const RCS_TOP1 As String = "TOP_count_2nd_main_X_1st"
    Public Const RCS_TOP2 As String = "TOP_count_main_X_2nd"
    Public Const RCS_TOP3 As String = "TOP_count_2nd_main_X_2nd"
    Public Const RCS_TOP4 As String = "TOP_count_main_Y_1st"
    Public Const RCS_TOP5 As String = "TOP_count_2nd_main_Y_1st"
    Public Const RCS_TOP6 As String = "TOP_count_main_Y_2nd"
    Public Const RCS_TOP7 As String = "TOP_count_2nd_main_Y_2nd"
    Public Const RCS_THKEI As String = "TOP_D_reinforcement_band"
    Public Const RCS_TRNamesObiAbaraC As String = "TOP_strength_reinforcement_band"
    Public Const RCS_THPIT As String = "TOP_pitch_band"
    Public Const RCS_THoopCountX As String = "TOP_count_band_dir_X"
    Public Const RCS_THoopCountY As String = "TOP_count_band_dir_Y"
    Public Const RCS_TSFUTO As String = "TOP_D_reinforcement_axial"
    Public Const RCS_TSHOSO As String = "TOP_D_reinforcement_2nd_axial"
    ''' <summary>
    ''' RCS_TSIN0 to RCS_TSIN3 alternate main and 2nd, X before Y, so RCS_TSIN2 is the main axial
    ''' count in Y.
    ''' </summary>
    Public Const RCS_TSIN0 As String = "TOP_count_axial_X"
    Public Const RCS_TSIN1 As String = "TOP_count_2nd_axial_X"
    Public Const RCS_TSIN2 As String = "TOP_count_axial_Y"
    Public Const RCS_TSIN3 As String = "TOP_count_2nd_axial_Y"
    Public Const RCS_TDsx As String = "TOP_depth_cover_axial_X"
    Public Const RCS_TDsy As String = "TOP_depth_cover_axial_Y"
    '下端筋
    Public Const RCS_BFUTO As String = "BASE_D_reinforcement_main"
    Public Const RCS_BHOSO As String = "BASE_D_reinforcement_2nd_main"
    Public Const RCS_BRNamesShukinC1 As String = "BASE_strength_reinforcement_main"
    Public Const RCS_BRNamesShukinC2 As String = "BASE_strength_reinforcement_2nd_main"
    Public Const RCS_BOP0 As String = "BASE_count_main_X_1st"
    Public Const RCS_BOP1 As String = "BASE_count_2nd_main_X_1st"
    Public Const RCS_BOP2 As String = "BASE_count_main_X_2nd"
    Public Const RCS_BOP3 As String = "BASE_count_2nd_main_X_2nd"
    Public Const RCS_BOP4 As String = "BASE_count_main_Y_1st"
    Public Const RCS_BOP5 As String = "BASE_count_2nd_main_Y_1st"
    Public Const RCS_BOP6 As String = "BASE_count_main_Y_2nd"
    Public Const RCS_BOP7 As String = "BASE_count_2nd_main_Y_2nd"
    Public Const RCS_BHKEI As String = "BASE_D_reinforcement_band"
    Public Const RCS_BRNamesObiAbaraC As String = "BASE_strength_reinforcement_band"
    Public Const RCS_BHPIT As String = "BASE_pitch_band"
    Public Const RCS_BHoopCountX As String = "BASE_count_band_dir_X"
    Public Const RCS_BHoopCountY As String = "BASE_count_band_dir_Y"
    Public Const RCS_BSFUTO As String = "BASE_D_reinforcement_axial"
    Public Const RCS_BSHOSO As String = "BASE_D_reinforcement_2nd_axial"
    Public Const RCS_BSIN0 As String = "BASE_count_axial_X"
    Public Const RCS_BSIN1 As String = "BASE_count_2nd_axial_X"
    Public Const RCS_BSIN2 As String = "BASE_count_axial_Y"
    Public Const RCS_BSIN3 As String = "BASE_count_2nd_axial_Y"
    Public Const RCS_BDsx As String = "BASE_depth_cover_axial_X"
    Public Const RCS_BDsy As String = "BASE_depth_cover_axial_Y"
    ''' <summary>
    ''' Shared and never created here, so it is Nothing until assigned; the RCS_ constants above are
    ''' the string keys it pairs with integers.
    ''' </summary>
    Public Shared RCS_Dictionary As Dictionary(Of String, Integer)

    '鉄骨柱
    Public Const SCS_Top_Typey As String = "Top_Typey"
    Public Const SCS_Top_Typex As String = "Top_Typex"
    Public Const SCS_Top_Materialy As String = "Top_Materialy"
    Public Const SCS_Top_Materialx As String = "Top_Materialx"
    Public Const SCS_Top_By As String = "Top_By"
    Public Const SCS_Top_Hy As String = "Top_Hy"
    Public Const SCS_Top_twy As String = "Top_twy"
    Public Const SCS_Top_tfy As String = "Top_tfy"
    Public Const SCS_Top_ry As String = "Top_ry"
    Public Const SCS_Top_Bx As String = "Top_Bx"
    Public Const SCS_Top_Hx As String = "Top_Hx"
    Public Const SCS_Top_twx As String = "Top_twx"
    Public Const SCS_Top_tfx As String = "Top_tfx"
    Public Const SCS_Top_rx As String = "Top_rx"
    Public Const SCS_BASE_Typey As String = "BASE_Typey"
    Public Const SCS_BASE_Typex As String = "BASE_Typex"
    Public Const SCS_BASE_Materialy As String = "BASE_Materialy"
    Public Const SCS_BASE_Materialx As String = "BASE_Materialx"
    Public Const SCS_BASE_By As String = "BASE_By"
    Public Const SCS_BASE_Hy As String = "BASE_Hy"
    Public Const SCS_BASE_twy As String = "BASE_twy"
    Public Const SCS_BASE_tfy As String = "BASE_tfy"
    Public Const SCS_BASE_ry As String = "BASE_ry"
    Public Const SCS_BASE_Bx As String = "BASE_Bx"
    Public Const SCS_BASE_Hx As String = "BASE_Hx"
    Public Const SCS_BASE_twx As String = "BASE_twx"
    Public Const SCS_BASE_tfx As String = "BASE_tfx"
    Public Const SCS_BASE_rx As String = "BASE_rx"
    ''' <summary>
    ''' SCS_FC and SGS_FC both hold "FC", while the shared FC constant holds "strength_concrete", so
    ''' the concrete strength key text differs between the steel groups and the other keys.
    ''' </summary>
    Public Const SCS_FC As String = "FC"
    Public Shared SCS_Dictionary As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Column, girder, slab and wall lookups share the String to Integer shape and, like the rest,
    ''' are Nothing until assigned.
    ''' </summary>
    Public Shared Column_Dictionary As Dictionary(Of String, Integer)
    Public Shared Girder_Dictionary As Dictionary(Of String, Integer)
    Public Shared Slab_Dictionary As Dictionary(Of String, Integer)
    Public Shared Wall_Dictionary As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Start and end keys in X and Y; each value equals its constant name.
    ''' </summary>
    Public Const Grid_Start_X As String = "Grid_Start_X"
    Public Const Grid_Start_Y As String = "Grid_Start_Y"
    Public Const Grid_End_X As String = "Grid_End_X"
    Public Const Grid_End_Y As String = "Grid_End_Y"
    Public Const FC As String = "strength_concrete"
    Public Const ID As String = "ID"
    ''' <summary>
    ''' From here the key texts are Japanese headers, so a lookup matches only when the source text
    ''' is identical, including the parentheses, equals signs and slashes.
    ''' </summary>
    Public Const FloorIndex As String = "フロアインデックス"
    ''' <summary>
    ''' The column variant lists 0, 3 and 2 in its text, while the girder and slab variants list
    ''' only 0 and 2; those two hold identical strings.
    ''' </summary>
    Public Const KumitatehouIndex_Column As String = "組み立て法(0=矩形/3=円形/2=断面形状)"
    Public Const KumitatehouIndex_Girder As String = "組み立て法(0=矩形/2=断面形状)"
    Public Const KumitatehouIndex_Slab As String = "組み立て法(0=矩形/2=断面形状)"
    Public Const ProfileIndex As String = "断面形状インデックス"
    Public Const Width_Column As String = "躯体寸法1"
    Public Const Height_Column As String = "躯体寸法2あるいは直径"
    Public Const Width_Girder As String = "幅"
    Public Const Height_Girder As String = "梁高さ"
    Public Const Slab_thick As String = "スラブ厚さ"
    Public Const Wall_thick As String = "壁厚さ"
    ''' <summary>
    ''' Maps an integer to a name, the reverse direction of Floor_Dictionary_Kai;
    ''' AddFloorName_Dictionary fills it.
    ''' </summary>
    Public Shared FloorName_Dictionary As Dictionary(Of Integer, String)
    Public Shared Floor_Dictionary_Kai As Dictionary(Of String, Integer)
    ''' <summary>
    ''' ProfileName_Dictionary and NewProfileName_Dictionary share the name to integer shape and,
    ''' like the others, must be assigned before any lookup.
    ''' </summary>
    Public Shared ProfileName_Dictionary As Dictionary(Of String, Integer)
    Public Shared NewProfileName_Dictionary As Dictionary(Of String, Integer)
    ''' <summary>
    ''' A shared Integer, so it starts at 0 and any change is seen by every user of the class.
    ''' </summary>
    Public Shared NewProfileIndex As Integer
    ''' <summary>
    ''' Each SS3Datas_ field is a two-level lookup, outer string key to an inner dictionary of
    ''' string to record, so reading one record takes two keys and the outer key must exist before
    ''' the inner one can be reached.
    ''' </summary>
    Public Shared SS3Datas_Column_RC As Dictionary(Of String, Dictionary(Of String, RCxSTA))
    Public Shared SS3Datas_Column_S As Dictionary(Of String, Dictionary(Of String, SCxSTA))
    Public Shared SS3Datas_Girder_RC As Dictionary(Of String, Dictionary(Of String, RGxSTA))
    Public Shared SS3Datas_Girder_S As Dictionary(Of String, Dictionary(Of String, SGxSTA))
    Public Shared SS3Datas_Wall As Dictionary(Of String, Dictionary(Of String, WWxSTA))
    Public Shared SS3Datas_BWall As Dictionary(Of String, Dictionary(Of String, BWxSTA))
    Public Shared SS3Datas_Slab As Dictionary(Of String, Dictionary(Of String, SLxSTA))
    Public Shared SS3Datas_VSlab As Dictionary(Of String, Dictionary(Of String, VOIDxSTA))
    Public Shared SS3Datas_VBrace As Dictionary(Of String, Dictionary(Of String, VBRAxSTA))
    ''' <summary>
    ''' The three grid fields map one string straight to another string rather than to a nested
    ''' dictionary.
    ''' </summary>
    Public Shared SS3Datas_Column_Grid As Dictionary(Of String, String)
    Public Shared SS3Datas_Girder_Grid As Dictionary(Of String, String)
    Public Shared SS3Datas_Wall_Grid As Dictionary(Of String, String)


#Region "RCGirder"

    ''' <summary>
    ''' Girder keys come in three blocks, START_, CENTER_ and END_, each with the same twenty
    ''' suffixes, so only the prefix tells the blocks apart.
    ''' </summary>
    Public Const RGS_StbSectionNum_Beam As String = "StbSectionNum_Beam"

    ''' <summary>
    ''' Bar diameter and strength keys for main and 2nd bars open each block, ahead of the counts.
    ''' </summary>
    Public Const RGS_START_D_reinforcement_main As String = "START_D_reinforcement_main"
    Public Const RGS_START_D_reinforcement_2nd_main As String = "START_D_reinforcement_2nd_main"
    Public Const RGS_START_strength_reinforcement_main As String = "START_strength_reinforcement_main"
    Public Const RGS_START_strength_reinforcement_2nd_main As String = "START_strength_reinforcement_2nd_main"
    ''' <summary>
    ''' Top and bottom counts each cover three layers with main and 2nd alternating, giving twelve
    ''' count keys per block.
    ''' </summary>
    Public Const RGS_START_count_main_top_1st As String = "START_count_main_top_1st"       '上端第1段筋本数
    Public Const RGS_START_count_2nd_main_top_1st As String = "START_count_2nd_main_top_1st"   '上端第1段副筋本数
    Public Const RGS_START_count_main_top_2nd As String = "START_count_main_top_2nd"       '上端第2段筋本数
    Public Const RGS_START_count_2nd_main_top_2nd As String = "START_count_2nd_main_top_2nd"   '上端第2段副筋本数
    Public Const RGS_START_count_main_top_3rd As String = "START_count_main_top_3rd"       '上端第3段筋本数
    Public Const RGS_START_count_2nd_main_top_3rd As String = "START_count_2nd_main_top_3rd"   '上端第3段副筋本数
    Public Const RGS_START_count_main_bottom_1st As String = "START_count_main_bottom_1st"    '下端第1段筋本数
    Public Const RGS_START_count_2nd_main_bottom_1st As String = "START_count_2nd_main_bottom_1st"  '下端第1段副筋本数
    Public Const RGS_START_count_main_bottom_2nd As String = "START_count_main_bottom_2nd"    '下端第2段筋本数
    Public Const RGS_START_count_2nd_main_bottom_2nd As String = "START_count_2nd_main_bottom_2nd"  '下端第2段副筋本数
    Public Const RGS_START_count_main_bottom_3rd As String = "START_count_main_bottom_3rd"    '下端第3段筋本数
    Public Const RGS_START_count_2nd_main_bottom_3rd As String = "START_count_2nd_main_bottom_3rd"  '下端第3段副筋本数
    ''' <summary>
    ''' Four stirrup keys close each block: diameter, strength, pitch and count.
    ''' </summary>
    Public Const RGS_START_D_stirrup As String = "START_D_stirrup"                  '中子筋径
    Public Const RGS_START_strength_stirrup As String = "START_strength_stirrup"          '強度
    Public Const RGS_START_pitch_stirrup As String = "START_pitch_stirrup"             'ピッチ
    Public Const RGS_START_count_stirrup As String = "START_count_stirrup"             '指定筋本数

    Public Const RGS_CENTER_D_reinforcement_main As String = "CENTER_D_reinforcement_main"
    Public Const RGS_CENTER_D_reinforcement_2nd_main As String = "CENTER_D_reinforcement_2nd_main"
    Public Const RGS_CENTER_strength_reinforcement_main As String = "CENTER_strength_reinforcement_main"
    Public Const RGS_CENTER_strength_reinforcement_2nd_main As String = "CENTER_strength_reinforcement_2nd_main"
    Public Const RGS_CENTER_count_main_top_1st As String = "CENTER_count_main_top_1st"       '上端第1段筋本数
    Public Const RGS_CENTER_count_2nd_main_top_1st As String = "CENTER_count_2nd_main_top_1st"   '上端第1段副筋本数
    Public Const RGS_CENTER_count_main_top_2nd As String = "CENTER_count_main_top_2nd"       '上端第2段筋本数
    Public Const RGS_CENTER_count_2nd_main_top_2nd As String = "CENTER_count_2nd_main_top_2nd"   '上端第2段副筋本数
    Public Const RGS_CENTER_count_main_top_3rd As String = "CENTER_count_main_top_3rd"       '上端第3段筋本数
    Public Const RGS_CENTER_count_2nd_main_top_3rd As String = "CENTER_count_2nd_main_top_3rd"   '上端第3段副筋本数
    Public Const RGS_CENTER_count_main_bottom_1st As String = "CENTER_count_main_bottom_1st"    '下端第1段筋本数
    Public Const RGS_CENTER_count_2nd_main_bottom_1st As String = "CENTER_count_2nd_main_bottom_1st"  '下端第1段副筋本数
    Public Const RGS_CENTER_count_main_bottom_2nd As String = "CENTER_count_main_bottom_2nd"    '下端第2段筋本数
    Public Const RGS_CENTER_count_2nd_main_bottom_2nd As String = "CENTER_count_2nd_main_bottom_2nd"  '下端第2段副筋本数
    Public Const RGS_CENTER_count_main_bottom_3rd As String = "CENTER_count_main_bottom_3rd"    '下端第3段筋本数
    Public Const RGS_CENTER_count_2nd_main_bottom_3rd As String = "CENTER_count_2nd_main_bottom_3rd"  '下端第3段副筋本数
    Public Const RGS_CENTER_D_stirrup As String = "CENTER_D_stirrup"                  '中子筋径
    Public Const RGS_CENTER_strength_stirrup As String = "CENTER_strength_stirrup"          '強度
    Public Const RGS_CENTER_pitch_stirrup As String = "CENTER_pitch_stirrup"             'ピッチ
    Public Const RGS_CENTER_count_stirrup As String = "CENTER_count_stirrup"             '指定筋本数

    Public Const RGS_END_D_reinforcement_main As String = "END_D_reinforcement_main"
    Public Const RGS_END_D_reinforcement_2nd_main As String = "END_D_reinforcement_2nd_main"
    Public Const RGS_END_strength_reinforcement_main As String = "END_strength_reinforcement_main"
    Public Const RGS_END_strength_reinforcement_2nd_main As String = "END_strength_reinforcement_2nd_main"
    Public Const RGS_END_count_main_top_1st As String = "END_count_main_top_1st"       '上端第1段筋本数
    Public Const RGS_END_count_2nd_main_top_1st As String = "END_count_2nd_main_top_1st"   '上端第1段副筋本数
    Public Const RGS_END_count_main_top_2nd As String = "END_count_main_top_2nd"       '上端第2段筋本数
    Public Const RGS_END_count_2nd_main_top_2nd As String = "END_count_2nd_main_top_2nd"   '上端第2段副筋本数
    Public Const RGS_END_count_main_top_3rd As String = "END_count_main_top_3rd"       '上端第3段筋本数
    Public Const RGS_END_count_2nd_main_top_3rd As String = "END_count_2nd_main_top_3rd"   '上端第3段副筋本数
    Public Const RGS_END_count_main_bottom_1st As String = "END_count_main_bottom_1st"    '下端第1段筋本数
    Public Const RGS_END_count_2nd_main_bottom_1st As String = "END_count_2nd_main_bottom_1st"  '下端第1段副筋本数
    Public Const RGS_END_count_main_bottom_2nd As String = "END_count_main_bottom_2nd"    '下端第2段筋本数
    Public Const RGS_END_count_2nd_main_bottom_2nd As String = "END_count_2nd_main_bottom_2nd"  '下端第2段副筋本数
    Public Const RGS_END_count_main_bottom_3rd As String = "END_count_main_bottom_3rd"    '下端第3段筋本数
    Public Const RGS_END_count_2nd_main_bottom_3rd As String = "END_count_2nd_main_bottom_3rd"  '下端第3段副筋本数
    Public Const RGS_END_D_stirrup As String = "END_D_stirrup"                  '中子筋径
    Public Const RGS_END_strength_stirrup As String = "END_strength_stirrup"          '強度
    Public Const RGS_END_pitch_stirrup As String = "END_pitch_stirrup"             'ピッチ
    Public Const RGS_END_count_stirrup As String = "END_count_stirrup"             '指定筋本数
    ''' <summary>
    ''' Holds integers for the RGS_ keys; Nothing until assigned, like every shared dictionary here.
    ''' </summary>
    Public Shared RGS_Dictionary As Dictionary(Of String, Integer)
#End Region
#Region "SteelGirder"
    '符号（種類）
    Public Const SGS_Type As String = "Type"
    '幅
    Public Const SGS_B As String = "B"
    '高さ
    Public Const SGS_H As String = "H"
    'ウェブ厚
    Public Const SGS_tw As String = "tw"
    'フランジ厚
    Public Const SGS_tf As String = "tf"
    '曲率半径
    Public Const SGS_r As String = "r"
    '材料番号
    Public Const SGS_Material As String = "Material"
    '左端の開先
    Public Const SGS_LAki As String = "LAki"
    '右端の開先
    Public Const SGS_RAki As String = "RAki"
    'コンクリートの材料強度
    Public Const SGS_FC As String = "FC"
    ''' <summary>
    ''' Pairs the SGS_ keys with integers; Nothing until assigned.
    ''' </summary>
    Public Shared SGS_Dictionary As Dictionary(Of String, Integer)
#End Region

    ''' <summary>
    ''' Adds str under col only when col is absent, so a repeated col keeps its first name and never
    ''' throws for a duplicate; for example ("1F", 3) then ("2F", 3) leaves 3 mapped to "1F". If
    ''' FloorName_Dictionary is still Nothing, the ContainsKey call raises NullReferenceException.
    ''' </summary>
    Public Shared Sub AddFloorName_Dictionary(str As String, col As Integer)
        If Not FloorName_Dictionary.ContainsKey(col) Then
            FloorName_Dictionary.Add(col, str)
        End If
    End Sub

    ''' <summary>
    ''' Same first-wins rule keyed the other way: ("1F", 3) then ("1F", 5) leaves "1F" at 3. Two
    ''' different names may share one col here, which FloorName_Dictionary's check would refuse for
    ''' the second name. A Nothing str makes ContainsKey throw ArgumentNullException.
    ''' </summary>
    Public Shared Sub AddFloor_Dictionary_Kai(str As String, col As Integer)
        If Not Floor_Dictionary_Kai.ContainsKey(str) Then
            Floor_Dictionary_Kai.Add(str, col)
        End If
    End Sub
End Class
End Namespace
