' Holds the program's process-wide state in shared fields. GlobalFlags carries Boolean switches
' with fixed starting values; ProjectState carries settings, coordinate bounds, offsets, counters
' and many record lists and multi-dimensional grids; Workspace carries one shared buffer
' structure. Nothing here is per-instance, so every reader and writer in the program sees the same
' values. ProjectState.ResetState reloads two stored user settings and returns much of
' ProjectState to an empty start, shrinking lists and grids to a single slot. It does not touch
' GlobalFlags or Workspace. The arrays in Workspace.Buffers are Nothing until AllocateBuffers is
' called, so that call must come before they are indexed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Namespace App.Resources
''' <summary>
''' Twenty-two shared switches, set by their initializers when the class is first used. Seventeen
''' start True, while Romeo, Sierra, Uniform, Victor and Whiskey start False. ResetState never
''' rewrites them, so a change made at run time lasts until the process ends.
''' </summary>
Public Class GlobalFlags

    Public Shared OptionAlpha As Boolean = True
    Public Shared OptionBravo As Boolean = True
    Public Shared OptionCharlie As Boolean = True
    Public Shared OptionDelta As Boolean = True
    Public Shared OptionEcho As Boolean = True
    Public Shared OptionFoxtrot As Boolean = True
    Public Shared OptionGolf As Boolean = True
    Public Shared OptionHotel As Boolean = True
    Public Shared OptionIndia As Boolean = True
    Public Shared OptionJuliet As Boolean = True
    Public Shared OptionLima As Boolean = True
    Public Shared OptionMike As Boolean = True
    Public Shared OptionNovember As Boolean = True
    Public Shared OptionOscar As Boolean = True
    Public Shared OptionPapa As Boolean = True
    Public Shared OptionQuebec As Boolean = True
    Public Shared OptionRomeo As Boolean = False
    Public Shared OptionSierra As Boolean = False
    Public Shared OptionTango As Boolean = True

    Public Shared OptionUniform As Boolean = False
    Public Shared OptionVictor As Boolean = False
    Public Shared OptionWhiskey As Boolean = False


End Class

''' <summary>
''' Holds one shared copy of the working data: scalar settings, coordinate bounds, offsets, and list
''' and grid fields of record types. ResetState rewrites only some of these fields. Fields it skips,
''' such as DrawScale, DrawDepth, GeometryGrid and the Catalog gauge lists, keep whatever value they
''' last held.
''' </summary>
Public Class ProjectState

	Public Shared UserSettingPrimary As String   'EXCEL BOOK PATH (エクセルファイルパス)
	''' <summary>
	''' Filled by ResetState from a second stored setting, read with the same section argument as
	''' UserSettingPrimary but a different key.
	''' </summary>
	Public Shared UserSettingSecondary As String

    Public Shared SettingTextOne As String
    Public Shared SettingTextTwo As String
    Public Shared SettingTextThree As String
    '
    Public Shared ViewVersion As Integer
    '
    Public Shared ViewZoom As Integer

    Public Shared ExtraValueOne As Integer

    Public Shared ExtraValueTwo As Integer

    '
    Public Shared ItemFlags As Long

    ''' <summary>
    ''' DrawScale and DrawDepth are not cleared by ResetState, unlike DisplayMode just below.
    ''' </summary>
    Public Shared DrawScale As Double
    Public Shared DrawDepth As Double
    Public Shared DisplayMode As Integer

    Public Shared SettingAmount As Double
    '
    Public Shared LabelPrimary As String 'EXCEL BOOK NAME (エクセルファイル名)
    '
    Public Shared LabelSecondary As String
    '
    Public Shared SelectedColumn As Integer

    '
    Public Shared MinXBound As Double
    ''' <summary>
    ''' After ResetState each Min/Max pair starts inverted: the minimum is near the Double maximum
    ''' and the maximum near its negative. An extent that has received no coordinates can therefore
    ''' be recognised by Min &gt; Max.
    ''' </summary>
    Public Shared MaxXBound As Double
    Public Shared MinYBound As Double
    Public Shared MaxYBound As Double
    '
    Public Shared MinZBound As Double
    Public Shared MaxZBound As Double
    '

    Public Shared OffsetTotal As Double
    Public Shared OffsetPartA As Double
    Public Shared OffsetPartB As Double
    Public Shared OffsetPartC As Double
    Public Shared OffsetPartD As Double
    Public Shared OffsetPartE As Double
    '
    Public Shared SearchIndex As Integer


    ''' <summary>
    ''' ResetState calls Reset on PrimaryGeometry and Allocate on the secondary and tertiary tables.
    ''' It leaves the two three-dimensional grids below as they are.
    ''' </summary>
    Public Shared PrimaryGeometry As Buffers.Snapshot
    Public Shared SecondaryGeometry As Buffers.IndexTable
    Public Shared TertiaryGeometry As Buffers.WeightTable
    Public Shared GeometryGrid As Buffers.ColorSample(,,)
    Public Shared GeometryGridAlt As Buffers.Transform(,,)
    Public Shared DetailModel As Buffers.NameTable
    Public Shared SectionModel As Records.Spec
    Public Shared ProfileRecord As Records.Profile
    Public Shared GroupRecord As Records.Group
    Public Shared DetailRecord As Records.Record
    Public Shared CardRecord As Records.Card
    Public Shared PanelRecord As Records.Panel
    Public Shared SheetRecord As Records.Sheet
    Public Shared FrameRecord As Records.Frame
    Public Shared LayerRecord As Records.Layer
    Public Shared BundleRecord As Records.Bundle
    Public Shared PackRecord As Records.Pack
    Public Shared BlockRecord As Records.Block
    ''' <summary>
    ''' Most lists of Records types from here on are paired with a Records.Grid declared just before
    ''' them. ResetState calls Initialize on the grid, shrinks the list to one element and, for most
    ''' pairs, initializes that element. The Pack, Block and Unit pairs are not reset there.
    ''' </summary>
    Public Shared SpecGrid As Records.Grid
    Public Shared SpecList As Records.Spec()
    Public Shared MetaList As Records.Meta()
    Public Shared MetaRecord As Records.Meta
    Public Shared ProfileGrid As Records.Grid
    Public Shared ProfileList As Records.Profile()
    Public Shared ProfileGridAlt As Records.Grid
    Public Shared ProfileListAlt As Records.Profile()
    Public Shared GroupGrid As Records.Grid
    Public Shared GroupList As Records.Group()
    Public Shared ProfileGrid2 As Records.Grid
    Public Shared ProfileList2 As Records.Profile()
    Public Shared GroupGrid2 As Records.Grid
    Public Shared GroupList2 As Records.Group()
    Public Shared RecordGrid As Records.Grid
    Public Shared RecordList As Records.Record()
    Public Shared RecordGrid2 As Records.Grid
    Public Shared RecordList2 As Records.Record()
    Public Shared RecordGrid3 As Records.Grid
    Public Shared RecordList3 As Records.Record()
    Public Shared RecordGrid4 As Records.Grid
    Public Shared RecordList4 As Records.Record()
    Public Shared CardGrid As Records.Grid
    Public Shared CardList As Records.Card()
    Public Shared CardGrid2 As Records.Grid
    Public Shared CardList2 As Records.Card()
    Public Shared RecordGrid5 As Records.Grid
    Public Shared RecordList5 As Records.Record()
    Public Shared RecordGrid6 As Records.Grid
    Public Shared RecordList6 As Records.Record()
    Public Shared RecordGrid7 As Records.Grid
    Public Shared RecordList7 As Records.Record()
    Public Shared RecordGrid8 As Records.Grid
    Public Shared RecordList8 As Records.Record()
    Public Shared CardGrid3 As Records.Grid
    Public Shared CardList3 As Records.Card()
    Public Shared CardGrid4 As Records.Grid
    Public Shared CardList4 As Records.Card()
    Public Shared PanelGrid As Records.Grid
    Public Shared PanelList As Records.Panel()
    Public Shared SheetGrid As Records.Grid
    Public Shared SheetList As Records.Sheet()
    Public Shared FrameGrid As Records.Grid
    Public Shared FrameList As Records.Frame()
    Public Shared LayerGrid As Records.Grid
    Public Shared LayerList As Records.Layer()
    Public Shared BundleGrid As Records.Grid
    Public Shared BundleList As Records.Bundle()
    Public Shared PackGrid As Records.Grid
    Public Shared PackList As Records.Pack()
    Public Shared BlockGrid As Records.Grid
    Public Shared BlockList As Records.Block()
    Public Shared UnitGrid As Records.Grid
    Public Shared UnitList As Records.Unit()
    ''' <summary>
    ''' The Catalog fields follow: single records, then grids of one to four dimensions. When
    ''' ResetState applies ReDim to one of these grids, the grid keeps its declared rank and every
    ''' dimension shrinks to upper bound 0.
    ''' </summary>
    Public Shared PolyModel As Catalog.Budget
    Public Shared PolyRecord As Catalog.Summary

    '
    Public Shared PolyRecordAlt As Catalog.Ticket
    Public Shared SummaryGrid As Catalog.Summary(,,)
    Public Shared TicketGrid As Catalog.Ticket(,,)
    Public Shared ReceiptRecord As Catalog.Receipt
    Public Shared VoucherRecord As Catalog.Voucher
    Public Shared InvoiceRecord As Catalog.Invoice
    Public Shared QuoteRecord As Catalog.Quote
    Public Shared OrderRecord As Catalog.Order
    Public Shared CouponRecord As Catalog.Coupon
    Public Shared QuoteRecordAlt As Catalog.Quote
    Public Shared Receipt2Record As Catalog.Receipt2
    Public Shared RackRecord As Catalog.Rack
    Public Shared Ledger2Record As Catalog.Ledger2
    Public Shared Shelf2Record As Catalog.Shelf2
    Public Shared TagRecord As Catalog.Tag
    Public Shared BinRecord As Catalog.Bin
    Public Shared LedgerRecord As Catalog.Ledger
    Public Shared Label2Record As Catalog.Label2
    Public Shared SlipRecord As Catalog.Slip
    Public Shared OptionRecord As Catalog.[Option]
    Public Shared Crate2Record As Catalog.Crate2
    Public Shared PalletRecord As Catalog.Pallet
    Public Shared TokenRecord As Catalog.Token
    Public Shared BoltRecord As Catalog.Bolt
    Public Shared HookRecord As Catalog.Hook
    Public Shared RankRecord As Catalog.Rank
    Public Shared PolyCellGrid As Catalog.Receipt(,,)

    Public Shared PolyCellGridAlt As Catalog.Voucher(,,)

    Public Shared InvoiceGrid As Catalog.Invoice(,)
    Public Shared OrderGrid As Catalog.Order(,,)
    Public Shared CouponGrid As Catalog.Coupon(,,)
    Public Shared QuoteGrid As Catalog.Quote(,)
    Public Shared PolyIndexList As Integer()
    Public Shared Receipt2Grid As Catalog.Receipt2(,,,)
    Public Shared RackGrid As Catalog.Rack(,,,)
    Public Shared Ledger2Grid As Catalog.Ledger2(,)
    ''' <summary>
    ''' Several two-dimensional Catalog grids have an Integer array named ...Counts beside them.
    ''' ResetState shrinks BinGrid, LedgerGrid and PalletGrid together with their Counts arrays, so
    ''' each grid and its array again have only index 0.
    ''' </summary>
    Public Shared Ledger2Counts As Integer()
    Public Shared Shelf2Grid As Catalog.Shelf2(,,,)
    Public Shared TagGrid As Catalog.Tag(,,,)
    Public Shared BinGrid As Catalog.Bin(,)
    Public Shared BinCounts As Integer()
    Public Shared LedgerGrid As Catalog.Ledger(,)
    Public Shared LedgerCounts As Integer()
    Public Shared SlipGrid As Catalog.Slip(,,,)
    Public Shared OptionGrid As Catalog.[Option](,,,)
    Public Shared Crate2Grid As Catalog.Crate2(,)
    Public Shared Crate2Counts As Integer()
    Public Shared PalletGrid As Catalog.Pallet(,)
    Public Shared PalletCounts As Integer()
    Public Shared TokenGrid As Catalog.Token(,,,)
    Public Shared TokenCounts As Integer()
    Public Shared BoltGrid As Catalog.Bolt(,)
    Public Shared BoltCounts As Integer()
    Public Shared HookGrid As Catalog.Hook(,)
    Public Shared HookCounts As Integer()

    Public Shared Label2Grid As Catalog.Label2(,,)

    Public Shared RankGrid As Catalog.Rank(,,,)

    ''' <summary>
    ''' GaugeList1 to GaugeList8 are not touched by ResetState and keep their last contents.
    ''' </summary>
    Public Shared GaugeList1 As Catalog.Gauge()

    Public Shared GaugeList2 As Catalog.Gauge()

    Public Shared GaugeList3 As Catalog.Gauge()

    Public Shared GaugeList4 As Catalog.Gauge()

    Public Shared GaugeList5 As Catalog.Gauge()

    Public Shared GaugeList6 As Catalog.Gauge()

    Public Shared GaugeList7 As Catalog.Gauge()

    Public Shared GaugeList8 As Catalog.Gauge()

    Public Shared JointArray As Matrix.Model()

    ''' <summary>
    ''' ResetState uses this as the upper bound for MemberArray, not as an element count: with
    ''' MemberCount = 0 the array gets one slot, index 0. MemberCountAlt plays the same part for
    ''' MemberArrayAlt.
    ''' </summary>
    Public Shared MemberCount As Integer
    Public Shared MemberCountAlt As Integer

    Public Shared ItemVersion As Integer

    Public Shared ErrorFlag As Integer

    Public Shared MemberArray As Matrix.Actor()
    Public Shared MemberArrayAlt As Matrix.Actor()
    Public Shared TrackArray As Matrix.Track()
    Public Shared TrackArrayAlt As Matrix.Track()
    Public Shared SectionArray As ProcessSlot()
    Public Shared OutlineArray As Layouts.Outline()
    Public Shared OverlayArray As Layouts.Overlay()
    Public Shared MarkerArray As Layouts.Marker()


    Public Shared DetailNumber As Integer

    Public Shared NewDetailNumber As Integer

    '
    Public Shared ExtraCount As Integer

    Public Shared NameList As String() ' sfv2_title
    Public Shared TitleLength As Integer ' sfv2_leng
    Public Shared TitlePitch As Integer ' sfv2_pich
    Public Shared FirstColumn As Integer ' sfv2_1col
    Public Shared FirstRow As Integer ' sfv2_1row
    Public Shared SecondColumn As Integer ' sfv2_2col
    Public Shared SecondRow As Integer ' sfv2_2row
    Public Shared TitleZoom As Integer ' sfv2_zoom
    Public Shared ColumnCount As Integer ' sfv2_colum

    Public Shared Format1Selected As Boolean 'sfc_selformat1
    Public Shared Format5Selected As Boolean 'sfc_selformat5
    Public Shared Format6Selected As Boolean 'sfc_selformat6
    Public Shared Format7Selected As Boolean 'sfc_selformat7
    Public Shared FormatBSelected As Boolean 'sfc_selformat_b
    Public Shared FormatCSelected As Boolean 'sfc_selformat_c
    Public Shared FormatHgSelected As Boolean 'sfc_selformat_hg
    Public Shared FormatSSelected As Boolean 'sfc_selformat_s
    Public Shared FormatKSelected As Boolean 'sfc_selformat_k
    Public Shared FormatLNewSelected As Boolean 'sfc_selformat_L_new
    ''' <summary>
    ''' Starts True from its initializer and is not reset by ResetState.
    ''' </summary>
    Public Shared InteriorZOrder As Boolean = True
    Public Shared AuxiliaryFlag As Boolean
    Public Shared AuxiliaryFlag2 As Boolean
    '
    Public Shared ScaleFactor As Double
    '
    Public Shared ScaleFactorAlt As Double
    '
    Public Shared ShortCode As Short
    '
    Public Shared ByteCodeOne As Byte
    Public Shared ByteCodeTwo As Byte

    ''' <summary>
    ''' Returns ProjectState to a starting state. It reloads the two user settings, zeroes counters
    ''' and labels, inverts the coordinate bounds, resets the geometry tables and re-creates the
    ''' record lists and grids with one slot each. ReDim without Preserve builds new arrays, so
    ''' earlier contents are discarded. Any array reference copied out before the call still points
    ''' at the old data.
    ''' </summary>
    Public Shared Sub ResetState()
        ' GetSetting reads the stored value for this application, section and key. It returns its
        ' last argument, an empty string, when the entry does not exist, so a first run gets that
        ' default rather than an error.
        UserSettingPrimary = GetSetting(DataSource.ApplicationName, CStr(StringTable.ReadStringAt8588Length22()), CStr(StringTable.ReadSegment4750()), "")
        UserSettingSecondary = GetSetting(DataSource.ApplicationName, CStr(StringTable.ReadStringAt8588Length22()), CStr(StringTable.ReadSegment4430()), "")
        ViewVersion = 0
        ViewZoom = 0
        ExtraValueOne = 0
        ExtraValueTwo = 0
        ItemFlags = 0
        DisplayMode = 0
        SettingAmount = 0
        LabelPrimary = ""
        LabelSecondary = ""
        SelectedColumn = 0
        ' These sentinels sit near the Double maximum. The first coordinate compared with <
        ' against the minimum and with > against the maximum replaces both; for example x = 5
        ' gives MinXBound = MaxXBound = 5.
        MinXBound = 1.79769313486231E+308
        MaxXBound = -1.79769313486231E+308
        MinYBound = 1.79769313486231E+308
        MaxYBound = -1.79769313486231E+308
        MinZBound = 1.79769313486231E+308
        MaxZBound = -1.79769313486231E+308
        OffsetTotal = 0
        OffsetPartA = 0
        OffsetPartB = 0
        PrimaryGeometry.Reset()
        SecondaryGeometry.Allocate()
        TertiaryGeometry.Allocate()
        SpecGrid.Initialize()
        ' ReDim X(0) makes a new one-element array holding only index 0. Rank stays as declared,
        ' so the three- and four-dimensional grids are re-created as 1x1x1 and 1x1x1x1.
        ReDim SpecList(0)
        ReDim MetaList(0)
        ReDim SummaryGrid(0, 0, 0)
        ReDim TicketGrid(0, 0, 0)
        ProfileRecord.Initialize()
        ProfileGrid.Initialize()
        ReDim ProfileList(0)
        ' The single element left by ReDim is initialized explicitly, so index 0 holds an
        ' initialized record rather than whatever ReDim put there.
        ProfileList(0).Initialize()
        ReDim ProfileListAlt(0)
        ProfileListAlt(0).Initialize()
        GroupRecord.Initialize()
        GroupGrid.Initialize()
        ReDim GroupList(0)
        GroupList(0).Initialize()
        ProfileGrid2.Initialize()
        ReDim ProfileList2(0)
        ProfileList2(0).Initialize()
        GroupGrid2.Initialize()
        ReDim GroupList2(0)
        GroupList2(0).Initialize()
        ReDim PolyCellGrid(0, 0, 0)
        ReDim PolyCellGridAlt(0, 0, 0)
        ReDim OrderGrid(0, 0, 0)
        ReDim CouponGrid(0, 0, 0)
        ReDim QuoteGrid(0, 0)
        ReDim PolyIndexList(0)
        DetailRecord.Initialize()
        RecordGrid.Initialize()
        ReDim RecordList(0)
        RecordList(0).Initialize()
        RecordGrid2.Initialize()
        ReDim RecordList2(0)
        RecordList2(0).Initialize()
        RecordGrid3.Initialize()
        ReDim RecordList3(0)
        RecordList3(0).Initialize()
        RecordGrid4.Initialize()
        ReDim RecordList4(0)
        RecordList4(0).Initialize()
        CardGrid.Initialize()
        ReDim CardList(0)
        CardGrid2.Initialize()
        ReDim CardList2(0)
        ReDim Receipt2Grid(0, 0, 0, 0)
        ReDim RackGrid(0, 0, 0, 0)
        ReDim Shelf2Grid(0, 0, 0, 0)
        ReDim TagGrid(0, 0, 0, 0)
        RecordGrid5.Initialize()
        ReDim RecordList5(0)
        RecordList5(0).Initialize()
        RecordGrid6.Initialize()
        ReDim RecordList6(0)
        RecordList6(0).Initialize()
        RecordGrid7.Initialize()
        ReDim RecordList7(0)
        RecordList7(0).Initialize()
        RecordGrid8.Initialize()
        ReDim RecordList8(0)
        RecordList8(0).Initialize()
        ReDim BinGrid(0, 0)
        ReDim BinCounts(0)
        PanelGrid.Initialize()
        ReDim PanelList(0)
        PanelList(0).Initialize()
        SheetGrid.Initialize()
        ReDim SheetList(0)
        SheetList(0).Initialize()
        ReDim LedgerGrid(0, 0)
        ReDim LedgerCounts(0)
        FrameGrid.Initialize()
        ReDim FrameList(0)
        FrameList(0).Initialize()
        LayerGrid.Initialize()
        ReDim LayerList(0)
        LayerList(0).Initialize()
        BundleGrid.Initialize()
        ReDim BundleList(0)
        BundleList(0).Initialize()
        ReDim SlipGrid(0, 0, 0, 0)
        ReDim OptionGrid(0, 0, 0, 0)
        ReDim PalletGrid(0, 0)
        ReDim PalletCounts(0)
        ' SearchIndex is zeroed first because it supplies the upper bound: ReDim JointArray(0)
        ' leaves one Matrix.Model slot. With the two lines swapped, the array would be sized from
        ' the previous SearchIndex value.
        SearchIndex = 0
        ReDim JointArray(SearchIndex)
        MemberCount = 0
        ReDim MemberArray(MemberCount)
        MemberCountAlt = 0
        ReDim MemberArrayAlt(MemberCountAlt)
    End Sub

End Class

''' <summary>
''' Holds one WorkspaceBuffers value in a shared field. Because it is a structure, code working
''' through Workspace.Buffers changes the shared copy. Assigning it to a local variable copies its
''' numeric fields, but the arrays are still shared through their references.
''' </summary>
Public Class Workspace
    Public Shared Buffers As WorkspaceBuffers
    Public Structure WorkspaceBuffers
        Public BufferCount As Integer
        Public IndexBufferA() As Integer
        Public IndexBufferB() As Integer
        Public IndexBufferC() As Integer
        Public WeightBuffer() As Integer
        Public FlagBuffer() As Integer

        Public OuterDepth As Double
        Public Setting1 As Integer
        Public Setting2 As Integer
        Public Setting3 As Integer
        Public Setting4 As Integer
        Public Setting5 As Integer
        Public Setting6 As Integer
        Public Setting7 As Integer

        Public ContinuousBufferA() As Integer
        Public ContinuousCount As Integer
        Public ContinuousBufferB() As Integer
        Public ContinuousBufferC() As Integer
        Public ContinuousBufferD() As Integer

        Public GridCommentFlag As Integer

        Public GridDisplay1 As Integer
        Public GridDisplay2 As Integer
        Public GridDisplay3 As Integer
        Public GridDisplay4 As Integer

        Public ExtraSetting1 As Integer
        Public ExtraSetting2 As Integer
        Public ExtraSetting3 As Integer

        ''' <summary>
        ''' Sizes each array by its upper bound. The index and continuous buffers get two slots (0
        ''' and 1), WeightBuffer sixteen (0 to 15) and FlagBuffer four (0 to 3). Earlier contents
        ''' are dropped, while BufferCount, ContinuousCount and the numeric settings keep their
        ''' values.
        ''' </summary>
        Sub AllocateBuffers()

            ReDim IndexBufferA(1)
            ReDim IndexBufferB(1)
            ReDim IndexBufferC(1)
            ReDim WeightBuffer(15)
            ReDim FlagBuffer(3)
            ReDim ContinuousBufferA(1)
            ReDim ContinuousBufferB(1)
            ReDim ContinuousBufferC(1)
            ReDim ContinuousBufferD(1)
        End Sub
    End Structure

End Class

End Namespace
