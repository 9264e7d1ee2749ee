' Holds values shared across the UpdateMSExcel namespace: a module of name strings, fixed table
' lengths and small Double values, plus a class of Shared Boolean switches. Module members and
' Shared fields each exist once per process, so every caller in the assembly reads the same copy.
' Only ConvCatKey, DevMode and the switches can change at run time, and any code may change them
' at any time.
Namespace UpdateMSExcel
Module SIRCADConstants

    Public Const SystemName = "SIRCAD"
    Public Const SystemExtension = "sir"
    Public Const CompressLZH = "DATA.LZH"
    Public Const CompressData = "DATA.CAB"
    Public Const CompressTitle = "DATA.TTL"
    Public Const AllPolyFile = "$Poly3D$"
    Public Const AllPolyNewFile = "$Poly3D2"
    Public Const Detail3DFile = "$Detail$"
    Public Const Detail3DLinkFile = "$DetailLink$"
    Public Const DetailNewFile_Col = "$Detail2_Col"
    Public Const DetailNewFile_Gir = "$Detail2_Gir"
    Public Const DetailNewFile_Kis = "$Detail_Kiso$"
    Public Const DetailNewFile_Kui = "$Detail_Kui$"
    Public Const MaterialFile_Conc = "$MateFileConc"
    Public Const MaterialFile_Rebar = "$MateFileBar"
    Public Const MaterialFile_Steel = "$MateFileSteel"

    ''' <summary>
    ''' RegSec2's value is the same text as the section literal that ScadTool.CheckConvertArea
    ''' passes to GetSetting, so the two must be changed together.
    ''' </summary>
    Public Const RegSec1 = "SIRCAD Setting"
    Public Const RegSec2 = "SSC Setting"

    Public Const JikuAki As Double = 2000.0R

    ''' <summary>
    ''' Starts as Nothing and has no initializer, so any code reading it before something assigns it
    ''' gets Nothing.
    ''' </summary>
    Public ConvCatKey As String

    ''' <summary>
    ''' EPS works out to 0.00001 and Zgosa to 0.000001; both are written as reciprocals so the
    ''' exponent is easy to read.
    ''' </summary>
    Public Const EPS As Double = 1.0R / 100000.0R
    Public Const Zgosa As Double = 1.0R / 1000000.0R

    ''' <summary>
    ''' Friend limits this mutable value to the assembly; it starts at 1.
    ''' </summary>
    Friend DevMode As Integer = 1

    '部材配置の配置テーブルの数で定義している平型鋼板の場合の数字
    Public Const FFxSTAxLEN As Long = 128
    Public Const FFxHAITIxLEN As Long = 64
    Public Const FFxFUKASHIxLEN As Long = 32

    Public Const RCxSTAxLEN As Long = 256
    ''' <summary>
    ''' Defined from RCxSTAxLEN, so changing that constant changes this one too (both are 256).
    ''' </summary>
    Public Const SCxSTAxLEN As Long = RCxSTAxLEN
    Public Const RCxHAITIxLEN As Int32 = 64
    Public Const FCCxHAITIxLEN As Int32 = 96
    Public Const RCxFUKASHIxLEN As Long = 32

    Public Const SCxHAITIxLEN As Int32 = 64
    Public Const SCxJOINTxLEN As Long = 8

    Public Const PPxHAITIxLEN As Long = 64

    Public Const RGxSTAxLEN As Long = 256
    Public Const SGxSTAxLEN As Long = 128

    Public Const RGxHAITIxLEN As Long = 96
    Public Const GGTxHAITIxLEN As Long = 128
    Public Const RGxFUKASHIxLEN As Long = 32

    Public Const SGxHAITIxLEN As Long = 96
    Public Const SGxJOINTxLEN As Long = 12

    Public Const KORECxHAITIxLEN As Long = 6
    Public Const KOBTxHAITIxLEN As Long = 96

    Public Const SLxSTAxLEN As Long = 256
    Public Const VOIDxSTAxLEN As Long = 256

    Public Const SLABxHAITIxLEN As Long = 160

    Public Const WWxSTAxLEN As Long = 128
    Public Const BWxSTAxLEN As Long = 256
    Public Const KKxSTAxLEN As Long = 128

    Public Const WWxHAITIxLEN As Long = 128
    Public Const WWTxHAITIxLEN As Long = 160
    Public Const WWxFUKASHIxLEN As Long = 8

    Public Const XWxHAITIxLEN As Long = 128

    Public Const VBRAxSTAxLEN As Long = 64
    Public Const VVTxHAITIxLEN As Long = 96

    Public Const BRACxSTAxLEN As Long = 64
    Public Const HBRAxHAITIxLEN As Long = 96
    Public Const VBRAxHAITIxLEN As Long = 96

    Public Const YUKAxHAITIxLEN As Long = 64
    ''' <summary>
    ''' Derived as 89 * 64 = 5696.
    ''' </summary>
    Public Const YUKAxSTAxLEN As Long = 89 * 64

    Public Const KABExHAITIxLEN As Long = 64
    ''' <summary>
    ''' Derived as 53 * 64 = 3392.
    ''' </summary>
    Public Const KABExSTAxLEN As Long = 53 * 64

End Module

''' <summary>
''' Only Shared Boolean fields, so the class is a global switch board and never needs an instance;
''' setting a flag changes it for every reader in the process.
''' </summary>
Public Class ConvertSIRCADSettingData

    ''' <summary>
    ''' Seventeen switches start True and five start False, so any feature guarded by a False switch
    ''' stays off unless code turns it on.
    ''' </summary>
    Public Shared KisoFlag As Boolean = True
    Public Shared KuiFlag As Boolean = True
    Public Shared KuiKisoGroupFlag As Boolean = True
    Public Shared RChaiFlag As Boolean = True
    Public Shared SChaiFlag As Boolean = True
    Public Shared RPhaiFlag As Boolean = True
    Public Shared SPhaiFlag As Boolean = True
    Public Shared RGhaiFlag As Boolean = True
    Public Shared SGhaiFlag As Boolean = True
    Public Shared RBhaiFlag As Boolean = True
    Public Shared SBhaiFlag As Boolean = True
    Public Shared SLhaiFlag As Boolean = True
    Public Shared WWhaiFlag As Boolean = True
    Public Shared OOhaiFlag As Boolean = True
    Public Shared VBhaiFlag As Boolean = True
    Public Shared BchaiFlag As Boolean = True
    Public Shared DeleteRevitModelFlag As Boolean = False
    Public Shared PolyParam1 As Boolean = False
    Public Shared PolyParam2 As Boolean = True
    Public Shared PolyParam3 As Boolean = False
    Public Shared PolyParam4 As Boolean = False
    Public Shared SigutibuKentouFlag As Boolean = False
End Class
End Namespace
