' Declares records whose array fields stay Nothing until each structure's Initialize runs ReDim
' with fixed upper bounds. PoiStructure is the one exception: its Rec array takes a bound from
' SIRCADdata.Nspz. Several records hold the smaller types declared later in the class, for example
' WHAIKIN in BWxSTA and WWxSTA, KAIKO in KKxSTA, SCxDANMEN in SCxSTA, and the KABEx and YUKAx row
' types in KABExSTA and YUKAxSTA. Structures with no array field, such as FFxSTA, VBRAxSTA and
' SGxSTA, have no Initialize and can be filled as soon as they are declared. Assigning one record
' to another copies array references, not elements, so the two copies share their arrays.
Namespace UpdateMSExcel
Public Class ScadSTAStructure

    Structure PoiStructure
        Dim Num As Integer
        Dim Fugo() As String
        Dim Rec(,) As Integer

        ''' <summary>
        ''' Num is set to 0 before the ReDims, so Fugo gets one slot and Rec gets one row. With Nspz
        ''' = 3, Rec is 1 by 5 (indices 0..0, 0..4). ReDim Preserve can change only the last
        ''' dimension of a two-dimensional array, so adding rows to Rec needs a new array and an
        ''' element copy.
        ''' </summary>
        Public Sub Initialize()
            Num = 0
            ReDim Fugo(Num)
            ReDim Rec(Num, SIRCADdata.Nspz + 1)
        End Sub

    End Structure

    Structure BRACxSTA
        Dim FUGO As String ''ﾌｧｲﾙ名
        Dim Pat As String ''配置
        Dim Sunpo() As Single ''寸法
        Dim MAT As String ''材質
        Dim Space As String ''その他
        Dim FileVersion As Integer '' ﾌｧｲﾙのバージョン

        Public Sub Initialize()
            ' Sunpo gets six Single entries, indices 0 to 5; a repeat call clears earlier values.
            ReDim Sunpo(5)
        End Sub

    End Structure

    Structure BWxSTA
        Dim FUGO As String
        Dim WTYP As String
        Dim ATU As Single
        Dim HTYP As String
        Dim HAI() As WHAIKIN
        Dim Space As String
        Dim Hoko As Integer '' 方向 '10/06/22
        Dim Fc As String '' Fc

        Public Sub Initialize()
            ' HAI gets thirteen WHAIKIN entries, indices 0 to 12, compared with five in WWxSTA.
            ReDim HAI(12)
        End Sub

    End Structure

    Structure KKxSTA
        Dim FUGO As String
        Dim DEN As String
        Dim Dat() As KAIKO
        Dim Space As String

        Public Sub Initialize()
            ' Dat gets five KAIKO entries, indices 0 to 4.
            ReDim Dat(4)
        End Sub

    End Structure

    ''' <summary>
    ''' Holds only scalar fields, so it needs no Initialize. Six Integer fields ending in NUM are
    ''' each followed by a String of the same prefix ending in KEI, for example DYNUM and DYKEI.
    ''' </summary>
    Structure FFxSTA
        Dim Dummy As String '基礎符号
        Dim Type As Integer '基礎形状
        Dim KEI As Single
        Dim Pit As Single
        Dim Aki As Single
        Dim BB1 As Single
        Dim BB2 As Single
        Dim FH1 As Single
        Dim FH2 As Single
        Dim STE As Single
        Dim GRI As Single
        Dim DYNUM As Integer
        Dim DYKEI As String
        Dim DTNUM As Integer
        Dim DTKEI As String
        Dim DNNUM As Integer
        Dim DNKEI As String
        Dim UYNUM As Integer
        Dim UYKEI As String
        Dim UTNUM As Integer
        Dim UTKEI As String
        Dim UNNUM As Integer
        Dim UNKEI As String
        Dim CX As Single
        Dim CY As Single
        Dim EX As Single
        Dim EY As Single
        Dim Typ As String '符号
        Dim KSOU As String
        Dim KLVL As Single
        Dim DXY As String
        Dim KUIT As String
        Dim KEI2 As Single
        Dim KEI3 As Single
        Dim KUIL As Single
        Dim KUIM As Integer
        Dim KUIDep As Single
        Dim Space As String

    End Structure

    Structure KABExSTA
        Dim FUGO As String
        Dim BUNX As Integer
        Dim BUNY As Integer
        Dim GridX As String
        Dim GridY As String
        Dim SPNX() As KABExSPANXH
        Dim SPNY() As KABExSPANYH
        Dim DMY1 As String
        Dim KOBH() As KABExKOBARIH
        Dim DMY2 As String
        Dim MABAH() As KABExMABASIRAH
        Dim DMY3 As String
        Dim VBRAH() As KABExVBRAH
        Dim DMY4 As String


        ''' <summary>
        ''' SPNX and SPNY get 16 entries each (0 to 15), and KOBH, MABAH and VBRAH get 21 each (0 to
        ''' 20). The DMY strings between them need no allocation.
        ''' </summary>
        Public Sub Initialize()
            ReDim SPNX(15)
            ReDim SPNY(15)
            ReDim KOBH(20)
            ReDim MABAH(20)
            ReDim VBRAH(20)
        End Sub

    End Structure


    Structure WWxSTA
        Dim FUGO As String
        Dim ATU As Integer
        Dim JYU As Single
        Dim Typ As String
        Dim HAI() As WHAIKIN
        ''' <summary>
        ''' KTN/KTK, KYN/KYK and KNN/KNK each pair an Integer with a String, the same pattern FFxSTA
        ''' uses for its NUM and KEI fields.
        ''' </summary>
        Dim KTN As Integer
        Dim KTK As String
        Dim KYN As Integer
        Dim KYK As String
        Dim KNN As Integer
        Dim KNK As String
        Dim OIB As String
        Dim Space As String '' 1997.04.08
        Dim Hoko As Integer '' 方向
        Dim Fc As String '' Fc

        Public Sub Initialize()
            ' HAI gets five WHAIKIN entries, indices 0 to 4.
            ReDim HAI(4)
        End Sub

    End Structure

    ''' <summary>
    ''' Scalar-only record with no Initialize. PP1 to PP5 are five separate Single fields rather
    ''' than an array, so code handling them must name each one.
    ''' </summary>
    Structure VBRAxSTA
        Dim FUGO As String
        Dim Pat As String
        Dim LL1 As Single
        Dim LL2 As Single
        Dim KEI As String
        Dim PP1 As Single
        Dim PP2 As Single
        Dim PP3 As Single
        Dim PP4 As Single
        Dim PP5 As Single
        Dim MAT As String
        Dim LHO As String
        Dim LBD As String
        Dim LTD As String
        Dim RHO As String
        Dim RBD As String
        Dim RTD As String
        Dim BKEI As Integer
        Dim BGYO As Integer
        Dim BRET As Integer
        Dim Space As String

    End Structure

    Structure YUKAxSTA
        Dim FUGO As String
        Dim BUNX As Integer
        Dim BUNY As Integer
        Dim PDx As Single
        Dim PDy As Single
        Dim Pflag As Integer    ' 1:パラペットＴＹＰＥあり
        Dim GridX As String
        Dim GridY As String
        Dim SpnX() As YUKAxSPANXH
        Dim SpnY() As YUKAxSPANYH
        Dim DMY1 As String

        Dim KOBH() As YUKAxKOBARIH
        Dim KABH() As YUKAxKABEH
        Dim DMY3 As String

        Dim SLBH() As YUKAxSLABH
        Dim DMY4 As String

        Dim BRAH() As YUKAxBRACH
        Dim DMY5 As String

        ''' <summary>
        ''' SpnX and SpnY get 16 entries (0 to 15), KOBH, KABH and BRAH get 21 (0 to 20), and SLBH
        ''' gets 37 (0 to 36). A write past these bounds throws IndexOutOfRangeException.
        ''' </summary>
        Public Sub Initialize()
            ReDim SpnX(15)
            ReDim SpnY(15)
            ReDim KOBH(20)
            ReDim KABH(20)
            ReDim SLBH(36)
            ReDim BRAH(20)
        End Sub

    End Structure

    Structure SCxSTA
        Dim Dan() As SCxDANMEN
        Dim FC As String
        Dim ProfileName As String
        Dim ProfileIndex As Integer ' プロファイルテーブルのインデックス
        Public Sub Initialize()
            ' Dan gets two SCxDANMEN entries, indices 0 and 1.
            ReDim Dan(1)
        End Sub
    End Structure

    Structure SLxSTA
        Dim FUGO1 As String
        Dim FUGO2 As String
        Dim FUGO3 As String
        Dim ATU As Single
        Dim JYU As Single
        Dim Type As String
        Dim HOKO As String
        Dim HAI1() As SLHAIKIN
        Dim HAI2() As SLHAIKIN
        Dim HN1ATU As Single
        Dim HN1LNG As Single
        Dim HN2ATU As Single
        Dim HN2LNG As Single
        Dim HaikinT As String
        Dim Space As String
        Dim FC As String

        Public Sub Initialize()
            ' HAI1 and HAI2 each get seven SLHAIKIN entries, indices 0 to 6.
            ReDim HAI1(6)
            ReDim HAI2(6)
        End Sub

    End Structure

    ''' <summary>
    ''' The sixteen VOIDSHAIKIN and VOIDHHAIKIN fields are structures held inline, so they need no
    ''' allocation. In each of the SE, SC, LE and LC groups, U and D both appear once as a
    ''' VOIDSHAIKIN (…S) and once as a VOIDHHAIKIN (…H).
    ''' </summary>
    Structure VOIDxSTA
        Dim FUGO As String
        Dim HATU As Single
        Dim HTYP As String
        Dim VPAT As String
        Dim VBBB As Single
        Dim VDDD As Single
        Dim VPIT As Single
        Dim SEUS As VOIDSHAIKIN
        Dim SEDS As VOIDSHAIKIN
        Dim SEUH As VOIDHHAIKIN
        Dim SEDH As VOIDHHAIKIN
        Dim SCUS As VOIDSHAIKIN
        Dim SCDS As VOIDSHAIKIN
        Dim SCUH As VOIDHHAIKIN
        Dim SCDH As VOIDHHAIKIN
        Dim LEUS As VOIDSHAIKIN
        Dim LEDS As VOIDSHAIKIN
        Dim LEUH As VOIDHHAIKIN
        Dim LEDH As VOIDHHAIKIN
        Dim LCUS As VOIDSHAIKIN
        Dim LCDS As VOIDSHAIKIN
        Dim LCUH As VOIDHHAIKIN
        Dim LCDH As VOIDHHAIKIN
        Dim SATU() As Single
        Dim Space As String
        Dim FileVersion As Integer

        Public Sub Initialize()
            ' SATU is the only array here and gets ten Single entries, indices 0 to 9.
            ReDim SATU(9)
        End Sub

    End Structure

    Structure RCxSTA
        Dim FUGO As String
        Dim KEIJYO As String
        Dim Dx As Single
        Dim Dy As Single
        Dim Type As String
        Dim TFUTO As String
        Dim THOSO As String
        Dim TOP() As Integer
        Dim BFUTO As String
        Dim BHOSO As String
        Dim BTM() As Integer
        Dim THKEI As String
        Dim THTYP As String
        Dim THPIT As Single
        Dim BHKEI As String
        Dim BHTYP As String
        Dim BHPIT As Single
        Dim TSFUTO As String
        Dim TSHOSO As String
        Dim TSIN() As Integer
        Dim TDsx As Single
        Dim TDsy As Single
        Dim BSFUTO As String
        Dim BSHOSO As String
        Dim BSIN() As Integer
        Dim BDsx As Single
        Dim BDsy As Single
        Dim HABATKEI As String
        Dim HABATPIT As Single
        Dim HABABKEI As String
        Dim HABABPIT As Single
        Dim Space As String
        Dim FileVersion As Integer '' ﾌｧｲﾙのバージョン
        Dim FC As String
        Dim Syukin As String
        Dim ObiAba As String

        Public Sub Initialize()
            ' TOP and BTM get nine Integer entries (0 to 8), and TSIN and BSIN get five (0 to 4).
            ' These are the same 8 and 4 bounds used for the TEK and 3TK arrays in RGxSTA.
            ReDim TOP(8)
            ReDim BTM(8)
            ReDim TSIN(4)
            ReDim BSIN(4)
        End Sub

    End Structure

    ''' <summary>
    ''' The L, C and R groups repeat one set of fields: BB, DD, FKEI, HKEI, TEK, STRK, STRT, STRP
    ''' and 3TK. LLL and RLL exist only for the L and R sides.
    ''' </summary>
    Structure RGxSTA
        Dim FUGO As String
        Dim Type As String
        Dim LBB As Single
        Dim LDD As Single
        Dim CBB As Single
        Dim CDD As Single
        Dim RBB As Single
        Dim RDD As Single
        Dim LLL As Single
        Dim RLL As Single
        Dim LFKEI As String
        Dim LHKEI As String
        Dim LTEK() As Integer
        Dim CFKEI As String
        Dim CHKEI As String
        Dim CTEK() As Integer
        Dim RFKEI As String
        Dim RHKEI As String
        Dim RTEK() As Integer
        Dim LSTRK As String
        Dim LSTRT As String
        Dim LSTRP As Single
        Dim CSTRK As String
        Dim CSTRT As String
        Dim CSTRP As Single
        Dim RSTRK As String
        Dim RSTRT As String
        Dim RSTRP As Single
        Dim HARD As Integer
        Dim HARK As String
        Dim STRS As Integer
        Dim L3TK() As Integer
        Dim C3TK() As Integer
        Dim R3TK() As Integer

        Dim Space As String
        Dim FC As String
        Dim ProfileName As String '記号
        Dim Hoko As Integer 'プロファイルの方向,0の時全ての方向
        Dim IsBeam As Boolean
        Dim Syukin As String
        Dim ObiAba As String
        Dim ProfileIndex As Integer ' プロファイルテーブルのインデックス

        ''' <summary>
        ''' Gives each TEK array nine Integer entries (0 to 8) and each 3TK array five (0 to 4).
        ''' </summary>
        Public Sub Initialize()
            ReDim LTEK(8)
            ReDim CTEK(8)
            ReDim RTEK(8)
            ReDim L3TK(4)
            ReDim C3TK(4)
            ReDim R3TK(4)
        End Sub

    End Structure

    ''' <summary>
    ''' Every field is scalar, so there is no Initialize. The L, C and R groups each hold TP, HH,
    ''' BB, TW, TF and MM, plus an E1/E2 pair and an RR value, in a separate block.
    ''' </summary>
    Structure SGxSTA
        Dim FUGO As String
        Dim Type As String
        Dim LTP As String
        Dim LHH As Single
        Dim LBB As Single
        Dim LTW As Single
        Dim LTF As Single
        Dim LMM As String
        Dim CTP As String
        Dim CHH As Single
        Dim CBB As Single
        Dim CTW As Single
        Dim CTF As Single
        Dim CMM As String
        Dim RTP As String
        Dim RHH As Single
        Dim RBB As Single
        Dim RTW As Single
        Dim RTF As Single
        Dim RMM As String
        Dim DMY As String
        Dim LLL As Single
        Dim RLL As Single
        Dim LE1 As Single
        Dim LE2 As Single
        Dim CE1 As Single
        Dim CE2 As Single
        Dim RE1 As Single
        Dim RE2 As Single
        Dim LRR As Single
        Dim CRR As Single
        Dim RRR As Single
        Dim Space As String
        Dim FC As String
        Dim ProfileName As String
        Dim Hoko As Integer
        ''' <summary>
        ''' IsBeam starts False in a newly declared instance, as it does in RGxSTA.
        ''' </summary>
        Dim IsBeam As Boolean
        Dim ProfileIndex As Integer ' プロファイルテーブルのインデックス

    End Structure

    ''' <summary>
    ''' Row type for KABExSTA.KOBH; SPIN and EPIN are Strings, as in the brace row types.
    ''' </summary>
    Structure KABExKOBARIH
        Dim FUGO As String
        Dim TORIY As Integer
        Dim STX As Integer
        Dim ENX As Integer
        Dim TOSI As String
        Dim SPIN As String
        Dim EPIN As String
        Dim Level As Integer
        Dim Danmen As String
    End Structure

    ''' <summary>
    ''' Row type for KABExSTA.MABAH. Angle is a String and YORII an Integer here, while the HAITI
    ''' records hold Angle and YORII as Single, so moving values between them needs a conversion.
    ''' </summary>
    Structure KABExMABASIRAH
        Dim FUGO As String
        Dim TORIX As Integer
        Dim DNY As Integer
        Dim UPY As Integer
        Dim DPIN As String
        Dim UPIN As String
        Dim Angle As String
        Dim YORIT As String
        Dim YORII As Integer
    End Structure

    ''' <summary>
    ''' KABExSPANXH and KABExSPANYH have identical fields. The YUKAx span types add Rr and spell ST
    ''' as st, which VB treats as the same identifier because names are not case-sensitive.
    ''' </summary>
    Structure KABExSPANXH
        Dim HEI As String
        Dim STI As String
        Dim ST As Single
        Dim ENI As String
        Dim EN As Single
    End Structure

    Structure KABExSPANYH
        Dim HEI As String
        Dim STI As String
        Dim ST As Single
        Dim ENI As String
        Dim EN As Single
    End Structure

    ''' <summary>
    ''' Row type for KABExSTA.VBRAH; four Integer x/y pairs (LD, LU, RD, RU) follow the Xi/Yi and
    ''' Xj/Yj endpoints.
    ''' </summary>
    Structure KABExVBRAH
        Dim FUGO As String
        Dim Xi As Integer
        Dim Yi As Integer
        Dim Xj As Integer
        Dim Yj As Integer
        Dim LDx As Integer
        Dim LDy As Integer
        Dim LUx As Integer
        Dim LUy As Integer
        Dim RDx As Integer
        Dim RDy As Integer
        Dim RUx As Integer
        Dim RUy As Integer
    End Structure

    ''' <summary>
    ''' Element type of KKxSTA.Dat. The X part and the Y part each carry two Strings and a Single
    ''' (XIT, XSG, XLL and YIT, YSG, YLL).
    ''' </summary>
    Structure KAIKO
        Dim SYU As String
        Dim XIT As String
        Dim XSG As String
        Dim XLL As Single
        Dim YIT As String
        Dim YSG As String
        Dim YLL As Single
        Dim WWW As Single
        Dim HHH As Single
    End Structure

    ''' <summary>
    ''' KEI1 and KEI2 are Long while every other numeric field is Integer; the structure has no
    ''' array, so it needs no Initialize.
    ''' </summary>
    Structure KUIxSTA
        Dim KisoFugo As String
        Dim KEI1 As Long
        Dim KEI2 As Long
        Dim KIN1 As Integer
        Dim KIND1 As Integer
        Dim KIN2 As Integer
        Dim KIND2 As Integer
        Dim HOOPxA1 As Integer
        Dim HOOPxA2 As Integer
        Dim HOOPxB1 As Integer
        Dim HOOPxB2 As Integer
        Dim HKIN1 As Integer
        Dim HKIND1 As Integer
        Dim HKIN2 As Integer
        Dim HKIND2 As Integer
    End Structure

    ''' <summary>
    ''' Element type of SCxSTA.Dan. The TX, TY, BX and BY groups each have KEI, HH, BB, TW, TF and
    ''' MM. The KT and KB fields repeat W and F once for X and once for Y.
    ''' </summary>
    Structure SCxDANMEN
        Dim FUGO As String
        Dim Type As String
        Dim TPat As String
        Dim TXKEI As String
        Dim TXHH As Single
        Dim TXBB As Single
        Dim TXTW As Single
        Dim TXTF As Single
        Dim TXMM As String
        Dim TYKEI As String
        Dim TYHH As Single
        Dim TYBB As Single
        Dim TYTW As Single
        Dim TYTF As Single
        Dim TYMM As String
        Dim BPAT As String
        Dim BXKEI As String
        Dim BXHH As Single
        Dim BXBB As Single
        Dim BXTW As Single
        Dim BXTF As Single
        Dim BXMM As String
        Dim BYKEI As String
        Dim BYHH As Single
        Dim BYBB As Single
        Dim BYTW As Single
        Dim BYTF As Single
        Dim BYMM As String
        Dim TOSI As String
        Dim KTWX As Single
        Dim KTFX As Single
        Dim KTWY As Single
        Dim KTFY As Single
        Dim KBWX As Single
        Dim KBFX As Single
        Dim KBWY As Single
        Dim KBFY As Single
        Dim XRR As Single
        Dim YRR As Single
        Dim CFT As String
        Dim FileVersion As Integer
        Dim Space As String
    End Structure

    ''' <summary>
    ''' Same three fields as VOIDHHAIKIN and WHAIKIN, but the types are distinct, so values move
    ''' between them field by field rather than by assigning one record to another.
    ''' </summary>
    Structure SLHAIKIN
        Dim KEI1 As String
        Dim KEI2 As String
        Dim PITCH As Single
    End Structure

    Structure VOIDHHAIKIN
        Dim KEI1 As String
        Dim KEI2 As String
        Dim PITCH As Single
    End Structure

    ''' <summary>
    ''' Two Integer/String pairs; held by value in VOIDxSTA.
    ''' </summary>
    Structure VOIDSHAIKIN
        Dim NUM1 As Integer
        Dim KEI1 As String
        Dim NUM2 As Integer
        Dim KEI2 As String
    End Structure

    Structure WHAIKIN
        Dim KEI1 As String
        Dim KEI2 As String
        Dim PITCH As Single
    End Structure

    ''' <summary>
    ''' Row type for YUKAxSTA.BRAH, which holds 21 entries after Initialize.
    ''' </summary>
    Structure YUKAxBRACH
        Dim FUGO As String
        Dim Lvl As String
        Dim Xi As Integer
        Dim Yi As Integer
        Dim Slvl As Single
        Dim Sdx As Single
        Dim Sdy As Single
        Dim SPIN As String
        Dim Xj As Integer
        Dim Yj As Integer
        Dim Elvl As Single
        Dim Edx As Single
        Dim Edy As Single
        Dim EPIN As String
        Dim Danmen As String
    End Structure

    ''' <summary>
    ''' Row type for YUKAxSTA.KABH, with Integer STJ, STI and LENG and a String Yori.
    ''' </summary>
    Structure YUKAxKABEH
        Dim FUGO As String
        Dim TORI As String
        Dim TORIS As Integer
        Dim STJ As Integer
        Dim STI As Integer
        Dim LENG As Integer
        Dim Yori As String
        Dim LW As Integer
        Dim RW As Integer
    End Structure

    ''' <summary>
    ''' Row type for YUKAxSTA.KOBH. Yori is an Integer here, whereas YUKAxKABEH keeps Yori as a
    ''' String.
    ''' </summary>
    Structure YUKAxKOBARIH
        Dim FUGO As String
        Dim TORI As String
        Dim TORIS As Integer
        Dim STJ As Integer
        Dim ENJ As Integer
        Dim TOSI As String
        Dim LPIN As String
        Dim RPIN As String
        Dim Level As Integer
        Dim Yori As Integer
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
    End Structure

    ''' <summary>
    ''' Row type for YUKAxSTA.SLBH, which holds 37 of these after Initialize.
    ''' </summary>
    Structure YUKAxSLABH
        Dim FUGO As String
        Dim HN As Integer
        Dim Typ As String
        Dim SYU As String
        Dim Level As Integer
        Dim UW As Integer
        Dim DW As Integer
    End Structure

    ''' <summary>
    ''' Element type of YUKAxSTA.SpnX. It matches YUKAxSPANYH exactly, and KABExSPANXH apart from
    ''' Rr.
    ''' </summary>
    Structure YUKAxSPANXH
        Dim HEI As String
        Dim STI As String
        Dim st As Single
        Dim ENI As String
        Dim EN As Single
        Dim Rr As Single
    End Structure

    Structure YUKAxSPANYH
        Dim HEI As String
        Dim STI As String
        Dim st As Single
        Dim ENI As String
        Dim EN As Single
        Dim Rr As Single
    End Structure


End Class

End Namespace
