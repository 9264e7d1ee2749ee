' Registers the reinforcement data of one column polygon into a two-level dictionary used for the
' column output. MakeRpHasira reads the polygon record at PolyRec and locates its section row in
' PPhai by walking the per-group counts in PPnum. It filters the row with CheckConvertArea, and
' copies the concrete strength from MaterialArray_Conc into the RPsta record. The result is stored
' in SS3Datas_Column_RC under the Tnam.Z group name and FgoName. It shares RPH, RCS and the
' dictionaries with the rest of the form.
Imports C1.C1Excel
Imports CommonConstants
Imports Microsoft.VisualBasic.FileIO
Imports SKCommon2010
Imports UpdateMSExcel.Common
Imports UpdateMSExcel.ScadExcelStructure
Imports UpdateMSExcel.ScadLinkStructure
Imports UpdateMSExcel.ScadSTAStructure
Imports UpdateMSExcel.SIRCADdata

Namespace UpdateMSExcel
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region "柱鉄骨フォーマット18"

    ''' <summary>
    ''' Always returns True, whether the column is stored or skipped by the area check, so callers
    ''' cannot use the result to tell the two apart.
    ''' </summary>
    Private Function MakeRpHasira(ByRef PolyRec As Integer) As Boolean
        Dim Sx As Double
        Dim Sy As Double
        Dim Ex As Double
        Dim Ey As Double
        Dim Hsf As Integer

        Dim BuchingukouSx As Double
        Dim BuchingukouSy As Double
        Dim BuchingukouEx As Double
        Dim BuchingukouEy As Double

        Dim SinSzp As Double
        Dim SinEzp As Double

        Dim Buzai1 As Double
        Dim HaiArray(,) As Integer
        Dim HaiArray2(,) As Integer
        Dim HaiSuu As Integer
        Dim DanCount As Integer
        Dim DanStart As Integer

        Dim ReadStable As ScadSTAStructure.RCxSTA
        Dim FgoID As Integer
        Dim TmpInsuID As Integer
        Dim LineID As Integer

        Dim FgoName As String
        Dim Sakuzu As Long
        Dim Buzai2 As Double
        Dim Hai1Num As Integer
        Dim Hai2Num As Integer
        Dim KazariOnOff As String

        Dim Sinx As Double
        Dim Siny As Double
        Dim Sinz As Double
        Dim Sstart As Double
        Dim Send As Double
        Dim Sp As Double
        Dim Pnum As Integer
        Dim LenX As Double
        Dim LenY As Double
        Dim CenterX As Double
        Dim CenterY As Double
        Dim BufXY As Double
        Dim Kasaneme As Double

        Dim Skeleton As Long
        Dim ShapeRec As Long = -1
        Dim ShapePT As Long = 0
        Dim HaiFile As String
        Dim HaiRec As Integer
        Dim StaFile As String
        Dim StaRec As Integer
        Dim ConvSkeleton As Integer = 0

        Dim CheckOK As Boolean
        Dim Check As Boolean = False
        Dim CheckRec As Integer
        Dim WkStr As String = ""

        Dim Kcount As Integer
        Dim HaiCounter1 As Integer
        Dim TkHaiConfil As Boolean = False '高さによるコンフリクト　複数個
        Dim WkHaiArray As Integer
        Dim WkThick As Double
        Dim WkKti As Integer

        Dim KeySinX As Double
        Dim KeySinY As Double

        Dim ConcStr As String


        Dim Cn As Integer

        Dim WkCsta As String
        Dim WkZaiRec As Integer


        LineID = PolygonArrayNew(PolyRec).LineID

        Hsf = PolygonArrayNew(PolyRec).SolidNum ' ソリッド数
        Sakuzu = PolygonArrayNew(PolyRec).SakuzuFlag ' 作図フラグ
        HaiFile = PolygonArrayNew(PolyRec).HaiFile
        HaiRec = PolygonArrayNew(PolyRec).HaiRec
        StaFile = PolygonArrayNew(PolyRec).StaFile
        StaRec = PolygonArrayNew(PolyRec).StaRec
        Buzai1 = PolygonArrayNew(PolyRec).Buzai1
        FgoID = PolygonArrayNew(PolyRec).FgoID
        FgoName = PolygonArrayNew(PolyRec).FgoName
        Buzai2 = PolygonArrayNew(PolyRec).Buzai2

        Sinx = PolygonArrayNew(PolyRec).SinSx   ' X寸法
        Siny = PolygonArrayNew(PolyRec).SinSy   ' Y寸法
        Sinz = PolygonArrayNew(PolyRec).SinSz   ' Z寸法

        Sstart = PolygonArrayNew(PolyRec).SinEx  ' Z始点レベル
        Send = PolygonArrayNew(PolyRec).SinEy ' Z終点レベル
        Sp = PolygonArrayNew(PolyRec).SinEz

        Sx = 0.0#
        Ex = 0.0#
        Sy = 0.0#
        Ey = 0.0#

        ' Starting these at zero means that if no group contains HaiRec, HaiSuu and HaiCounter1
        ' stay 0 and PPhai(0, 0) and Tnam.Z(0) are read.
        HaiCounter1 = 0
        Hai1Num = 0
        DanCount = 0
        DanStart = 0
        HaiSuu = 0

        ' PPnum(k) holds how many rows group k has, and HaiRec is numbered through all groups. For
        ' example, with PPnum(1)=3, PPnum(2)=2 and HaiRec=4, group 1 spans 1..3 and group 2 spans
        ' 4..5, giving HaiSuu=2 and HaiCounter1=1.
        For Kcount = 1 To UBound(PPnum)
            If PPnum(Kcount) > 0 Then
                DanStart = DanCount + 1
            Else
                DanStart = DanCount
            End If

            DanCount += PPnum(Kcount)


            If DanStart <= HaiRec And HaiRec <= DanCount Then '該当するレコードを含む段で
                HaiSuu = Kcount '配列のカウンタ（断面でまとめている通しナンバー）
                HaiCounter1 = HaiRec - DanStart + 1 ' 配列のカウンタ　（段ごとのバラバラの段の中の通しナンバー）
                Exit For
            End If
        Next

        ' RPH and RCS are form-level, so the later steps and other methods see the values set
        ' here.
        RPH = PPhai(HaiSuu, HaiCounter1)

        RCS = RPsta(StaRec)

        CheckOK = False
        ' Only columns inside the conversion area for this group are registered; the rest return
        ' early without touching the dictionaries.
        If CheckConvertArea(RPH.STX, RPH.STY, HaiSuu, ConvAllSkeleton) = True Then
            CheckOK = True
        End If

        If CheckOK = False Then
            Return True
        End If


        ' The group name for HaiSuu becomes the outer dictionary key.
        WkStr = Tnam.Z(HaiSuu)


        ' The first concrete entry owned by this polygon sets the strength as "Fc" plus its value.
        ' If none matches, RCS.FC keeps whatever RPsta held.
        For Cn = 1 To UBound(MaterialArray_Conc)
            If MaterialArray_Conc(Cn).PolyRec = PolyRec Then
                RCS.FC = "Fc" & MaterialArray_Conc(Cn).ConcFC
                Exit For
            End If
        Next

        ' Each group name maps to members keyed by FgoName. If a member is already present, the
        ' first record is kept and later ones are ignored.
        If SS3Datas_Column_RC.ContainsKey(WkStr) = True Then


            If SS3Datas_Column_RC(WkStr).ContainsKey(FgoName) = True Then

            Else

                SS3Datas_Column_RC(WkStr).Add(FgoName, RCS)

            End If
        Else
            Dim dic1 As New Dictionary(Of String, ScadSTAStructure.RCxSTA)
            dic1.Add(FgoName, RCS)
            SS3Datas_Column_RC.Add(WkStr, dic1)
        End If

        Check = True
        Return Check
    End Function

#End Region
End Class
End Namespace
