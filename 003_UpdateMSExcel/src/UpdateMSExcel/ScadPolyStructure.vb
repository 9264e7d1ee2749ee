Namespace UpdateMSExcel
''' <summary>
''' Records of the 3D polygon file ($Poly3D2) and the 3D detail files ($Detail*), filled field by
''' field by SIRCADReadHAI.ReadPolygonArrayNew and ReadDetailArrayNew. Arrays run from index 1.
''' </summary>
Public Class ScadPolyStructure

    ''' <summary>
    ''' Polygon3DPointStructure and Detail3DPointStructure have the same three Double fields but are
    ''' distinct types, so a point moves between polygon and detail records only by copying X, Y and
    ''' Z one by one.
    ''' </summary>
    Public Structure Polygon3DPointStructure
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

    ''' <summary>
    ''' In a new value XYZ is Nothing and must be sized before any point is stored. For example
    ''' ReDim XYZ(n) gives indices 0 to n, of which 1 to n are used since arrays run from index 1.
    ''' Nothing here ties PointNum to that length.
    ''' </summary>
    Public Structure Polygon3DSolidStructure
        Public PointNum As Integer
        Public PointFlag As Double
        Public PointNot As Integer
        Public XYZ() As Polygon3DPointStructure
    End Structure

    ''' <summary>
    ''' Being a structure, a copy of a record gets its own scalar fields but shares the SolidN array
    ''' with the original. Writing SolidN(i) through either copy shows in both, while a ReDim on one
    ''' copy gives only that copy a new array.
    ''' </summary>
    Public Structure Polygon3DStructure
        Public LineID As Integer
        Public SolidNum As Integer
        Public SakuzuFlag As Long
        Public HaiFile As String
        Public HaiRec As Integer
        Public Det3DRec As Long
        Public StaFile As String
        Public StaRec As Integer
        Public Buzai1 As Double
        Public FgoID As Integer
        Public FgoName As String
        Public Buzai2 As Double
        Public SinSx As Double
        Public SinSy As Double
        Public SinSz As Double
        Public SinEx As Double
        Public SinEy As Double
        Public SinEz As Double
        Public SolidN() As Polygon3DSolidStructure
        Public kabU As Long
        Public kabD As Long
        Public kabL As Long
        Public kabR As Long
        Public kabM As Long
        ''' <summary>Rebar materials, set from $MateFileBar.</summary>
        Public Syukin As String
        Public ObiAbara As String
    End Structure

    Public Structure Detail3DPointStructure
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

    ''' <summary>
    ''' Same layout as Polygon3DSolidStructure but a separate type; XYZ is likewise Nothing until
    ''' sized.
    ''' </summary>
    Public Structure Detail3DBlockStructure
        Public PointNum As Integer
        Public PointFlag As Double
        Public PointNot As Integer
        Public XYZ() As Detail3DPointStructure
    End Structure

    ''' <summary>A hoop (ObiAbara) or tie-bar (Panel) block.</summary>
    Public Structure Detail3DHoopStructure
        Public OrgData() As Detail3DPointStructure
        Public HoopMark As String
        Public Hoop As String
        Public Mate As String
        Public SpFlag As Integer
        Public Typ As Integer
        Public Pit As Integer
        ''' <summary>
        ''' HoopNum and the length of HoopData are independent fields, and nothing in this type
        ''' keeps them equal, so code that resizes HoopData must set HoopNum itself.
        ''' </summary>
        Public HoopNum As Integer
        Public HoopData() As Detail3DBlockStructure
    End Structure

    ''' <summary>
    ''' Vec and OrgData are single nested structures, not arrays, so in a new value they hold zeros
    ''' rather than Nothing, unlike XYZ.
    ''' </summary>
    Public Structure Detail3DMainStructure
        Public PointNum As Integer
        Public PointFlag As Double
        Public PointNot As Integer
        Public XYZ() As Detail3DPointStructure
        Public Vec As Detail3DPointStructure
        Public OrgData As Detail3DPointStructure
    End Structure

    ''' <summary>A concentrated main bar with its anchorage blocks at both ends.</summary>
    Public Structure Detail3DShukinStructure
        Public TkeiMark As String
        Public Tkei As String
        Public Mate As String
        Public Main As Detail3DMainStructure
        ''' <summary>
        ''' TeiBlockNum1 and TeiBlockNum2 are stored apart from TeiBlock1 and TeiBlock2, and nothing
        ''' ties either count to its array's length.
        ''' </summary>
        Public TeiBlockNum1 As Integer
        Public PlateFlg1 As Integer
        Public TeiBlockNum2 As Integer
        Public PlateFlg2 As Integer
        Public TeiBlock1() As Detail3DBlockStructure
        Public TeiBlock2() As Detail3DBlockStructure
    End Structure

    ''' <summary>Web bars of one hoop block.</summary>
    Public Structure Detail3DFukuStructure
        ''' <summary>
        ''' Each group has three parallel arrays. Nothing keeps ST, ED and Info of one group the
        ''' same length, nor ties Num1 or Num2 to them.
        ''' </summary>
        Public Num1 As Integer
        Public ST_XYZ1() As Detail3DPointStructure
        Public ED_XYZ1() As Detail3DPointStructure
        Public Info_XYZ1() As Detail3DPointStructure
        Public Num2 As Integer
        Public ST_XYZ2() As Detail3DPointStructure
        Public ED_XYZ2() As Detail3DPointStructure
        Public Info_XYZ2() As Detail3DPointStructure
    End Structure

    Public Structure Detail3DKaburiStructure
        Public Top As Integer
        Public BTM As Integer
        Public Lft As Integer
        Public Rgt As Integer
    End Structure

    Public Structure Detail3DDanmenStructure
        Public BB As Double
        Public DD As Double
    End Structure

    ''' <summary>One column or girder part of $Detail2_Col / $Detail2_Gir.</summary>
    Public Structure srDetail3D2Structure
        Public Fgo As String
        Public StX As Integer
        Public StY As Integer
        Public StZ As Integer
        Public StO As Integer
        Public EnX As Integer
        Public EnY As Integer
        Public EnZ As Integer
        Public StPos As Detail3DPointStructure
        Public EdPos As Detail3DPointStructure
        Public XVec As Detail3DPointStructure
        Public YVec As Detail3DPointStructure
        Public STA1 As String
        Public STA2 As String
        Public STA3 As String
        Public Maru As Integer
        Public Danmen() As Detail3DDanmenStructure
        ''' <summary>
        ''' ObiAbaraKaburi is a nested structure, so it is always present, with zeros in a new
        ''' value.
        ''' </summary>
        Public ObiAbaraKaburi As Detail3DKaburiStructure
        ''' <summary>
        ''' Danmen, ObiAbara, Shukin, Fuku and Panel are each Nothing in a new value. Where a count
        ''' field sits beside an array it is stored apart from the array's length, and Danmen and
        ''' Fuku have no count of their own.
        ''' </summary>
        Public ObiAbaraBlockN As Integer
        Public ObiAbara() As Detail3DHoopStructure
        Public ShukinNum As Integer
        Public Shukin() As Detail3DShukinStructure
        Public Fuku() As Detail3DFukuStructure
        Public PanelBlockN As Integer
        Public Panel() As Detail3DHoopStructure
    End Structure

    Public Structure KisoKuiBlockStructure
        Public Bui As Integer
        Public KEIJYO As Integer
        Public PosN As Integer
        Public Pos() As Detail3DPointStructure
        ''' <summary>
        ''' R and Deg are Single, with about seven significant digits, unlike the Double coordinates
        ''' in Pos. Storing a Double here narrows it and needs CSng under Option Strict On.
        ''' </summary>
        Public R As Single
        Public Deg As Single
    End Structure

    Public Structure KisoKuiTekStructure
        Public ID As Integer
        Public Tkei As String
        Public BlockN As Integer
        Public Block() As KisoKuiBlockStructure
    End Structure

    ''' <summary>One foundation or pile part of $Detail_Kiso$ / $Detail_Kui$.</summary>
    Public Structure Detail3D_KisoKuiStructure
        Public Fgo As String
        Public Hx As Integer
        Public Hy As Integer
        Public Hz As Integer
        Public StPos As Detail3DPointStructure
        Public EdPos As Detail3DPointStructure
        Public STA1 As String
        Public STA2 As String
        Public STA3 As String
        Public Typ As Integer
        ''' <summary>
        ''' TekNum is a Long, but array bounds are Integer-sized, so Tek cannot hold as many entries
        ''' as TekNum could count.
        ''' </summary>
        Public TekNum As Long
        Public Tek() As KisoKuiTekStructure
    End Structure

    ''' <summary>A placement on the grid.</summary>
    Public Structure HaitiIti
        Public X As Integer
        Public Y As Integer
        Public Z As Integer
    End Structure

    ''' <summary>Steel section shapes.</summary>
    Public Enum TekkotsuShape As Integer
        NoType = 0
        H
        Hx
        Hy
        Box_x
        Box_y
        Box_CFT_x
        Box_CFT_y
        Pipe
        Pipe_CFT
        Cross
        Channel_L
        Channel_R
        TU
        TD
        TL
        TR
        LXRU
        LXRD
        LXLU
        LXLD
        LYUR
        LYDR
        LYUL
        LYDL
        LHXRU
        LHXRD
        LHXLU
        LHXLD
        LHYUR
        LHYDR
        LHYUL
        LHYDL
    End Enum
End Class
End Namespace
