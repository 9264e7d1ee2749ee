' Declares value-type record layouts; the class has no methods and one instance field, WWF, and
' every other member is a nested Structure. Several layouts repeat each other: FFxFUKASHI and
' RGxFUKASHI have the same fields, RCxFUKASHI adds MW, and VBRAxHAITI matches VVTxHAITI. Only two
' structures carry setup code. MSParamStructure.Init assigns P35, and SLABxHAITI.Initialize
' allocates the Point array, so code building those records must call them before reading the
' fields. Until assigned, String fields hold Nothing, numeric fields hold zero and Char fields
' hold Chr(0).
Namespace UpdateMSExcel
Public Class ScadHAIStructure

    ''' <summary>
    ''' WWF is held by value, so reading it into a local gives a copy. Changing LW or RW on that
    ''' copy leaves WWF unchanged until the copy is assigned back.
    ''' </summary>
    Public WWF As WWxFUKASHI

    ''' <summary>
    ''' Start and end coordinates are Single and include Z values (STZ, Enz). HBRAxHAITI has the
    ''' same order without Z, but uses Integer for STX, STY, ENX and ENY. Copying into it narrows
    ''' those values, and CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Structure BRACxHAITI

        Dim FUGO As String
        Dim Lvl As String

        Dim STX As Single
        Dim STY As Single
        Dim STZ As Single

        Dim Slvl As Single
        Dim Sdx As Single
        Dim Sdy As Single
        Dim SPIN As String

        Dim ENX As Single
        Dim ENY As Single
        Dim Enz As Single

        Dim Elvl As Single
        Dim Edx As Single
        Dim Edy As Single
        Dim EPIN As String

        Dim Danmen As String
        Dim Space As String

    End Structure

    ''' <summary>
    ''' The Fks_ and Kbr_ groups each have five Integer entries ending in L, D, R, U and M, one more
    ''' than the four-entry LW/DW/RW/UW sets of the FUKASHI structures. KKAI is Integer while KLVL
    ''' and KLVL2 are Single.
    ''' </summary>
    Structure FCCxHAITI
        Dim Fugo As String '符号
        Dim Yori As String
        Dim YORIX As Single
        Dim YORIY As Single
        Dim Rotate As Single
        Dim KKAI As Integer
        Dim KLVL As Single
        Dim KLVL2 As Single
        Dim Dummy As String
        Dim Fks_L As Integer
        Dim Fks_D As Integer
        Dim Fks_R As Integer
        Dim Fks_U As Integer
        Dim Fks_M As Integer
        Dim Kbr_L As Integer
        Dim Kbr_D As Integer
        Dim Kbr_R As Integer
        Dim Kbr_U As Integer
        Dim Kbr_M As Integer
        Dim Space As String
    End Structure

    ''' <summary>
    ''' Same fields, order and types as RGxFUKASHI; RCxFUKASHI adds MW before Space. Each of the
    ''' four corner groups pairs a String (LDS, RDS, RUS, LUS) with Integer x and y fields.
    ''' </summary>
    Structure FFxFUKASHI
        Dim LW As Integer
        Dim DW As Integer
        Dim RW As Integer
        Dim UW As Integer
        Dim LDS As String
        Dim LDx As Integer
        Dim LDy As Integer
        Dim RDS As String
        Dim RDx As Integer
        Dim RDy As Integer
        Dim RUS As String
        Dim RUx As Integer
        Dim RUy As Integer
        Dim LUS As String
        Dim LUx As Integer
        Dim LUy As Integer
        Dim Space As String
    End Structure


    ''' <summary>
    ''' Shares Yori, YORIX, YORIY, Rotate, KKAI and KLVL with FCCxHAITI. It adds JIKU and a Single
    ''' Angle, and drops KLVL2 and the Fks_/Kbr_ groups.
    ''' </summary>
    Structure FFxHAITI
        Dim FUGO As String
        Dim Yori As String
        Dim YORIX As Single
        Dim YORIY As Single
        Dim Rotate As Single
        Dim JIKU As String
        Dim Angle As Single
        Dim KKAI As Integer
        Dim KLVL As Single
        Dim Space As String
    End Structure

    ''' <summary>
    ''' Endpoints are Integer STX/STY and ENX/ENY, each followed by Single Sdx/Sdy or Edx/Edy. After
    ''' them come the four-side widths and a Kbr_ set without the M entry. The record ends with the
    ''' JOLF, JOLL, JORF and JORL fields, which on their own make up SGxJOINT.
    ''' </summary>
    Structure GGTxHAITI
        Dim Fugo As String

        Dim STX As Integer
        Dim STY As Integer
        Dim Sdx As Single
        Dim Sdy As Single

        Dim ENX As Integer
        Dim ENY As Integer
        Dim Edx As Single
        Dim Edy As Single

        Dim Level As Integer

        Dim LW As Integer
        Dim DW As Integer
        Dim RW As Integer
        Dim UW As Integer

        Dim YORIT As String
        Dim YORIS As Single
        Dim LSUIHEI As Single 'Integer から Single に変更
        Dim RSUIHEI As Single 'Integer から Single に変更

        Dim Kbr_L As Integer
        Dim Kbr_D As Integer
        Dim Kbr_R As Integer
        Dim Kbr_U As Integer

        Dim LteiF As Integer
        Dim RteiF As Integer

        ''' <summary>
        ''' The start group (GS_) and end group (GE_) have the same shape: one Integer followed by
        ''' three U and three D strings.
        ''' </summary>
        Dim GS_KEI As Integer
        Dim GS_U1 As String
        Dim GS_U2 As String
        Dim GS_U3 As String
        Dim GS_D1 As String
        Dim GS_D2 As String
        Dim GS_D3 As String

        Dim GE_KEI As Integer
        Dim GE_U1 As String
        Dim GE_U2 As String
        Dim GE_U3 As String
        Dim GE_D1 As String
        Dim GE_D2 As String
        Dim GE_D3 As String

        Dim JOLF As String
        Dim JOLL As Single
        Dim JORF As String
        Dim JORL As Single

        ''' <summary>
        ''' PST and PEN are Strings, unlike the SPIN/EPIN pin fields of the brace structures, which
        ''' sit beside their endpoint coordinates.
        ''' </summary>
        Dim PST As String
        Dim PEN As String

        Dim SYORIT As String
        Dim SYORIS As Single

        Dim Space As String

    End Structure


    ''' <summary>
    ''' Field order and types match YUKAxBRACH in ScadSTAStructure, where STX/STY/ENX/ENY are named
    ''' Xi/Yi/Xj/Yj; only the trailing Space is extra here. Moving data between the two is therefore
    ''' a one-to-one field mapping.
    ''' </summary>
    Structure HBRAxHAITI
        Dim Fugo As String
        Dim Lvl As String

        Dim STX As Integer
        Dim STY As Integer

        Dim Slvl As Single
        Dim Sdx As Single
        Dim Sdy As Single
        Dim SPIN As String

        Dim ENX As Integer
        Dim ENY As Integer

        Dim Elvl As Single
        Dim Edx As Single
        Dim Edy As Single
        Dim EPIN As String

        Dim Danmen As String
        Dim Space As String
    End Structure

    ''' <summary>
    ''' Endpoints are the Integer pairs Xi/Yi and Xj/Yj, the same naming KABExVBRAH uses. Each of
    ''' YORIT, LRT, DWT and UPT is followed by a Single in the next field.
    ''' </summary>
    Structure KABExHAITI
        Dim FUGO As String
        Dim Xi As Integer
        Dim Yi As Integer
        Dim Xj As Integer
        Dim Yj As Integer
        Dim YORIT As String
        Dim YORII As Single
        Dim LRT As String
        Dim LRI As Single

        Dim DWT As String
        Dim DWI As Single
        Dim UPT As String
        Dim UPI As Single

        Dim Space As String
    End Structure

    ''' <summary>
    ''' SIGL and SIGR are Char here, while SGxJOINT declares fields of the same names as String. An
    ''' unset Char holds Chr(0), not Nothing, so a test for "not set" differs between the two.
    ''' </summary>
    Structure KOBAxHAITI
        Dim FUGO As String

        Dim STX As Integer
        Dim STY As Integer
        Dim Sdx As Single
        Dim Sdy As Single

        Dim ENX As Integer
        Dim ENY As Integer
        Dim Edx As Single
        Dim Edy As Single

        Dim Level As Integer

        Dim LW As Integer
        Dim DW As Integer
        Dim RW As Integer
        Dim UW As Integer


        Dim LDS As String
        Dim LDx As Integer
        Dim LDy As Integer
        Dim RDS As String
        Dim RDx As Integer
        Dim RDy As Integer

        Dim YORIT As String
        Dim YORIS As Single
        Dim SIGL As Char
        Dim SIGR As Char
        Dim Space As String

    End Structure

    ''' <summary>
    ''' Holds two numbers only, with no Space field.
    ''' </summary>
    Structure KORECxHAITI
        Dim RecNum As Integer       '配置の文字数
        ''' <summary>
        ''' Long is 64-bit, so HeadRec can hold values past Integer.MaxValue (2,147,483,647), while
        ''' RecNum stays a 32-bit Integer.
        ''' </summary>
        Dim HeadRec As Long         'ファイルの位置
    End Structure

    Structure MSParamStructure
        Dim P35 As Single '間隔MS
        ''' <summary>
        ''' A newly declared instance has P35 = 0; only after Init does it read 40. Calling Init
        ''' again overwrites any value set since.
        ''' </summary>
        Sub Init()
            P35 = 40
        End Sub
    End Structure

    Structure PPxHAITI
        Dim FUGO As String  ' 通芯符号     char  2
        ''' <summary>
        ''' The trailing comments list 2 bytes for int and 4 for float, but a .NET Integer occupies
        ''' 4 bytes. Mapping these fields to that byte layout must convert the Integer fields rather
        ''' than copy their in-memory form.
        ''' </summary>
        Dim STX As Integer   ' 通芯方向始端X   int   2
        Dim STY As Integer   ' 通芯方向始端Y   int   2
        Dim YORIX As Single  ' 間隔        float 4
        Dim YORIY As Single  ' 間隔        float 4
        Dim Angle As Single  ' 回転角      float 4
        Dim PUP As String   ' 上階符号      char  1
        Dim PDW As String   ' 下階符号
        Dim Space As String     ' 所属文字列 char 8
    End Structure

    Structure RCxFUKASHI
        Dim LW As Integer
        Dim DW As Integer
        Dim RW As Integer
        Dim UW As Integer
        Dim LDS As String
        Dim LDx As Integer
        Dim LDy As Integer
        Dim RDS As String
        Dim RDx As Integer
        Dim RDy As Integer
        Dim RUS As String
        Dim RUx As Integer
        Dim RUy As Integer
        Dim LUS As String
        Dim LUx As Integer
        Dim LUy As Integer
        Dim MW As Integer
        Dim Space As String
    End Structure

    ''' <summary>
    ''' One YORI string is followed by two Single pairs, TYORIX/TYORIY and BYORIX/BYORIY, where
    ''' FFxHAITI has a single YORIX/YORIY pair.
    ''' </summary>
    Structure RCxHAITI
        Dim FUGO As String
        Dim YORI As String
        Dim TYORIX As Single
        Dim TYORIY As Single
        Dim BYORIX As Single
        Dim BYORIY As Single
        Dim SYUTENI As String
        Dim SYUTENT As String
        Dim Angle As Single
        Dim Space As String
    End Structure


    Structure RGxFUKASHI
        Dim LW As Integer
        Dim DW As Integer
        Dim RW As Integer
        Dim UW As Integer
        Dim LDS As String
        Dim LDx As Integer
        Dim LDy As Integer
        Dim RDS As String
        Dim RDx As Integer
        Dim RDy As Integer
        Dim RUS As String
        Dim RUx As Integer
        Dim RUy As Integer
        Dim LUS As String
        Dim LUx As Integer
        Dim LUy As Integer
        Dim Space As String
    End Structure

    ''' <summary>
    ''' Follows SGxHAITI field for field, except that SGxHAITI has Osae and a Single YORI where this
    ''' has YORIT and YORIS. A String (STLCR, ENLCR) precedes each Integer endpoint pair.
    ''' </summary>
    Structure RGxHAITI
        Dim FUGO As String
        Dim YORIT As String
        Dim YORIS As Single
        Dim LSUIHEI As Single 'Integer から Single に変更
        Dim RSUIHEI As Single 'Integer から Single に変更
        Dim Level As Single
        Dim STLCR As String
        Dim STX As Integer
        Dim STY As Integer
        Dim ENLCR As String
        Dim ENX As Integer
        Dim ENY As Integer
        Dim DELNG As Single
        Dim DESIN As Single
        Dim DEATU As Single
        Dim Space As String
    End Structure

    ''' <summary>
    ''' Two Single fields, XANGLE and YANGLE, are held here, where most other records carry a single
    ''' Angle.
    ''' </summary>
    Structure SCxHAITI
        Dim FUGO As String
        Dim WXYORI As Single
        Dim WYYORI As Single
        Dim FXLCR As String
        Dim FXYORI As Single
        Dim FYLCR As String
        Dim FYYORI As Single
        Dim XANGLE As Single
        Dim YANGLE As Single

        Dim Space As String
    End Structure

    ''' <summary>
    ''' Holds one String-plus-Single pair (JOIF/JOIL), where SGxJOINT holds a left pair and a right
    ''' pair.
    ''' </summary>
    Structure SCxJOINT
        Dim JOIF As String
        Dim JOIL As Single
        Dim SIGU As String
        Dim SIGD As String
        Dim Space As String
    End Structure

    Structure SGxHAITI
        Dim FUGO As String
        Dim Osae As String
        Dim YORI As Single
        Dim LSUIHEI As Single 'Integer から Single に変更する
        Dim RSUIHEI As Single 'Integer から Single に変更する
        Dim Level As Single
        Dim STLCR As String
        Dim STX As Integer
        Dim STY As Integer
        Dim ENLCR As String
        Dim ENX As Integer
        Dim ENY As Integer
        Dim DELNG As Single
        Dim DESIN As Single
        Dim DEATU As Single
        Dim Space As String
    End Structure


    ''' <summary>
    ''' Unlike most structures in this class it has no Space field, and SIGL/SIGR are Strings rather
    ''' than the Chars used in KOBAxHAITI and YUKAxHAITI.
    ''' </summary>
    Structure SGxJOINT
        Dim JOLF As String
        Dim JOLL As Single
        Dim JORF As String
        Dim JORL As Single
        Dim SIGL As String
        Dim SIGR As String
    End Structure


   
    Structure SLABxPOINT

        ' スラブ入力座標の構造体
        Dim Tx As Integer   '通に対する左右位置0:通上 1:通左 -1:通右
        Dim Ty As Integer   '通に対する上下位置0:通上 1:通下 -1:通上
        Dim DX As Single    '通からのオフセット_τ
        Dim DY As Single    '通からのオフセット_τ
    End Structure

    ''' <summary>
    ''' Point is an array reference, so assigning one SLABxHAITI to another shares the same points,
    ''' and an edit through either copy shows in both.
    ''' </summary>
    Structure SLABxHAITI
        Dim FUGO As String
        Dim Corner As Integer
        Dim Point() As SLABxPOINT
        Dim Osae As String
        Dim Level As Integer
        Dim UW As Integer
        Dim DW As Integer
        Dim Space As String

        ''' <summary>
        ''' ReDim Point(8) creates nine zeroed SLABxPOINT entries, indices 0 to 8. Point stays
        ''' Nothing until this runs. A second call discards existing points because Preserve is not
        ''' used.
        ''' </summary>
        Public Sub Initialize()
            ReDim Point(8)
        End Sub

    End Structure

    ''' <summary>
    ''' Same fields and order as VVTxHAITI, where FUGO is spelled Fugo, which VB treats as the same
    ''' identifier. Both hold Integer endpoints, four Single DX/DY pairs and four Single YY values.
    ''' </summary>
    Structure VBRAxHAITI
        Dim FUGO As String
        Dim STX As Integer
        Dim STY As Integer
        Dim ENX As Integer
        Dim ENY As Integer
        Dim DX1 As Single
        Dim DY1 As Single
        Dim DX2 As Single
        Dim DY2 As Single
        Dim DX3 As Single
        Dim DY3 As Single
        Dim DX4 As Single
        Dim DY4 As Single
        Dim YY1 As Single
        Dim YY2 As Single
        Dim YY3 As Single
        Dim YY4 As Single
        Dim Space As String
    End Structure

    Structure VVTxHAITI
        Dim Fugo As String
        Dim STX As Integer
        Dim STY As Integer
        Dim ENX As Integer
        Dim ENY As Integer
        Dim DX1 As Single
        Dim DY1 As Single
        Dim DX2 As Single
        Dim DY2 As Single
        Dim DX3 As Single
        Dim DY3 As Single
        Dim DX4 As Single
        Dim DY4 As Single
        Dim YY1 As Single
        Dim YY2 As Single
        Dim YY3 As Single
        Dim YY4 As Single
        Dim Space As String
    End Structure

    ''' <summary>
    ''' Repeats the PartFlag through TAREDE fields of WWxHAITI and adds Single STXP/STYP/ENXP/ENYP
    ''' next to the Integer endpoints. It also adds Integer flags, where LFlag and RFlag are each
    ''' followed by an Integer (LITI, RITI).
    ''' </summary>
    Structure WWTxHAITI

        Dim WFUGO As String
        Dim KFUGO As String
        Dim STX As Integer
        Dim STY As Integer
        Dim STXP As Single
        Dim STYP As Single
        Dim ENX As Integer
        Dim ENY As Integer
        Dim ENXP As Single
        Dim ENYP As Single
        Dim YORIT As String
        Dim YORIS As Single
        Dim PartFlag As String
        Dim LSODEITI As String
        Dim LSODEDE As Single
        Dim RSODEITI As String
        Dim RSODEDE As Single
        Dim KOSIITI As String
        Dim KOSIDE As Single
        Dim TAREITI As String
        Dim TAREDE As Single
        Dim LW As Integer
        Dim RW As Integer
        Dim UFlag As Integer
        Dim DFlag As Integer
        Dim LFlag As Integer
        Dim LITI As Integer
        Dim RFlag As Integer
        Dim RITI As Integer

        Dim Space As String

    End Structure

    ''' <summary>
    ''' Two-side counterpart of the four-side FUKASHI structures, holding only LW and RW; it is the
    ''' type of the class field WWF.
    ''' </summary>
    Structure WWxFUKASHI
        Dim LW As Integer
        Dim RW As Integer
        Dim Space As String

    End Structure

    ''' <summary>
    ''' DMY1 and DMY2 each sit before an Integer endpoint pair, in the place STLCR and ENLCR take in
    ''' RGxHAITI.
    ''' </summary>
    Structure WWxHAITI
        Dim WFUGO As String
        Dim KFUGO As String
        Dim YORIT As String
        Dim YORIS As Single
        Dim DMY1 As String
        Dim STX As Integer
        Dim STY As Integer
        Dim DMY2 As String
        Dim ENX As Integer
        Dim ENY As Integer
        Dim DELNG As Single
        Dim PartFlag As String
        Dim LSODEITI As String
        Dim LSODEDE As Single
        Dim RSODEITI As String
        Dim RSODEDE As Single
        Dim KOSIITI As String
        Dim KOSIDE As Single
        Dim TAREITI As String
        Dim TAREDE As Single
        Dim Space As String

    End Structure

    ''' <summary>
    ''' Shares the endpoint fields STX through ENYP with WWTxHAITI. DW and UW are Single here, each
    ''' preceded by a String (DWITI, UWITI), unlike the Integer DW/UW of the FUKASHI structures.
    ''' </summary>
    Structure XWxHAITI
        Dim WFUGO As String
        Dim KFUGO As String
        Dim STX As Integer
        Dim STY As Integer
        Dim STXP As Single
        Dim STYP As Single
        Dim ENX As Integer
        Dim ENY As Integer
        Dim ENXP As Single
        Dim ENYP As Single

        Dim LW As Integer
        Dim RW As Integer
        Dim DWITI As String
        Dim DW As Single
        Dim UWITI As String
        Dim UW As Single
        Dim YORIT As String
        Dim YORIS As Single
        Dim Space As String

    End Structure

    ''' <summary>
    ''' Two Integer endpoint pairs are followed by Single DEX/DEY. The Char flags SIGL and SIGR come
    ''' last, after Space.
    ''' </summary>
    Structure YUKAxHAITI
        Dim FUGO As String ' 符号
        Dim STX As Integer ' 開始座標X
        Dim STY As Integer ' 開始座標Y
        Dim ENX As Integer ' 終了座標X
        Dim ENY As Integer ' 終了座標Y
        Dim DEX As Single ' デルタＸ
        Dim DEY As Single ' デルタＹ
        Dim Space As String ' その他
        Dim SIGL As Char ' LEVEL 2003.1.30
        Dim SIGR As Char ' LEVEL 2003.1.30

    End Structure

End Class
End Namespace
