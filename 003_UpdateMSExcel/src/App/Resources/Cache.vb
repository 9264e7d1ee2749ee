' Holds program-wide lookup state as Shared members of one class: string constants used as exact
' field, column and caption keys, dictionaries that map names to row numbers, two-level tables of
' records, and plain name maps. None of the dictionaries is created here, so other code must
' assign each one before it is read, and before AddSpecialShape or AddMaterialName is called,
' since both methods call into a dictionary directly. Because every member is Shared, all callers
' work on one copy of this state for the life of the process. The two Add methods change it in
' place and keep the first value seen for each key.
Namespace App.Resources
''' <summary>
''' Every member is a Const or Shared, so callers reach them as Cache.Name and no instance is
''' needed.
''' </summary>
Public Class Cache

#Region "標準ファイル上の列挙子宣言"
    ''' <summary>
    ''' The TOP_ keys cover D, strength, per-direction counts for X and Y in a 1st and 2nd layer,
    ''' band D, strength, pitch and counts, and axial D, counts and cover depth. Each has a 2nd-main
    ''' or 2nd-axial partner where the name shows one.
    ''' </summary>
    Public Const TopDReinforcementMain As String = "TOP_D_reinforcement_main"
    Public Const TopDReinforcement2ndMain As String = "TOP_D_reinforcement_2nd_main"
    Public Const TopStrengthReinforcementMain As String = "TOP_strength_reinforcement_main"
    Public Const TopStrengthReinforcement2ndMain As String = "TOP_strength_reinforcement_2nd_main"
    Public Const TopCountMainX1st As String = "TOP_count_main_X_1st"
    Public Const TopCount2ndMainX1st As String = "TOP_count_2nd_main_X_1st"
    Public Const TopCountMainX2nd As String = "TOP_count_main_X_2nd"
    Public Const TopCount2ndMainX2nd As String = "TOP_count_2nd_main_X_2nd"
    Public Const TopCountMainY1st As String = "TOP_count_main_Y_1st"
    Public Const TopCount2ndMainY1st As String = "TOP_count_2nd_main_Y_1st"
    Public Const TopCountMainY2nd As String = "TOP_count_main_Y_2nd"
    Public Const TopCount2ndMainY2nd As String = "TOP_count_2nd_main_Y_2nd"
    Public Const TopDReinforcementBand As String = "TOP_D_reinforcement_band"
    Public Const TopStrengthReinforcementBand As String = "TOP_strength_reinforcement_band"
    Public Const TopPitchBand As String = "TOP_pitch_band"
    Public Const TopCountBandDirX As String = "TOP_count_band_dir_X"
    Public Const TopCountBandDirY As String = "TOP_count_band_dir_Y"
    Public Const TopDReinforcementAxial As String = "TOP_D_reinforcement_axial"
    Public Const TopDReinforcement2ndAxial As String = "TOP_D_reinforcement_2nd_axial"
    Public Const TopCountAxialX As String = "TOP_count_axial_X"
    Public Const TopCount2ndAxialX As String = "TOP_count_2nd_axial_X"
    Public Const TopCountAxialY As String = "TOP_count_axial_Y"
    Public Const TopCount2ndAxialY As String = "TOP_count_2nd_axial_Y"
    Public Const TopDepthCoverAxialX As String = "TOP_depth_cover_axial_X"
    Public Const TopDepthCoverAxialY As String = "TOP_depth_cover_axial_Y"
    ''' <summary>
    ''' The BASE_ set matches the TOP_ set above one-for-one and differs only in prefix. Code that
    ''' builds a key by swapping TOP_ for BASE_ finds an entry only while both sets keep the same
    ''' suffixes.
    ''' </summary>
    Public Const BaseDReinforcementMain As String = "BASE_D_reinforcement_main"
    Public Const BaseDReinforcement2ndMain As String = "BASE_D_reinforcement_2nd_main"
    Public Const BaseStrengthReinforcementMain As String = "BASE_strength_reinforcement_main"
    Public Const BaseStrengthReinforcement2ndMain As String = "BASE_strength_reinforcement_2nd_main"
    Public Const BaseCountMainX1st As String = "BASE_count_main_X_1st"
    Public Const BaseCount2ndMainX1st As String = "BASE_count_2nd_main_X_1st"
    Public Const BaseCountMainX2nd As String = "BASE_count_main_X_2nd"
    Public Const BaseCount2ndMainX2nd As String = "BASE_count_2nd_main_X_2nd"
    Public Const BaseCountMainY1st As String = "BASE_count_main_Y_1st"
    Public Const BaseCount2ndMainY1st As String = "BASE_count_2nd_main_Y_1st"
    Public Const BaseCountMainY2nd As String = "BASE_count_main_Y_2nd"
    Public Const BaseCount2ndMainY2nd As String = "BASE_count_2nd_main_Y_2nd"
    Public Const BaseDReinforcementBand As String = "BASE_D_reinforcement_band"
    Public Const BaseStrengthReinforcementBand As String = "BASE_strength_reinforcement_band"
    Public Const BasePitchBand As String = "BASE_pitch_band"
    Public Const BaseCountBandDirX As String = "BASE_count_band_dir_X"
    Public Const BaseCountBandDirY As String = "BASE_count_band_dir_Y"
    Public Const BaseDReinforcementAxial As String = "BASE_D_reinforcement_axial"
    Public Const BaseDReinforcement2ndAxial As String = "BASE_D_reinforcement_2nd_axial"
    Public Const BaseCountAxialX As String = "BASE_count_axial_X"
    Public Const BaseCount2ndAxialX As String = "BASE_count_2nd_axial_X"
    Public Const BaseCountAxialY As String = "BASE_count_axial_Y"
    Public Const BaseCount2ndAxialY As String = "BASE_count_2nd_axial_Y"
    Public Const BaseDepthCoverAxialX As String = "BASE_depth_cover_axial_X"
    Public Const BaseDepthCoverAxialY As String = "BASE_depth_cover_axial_Y"

    ''' <summary>
    ''' These keys use the mixed-case prefix Top_ and a lowercase x or y suffix, unlike the
    ''' upper-case TOP_ keys above. A Dictionary(Of String, ...) built with the default comparer is
    ''' ordinal and case-sensitive, so this exact casing must match the text it is compared against.
    ''' </summary>
    Public Const TopTypeY As String = "Top_Typey"
    Public Const TopTypeX As String = "Top_Typex"
    Public Const TopMaterialY As String = "Top_Materialy"
    Public Const TopMaterialX As String = "Top_Materialx"
    Public Const TopBY As String = "Top_By"
    Public Const TopHY As String = "Top_Hy"
    Public Const TopTwY As String = "Top_twy"
    Public Const TopTfY As String = "Top_tfy"
    Public Const TopRY As String = "Top_ry"
    Public Const TopBX As String = "Top_Bx"
    Public Const TopHX As String = "Top_Hx"
    Public Const TopTwX As String = "Top_twx"
    Public Const TopTfX As String = "Top_tfx"
    Public Const TopRX As String = "Top_rx"
    Public Const BaseTypeY As String = "BASE_Typey"
    Public Const BaseTypeX As String = "BASE_Typex"
    Public Const BaseMaterialY As String = "BASE_Materialy"
    Public Const BaseMaterialX As String = "BASE_Materialx"
    Public Const BaseBY As String = "BASE_By"
    Public Const BaseHY As String = "BASE_Hy"
    Public Const BaseTwY As String = "BASE_twy"
    Public Const BaseTfY As String = "BASE_tfy"
    Public Const BaseRY As String = "BASE_ry"
    Public Const BaseBX As String = "BASE_Bx"
    Public Const BaseHX As String = "BASE_Hx"
    Public Const BaseTwX As String = "BASE_twx"
    Public Const BaseTfX As String = "BASE_tfx"
    Public Const BaseRX As String = "BASE_rx"
    ''' <summary>
    ''' FcKey and FcKey2 hold the same text, so either one reaches the same entry in a string-keyed
    ''' dictionary.
    ''' </summary>
    Public Const FcKey As String = "FC"
    Public Const StbSectionNumBeam As String = "StbSectionNum_Beam"

    ''' <summary>
    ''' The START_, CENTER_ and END_ sets repeat one layout of 20 keys each: D and strength for main
    ''' and 2nd main, main and 2nd-main counts for top and bottom in 1st to 3rd positions, and
    ''' stirrup D, strength, pitch and count.
    ''' </summary>
    Public Const StartDReinforcementMain As String = "START_D_reinforcement_main"
    Public Const StartDReinforcement2ndMain As String = "START_D_reinforcement_2nd_main"
    Public Const StartStrengthReinforcementMain As String = "START_strength_reinforcement_main"
    Public Const StartStrengthReinforcement2ndMain As String = "START_strength_reinforcement_2nd_main"
    Public Const StartCountMainTop1st As String = "START_count_main_top_1st"
    Public Const StartCount2ndMainTop1st As String = "START_count_2nd_main_top_1st"
    Public Const StartCountMainTop2nd As String = "START_count_main_top_2nd"
    Public Const StartCount2ndMainTop2nd As String = "START_count_2nd_main_top_2nd"
    Public Const StartCountMainTop3rd As String = "START_count_main_top_3rd"
    Public Const StartCount2ndMainTop3rd As String = "START_count_2nd_main_top_3rd"
    Public Const StartCountMainBottom1st As String = "START_count_main_bottom_1st"
    Public Const StartCount2ndMainBottom1st As String = "START_count_2nd_main_bottom_1st"
    Public Const StartCountMainBottom2nd As String = "START_count_main_bottom_2nd"
    Public Const StartCount2ndMainBottom2nd As String = "START_count_2nd_main_bottom_2nd"
    Public Const StartCountMainBottom3rd As String = "START_count_main_bottom_3rd"
    Public Const StartCount2ndMainBottom3rd As String = "START_count_2nd_main_bottom_3rd"
    Public Const StartDStirrup As String = "START_D_stirrup"
    Public Const StartStrengthStirrup As String = "START_strength_stirrup"
    Public Const StartPitchStirrup As String = "START_pitch_stirrup"
    Public Const StartCountStirrup As String = "START_count_stirrup"

    ''' <summary>
    ''' Same 20 suffixes as the START_ set, with only the prefix changed.
    ''' </summary>
    Public Const CenterDReinforcementMain As String = "CENTER_D_reinforcement_main"
    Public Const CenterDReinforcement2ndMain As String = "CENTER_D_reinforcement_2nd_main"
    Public Const CenterStrengthReinforcementMain As String = "CENTER_strength_reinforcement_main"
    Public Const CenterStrengthReinforcement2ndMain As String = "CENTER_strength_reinforcement_2nd_main"
    Public Const CenterCountMainTop1st As String = "CENTER_count_main_top_1st"
    Public Const CenterCount2ndMainTop1st As String = "CENTER_count_2nd_main_top_1st"
    Public Const CenterCountMainTop2nd As String = "CENTER_count_main_top_2nd"
    Public Const CenterCount2ndMainTop2nd As String = "CENTER_count_2nd_main_top_2nd"
    Public Const CenterCountMainTop3rd As String = "CENTER_count_main_top_3rd"
    Public Const CenterCount2ndMainTop3rd As String = "CENTER_count_2nd_main_top_3rd"
    Public Const CenterCountMainBottom1st As String = "CENTER_count_main_bottom_1st"
    Public Const CenterCount2ndMainBottom1st As String = "CENTER_count_2nd_main_bottom_1st"
    Public Const CenterCountMainBottom2nd As String = "CENTER_count_main_bottom_2nd"
    Public Const CenterCount2ndMainBottom2nd As String = "CENTER_count_2nd_main_bottom_2nd"
    Public Const CenterCountMainBottom3rd As String = "CENTER_count_main_bottom_3rd"
    Public Const CenterCount2ndMainBottom3rd As String = "CENTER_count_2nd_main_bottom_3rd"
    Public Const CenterDStirrup As String = "CENTER_D_stirrup"
    Public Const CenterStrengthStirrup As String = "CENTER_strength_stirrup"
    Public Const CenterPitchStirrup As String = "CENTER_pitch_stirrup"
    Public Const CenterCountStirrup As String = "CENTER_count_stirrup"

    ''' <summary>
    ''' Same 20 suffixes again. A key built as prefix plus suffix stays valid for all three sets
    ''' only while they remain parallel.
    ''' </summary>
    Public Const EndDReinforcementMain As String = "END_D_reinforcement_main"
    Public Const EndDReinforcement2ndMain As String = "END_D_reinforcement_2nd_main"
    Public Const EndStrengthReinforcementMain As String = "END_strength_reinforcement_main"
    Public Const EndStrengthReinforcement2ndMain As String = "END_strength_reinforcement_2nd_main"
    Public Const EndCountMainTop1st As String = "END_count_main_top_1st"
    Public Const EndCount2ndMainTop1st As String = "END_count_2nd_main_top_1st"
    Public Const EndCountMainTop2nd As String = "END_count_main_top_2nd"
    Public Const EndCount2ndMainTop2nd As String = "END_count_2nd_main_top_2nd"
    Public Const EndCountMainTop3rd As String = "END_count_main_top_3rd"
    Public Const EndCount2ndMainTop3rd As String = "END_count_2nd_main_top_3rd"
    Public Const EndCountMainBottom1st As String = "END_count_main_bottom_1st"
    Public Const EndCount2ndMainBottom1st As String = "END_count_2nd_main_bottom_1st"
    Public Const EndCountMainBottom2nd As String = "END_count_main_bottom_2nd"
    Public Const EndCount2ndMainBottom2nd As String = "END_count_2nd_main_bottom_2nd"
    Public Const EndCountMainBottom3rd As String = "END_count_main_bottom_3rd"
    Public Const EndCount2ndMainBottom3rd As String = "END_count_2nd_main_bottom_3rd"
    Public Const EndDStirrup As String = "END_D_stirrup"
    Public Const EndStrengthStirrup As String = "END_strength_stirrup"
    Public Const EndPitchStirrup As String = "END_pitch_stirrup"
    Public Const EndCountStirrup As String = "END_count_stirrup"

    ''' <summary>
    ''' Short keys with no position prefix. They compare case-sensitively under the default
    ''' comparer, so "B" and "b" or "tw" and "TW" would be separate entries.
    ''' </summary>
    Public Const TypeKey As String = "Type"
    Public Const BKey As String = "B"
    Public Const HKey As String = "H"
    Public Const TwKey As String = "tw"
    Public Const TfKey As String = "tf"
    Public Const RKey As String = "r"
    Public Const MaterialKey As String = "Material"
    Public Const LAkiKey As String = "LAki"
    Public Const RAkiKey As String = "RAki"
    Public Const FcKey2 As String = "FC"
    Public Const GridStartX As String = "Grid_Start_X"
    Public Const GridStartY As String = "Grid_Start_Y"
    Public Const GridEndX As String = "Grid_End_X"
    Public Const GridEndY As String = "Grid_End_Y"
    Public Const StrengthConcrete As String = "strength_concrete"
    Public Const IdKey As String = "ID"

    ''' <summary>
    ''' Caption constants are Japanese text rather than identifiers, so a lookup by caption needs
    ''' the exact characters, including full-width parentheses and slashes. BuildMethodCaption and
    ''' BuildMethodCaption2 are identical strings, while BuildMethodWithCircleCaption lists one more
    ''' numbered option.
    ''' </summary>
    Public Const FloorIndexCaption As String = "フロアインデックス"
    Public Const BuildMethodWithCircleCaption As String = "組み立て法(0=矩形/3=円形/2=断面形状)"
    Public Const BuildMethodCaption As String = "組み立て法(0=矩形/2=断面形状)"
    Public Const BuildMethodCaption2 As String = "組み立て法(0=矩形/2=断面形状)"
    Public Const SectionShapeIndexCaption As String = "断面形状インデックス"
    Public Const BodySize1Caption As String = "躯体寸法1"
    Public Const BodySize2OrDiameterCaption As String = "躯体寸法2あるいは直径"
    Public Const WidthCaption As String = "幅"
    Public Const BeamHeightCaption As String = "梁高さ"
    Public Const SlabThicknessCaption As String = "スラブ厚さ"
    Public Const WallThicknessCaption As String = "壁厚さ"


#End Region

#Region "標準ファイル上の辞書定義"
    ''' <summary>
    ''' Each of these maps a string to an Integer row number and is Nothing until assigned.
    ''' Assigning a new Dictionary replaces the map for every caller at once, and any entries added
    ''' to the old one are dropped.
    ''' </summary>
    Public Shared BbsSizeRows As Dictionary(Of String, Integer)  'BBS行毎のサイズ情報行番号を保持する辞書
    Public Shared ColumnCharSizeRows As Dictionary(Of String, Integer)  'ColumnChar行毎のサイズ情報行番号を保持する辞書
    Public Shared BeamCharSizeRows As Dictionary(Of String, Integer)  'BeamChar行毎のサイズ情報行番号を保持する辞書
    Public Shared DamperSizeRows As Dictionary(Of String, Integer)  'Damper行毎のサイズ情報行番号を保持する辞書
    Public Shared PedestalCharSizeRows As Dictionary(Of String, Integer)  'PedestalChar行毎のサイズ情報行番号を保持する辞書
    Public Shared WallSizeRows As Dictionary(Of String, Integer)  'Wall行毎のサイズ情報行番号を保持する辞書
    Public Shared StairsCharSizeRows As Dictionary(Of String, Integer)  'StairsChar行行毎のサイズ情報行番号を保持する辞書
    Public Shared OtherCCharSizeRows As Dictionary(Of String, Integer)  'その他立体C.Charactorの行毎のサイズ情報行番号を保持する辞書
    ''' <summary>
    ''' Keyed the opposite way to the row maps, from an Integer index to a name. Entries are added
    ''' through AddSpecialShape, which keeps the first name for each index.
    ''' </summary>
    Public Shared SpecialShapes As Dictionary(Of Integer, String)  '一品生産形状リストを保持する辞書
    ''' <summary>
    ''' Filled through AddMaterialName, which keeps the first row number recorded for each material
    ''' name.
    ''' </summary>
    Public Shared MaterialNames As Dictionary(Of String, Integer)  '資材名称を保持する辞書
    Public Shared ShippingSheetRows As Dictionary(Of String, Integer)  '品出しシートの行毎のサイズ情報行番号を保持する辞書
    Public Shared ProductionSites As Dictionary(Of String, Integer)  '生産拠点辞書

    ''' <summary>
    ''' Holds 0, the Integer default for a Shared field, until some caller assigns a value.
    ''' </summary>
    Public Shared MinOutlineSegmentLength As Integer                         '輸送情報外周線の分割長最小値

    ''' <summary>
    ''' Each table is two levels deep: an outer string key selects an inner dictionary, and an inner
    ''' string key selects one record. A read needs both keys, and the outer entry with its inner
    ''' dictionary must exist before a record can be stored under it.
    ''' </summary>
    Public Shared ProfileTable As Dictionary(Of String, Dictionary(Of String, Records.Profile))
    Public Shared GroupTable As Dictionary(Of String, Dictionary(Of String, Records.Group))  'CHRファイル内C-Charactorデータ保持用
    Public Shared RecordTable As Dictionary(Of String, Dictionary(Of String, Records.Record))  'CHRファイル内BeamCharactorデータ保持用
    Public Shared CardTable As Dictionary(Of String, Dictionary(Of String, Records.Card))
    Public Shared FrameTable As Dictionary(Of String, Dictionary(Of String, Records.Frame))
    Public Shared LayerTable As Dictionary(Of String, Dictionary(Of String, Records.Layer))

    ''' <summary>
    ''' Same two-level shape as the tables above, holding Records.Panel values.
    ''' </summary>
    Public Shared PanelTable As Dictionary(Of String, Dictionary(Of String, Records.Panel))
    '勾配状態データ保持用辞書
    Public Shared SheetTable As Dictionary(Of String, Dictionary(Of String, Records.Sheet))
    ''' <summary>
    ''' Same two-level shape, holding Records.Pack values.
    ''' </summary>
    Public Shared PackTable As Dictionary(Of String, Dictionary(Of String, Records.Pack))
    '工事名称一覧
    Public Shared ProjectNames As Dictionary(Of String, String)
    ''' <summary>
    ''' String-to-string maps like ProjectNames. Nothing in this class fills or reads them, so their
    ''' contents depend entirely on the code that assigns them.
    ''' </summary>
    Public Shared NameMap2 As Dictionary(Of String, String)
    Public Shared NameMap3 As Dictionary(Of String, String)

#End Region



#Region "メソッド"

    '一品生産形状を辞書に追加（辞書Iteneは免震装置も統合した辞書で一品生産もそこへ追加している）した際に、その概略を保持する辞書にも併せて追加する関数
    Public Shared Sub AddSpecialShape(ByVal shapeName As String, ByVal shapeIndex As Integer)
        ' Checking first prevents Dictionary.Add from throwing ArgumentException on a repeated
        ' index. The first name stored wins: AddSpecialShape("A", 5) followed by
        ' AddSpecialShape("B", 5) leaves SpecialShapes(5) as "A", and the caller gets no error or
        ' signal. If SpecialShapes is still Nothing, ContainsKey throws NullReferenceException.
        If SpecialShapes.ContainsKey(shapeIndex) = False Then
            SpecialShapes.Add(shapeIndex, shapeName)
        End If
    End Sub

    'BBSCsvにおける資材名称を保持する辞書に要素を追加する為の関数
    Public Shared Sub AddMaterialName(ByVal materialName As String, ByVal rowNumber As Integer)
        ' Same first-wins rule, keyed by name: adding ("X", 10) and then ("X", 12) keeps 10. Names
        ' are compared by the dictionary's comparer, ordinal by default, so names differing only
        ' in case or spacing get separate rows. A Nothing name makes ContainsKey throw
        ' ArgumentNullException.
        If MaterialNames.ContainsKey(materialName) = False Then
            MaterialNames.Add(materialName, rowNumber)
        End If
    End Sub

#End Region

End Class
End Namespace
