' Loads nested 3D detail records from an open binary file into arrays of ScadPolyStructure records
' that the caller passes in by reference. Both readers start at position 33 and read a record
' count. They then walk nested counts and coordinate lists through ScadTool's FileGet helpers, in
' exactly the order the file stores them, sharing one position variable. Before a count sizes an
' array, IsCountInFile checks it against the bytes left in the file. A failed check returns False
' at once and leaves the output partly filled. Arrays are 1-based: element 0 is allocated but no
' file data is read into it, except in the fixed Danmen array.
Option Strict Off
Option Explicit On

Namespace UpdateMSExcel
Partial Public Class SIRCADReadHAI

    ''' <summary>
    ''' Reads every srDetail3D2Structure record, including its ObiAbara, Shukin, Fuku and Panel
    ''' sub-lists, and returns True only if every count passes IsCountInFile. Fnum must already be
    ''' open, and SIRCADdata.GLpos must be set before the call because many stored Z values are
    ''' shifted by it.
    ''' </summary>
    Private Shared Function GetDetail3dArrayNew(ByVal Fnum As Integer, ByRef Detail3DArrayNewNum As Long, ByRef Detail3DArrayNew() As ScadPolyStructure.srDetail3D2Structure) As Boolean
        ' i indexes the fixed-size Danmen and OrgData arrays. The other counters each belong to
        ' one nesting level, and sinTeiNo, TeiBlockNum and TeiPointNum are reused across the
        ' ObiAbara, Shukin, Fuku and Panel sections.
        Dim i, bIndex As Integer
        Dim flPos As Long
        Dim HoopNum As Integer
        Dim TeiBlockNum As Integer
        Dim TeiPointNum As Integer
        Dim sinTeiNo As Integer
        Dim eiTenNum As Integer


        ' The result starts as True and stays True unless a Return False below exits early.
        ' Reaching the end of the outer loop means every count in the file passed the check.
        GetDetail3dArrayNew = True

        ' The reads below never add to flPos themselves, so each FileGet call must move it past
        ' the bytes it consumed. Otherwise the fields would not line up.
        flPos = 33
        ' The record count is a Long. It is narrowed with CInt only after the range check below
        ' has bounded it by the file length.
        Detail3DArrayNewNum = ScadTool.FileGetLong(Fnum, flPos)
        ' A negative count, or one larger than the bytes left, stops the load before ReDim can
        ' allocate from it. Detail3DArrayNewNum keeps the rejected value for the caller to see.
        If Not IsCountInFile(Fnum, Detail3DArrayNewNum, flPos) Then Return False

        '1ﾊﾟｰﾄ目からｽﾀｰﾄ
        ReDim Detail3DArrayNew(CInt(Detail3DArrayNewNum))

        ' Records fill indices 1 to the count, and index 0 keeps default values. With a count of 0
        ' the body never runs, and the function returns True with a one-element array.
        For bIndex = 1 To Detail3DArrayNewNum
            ' This is a fixed-width field of 32 characters. The other string fields in this reader
            ' also pass fixed widths (100, 3, 5 and 1), so changing one width shifts every field
            ' read after it.
            Detail3DArrayNew(bIndex).Fgo = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 32, flPos, False))
            Detail3DArrayNew(bIndex).StX = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).StY = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).StZ = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).StO = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).EnX = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).EnY = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).EnZ = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).StPos.X = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).StPos.Y = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).StPos.Z = ScadTool.FileGetDouble(Fnum, flPos)
            ' The start Z is stored relative to SIRCADdata.GLpos: a file value of 1500 with GLpos
            ' 500 is kept as 1000. The same shift is applied to EdPos and to the point lists of
            ' HoopData, Shukin Main, TeiBlock1, TeiBlock2 and Fuku start and end. It is not
            ' applied to any X or Y value.
            Detail3DArrayNew(bIndex).StPos.Z = Detail3DArrayNew(bIndex).StPos.Z - SIRCADdata.GLpos
            Detail3DArrayNew(bIndex).EdPos.X = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).EdPos.Y = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).EdPos.Z = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).EdPos.Z = Detail3DArrayNew(bIndex).EdPos.Z - SIRCADdata.GLpos
            ' XVec and YVec are read as they stand, with no GLpos shift, unlike the StPos and
            ' EdPos Z values just above.
            Detail3DArrayNew(bIndex).XVec.X = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).XVec.Y = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).XVec.Z = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).YVec.X = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).YVec.Y = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).YVec.Z = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).STA1 = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 100, flPos, False))
            Detail3DArrayNew(bIndex).STA2 = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 100, flPos, False))
            Detail3DArrayNew(bIndex).STA3 = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 100, flPos, False))
            Detail3DArrayNew(bIndex).Maru = ScadTool.FileGetInteger(Fnum, flPos)

            ' Danmen always holds three entries, indices 0 to 2, each read as BB then DD. Unlike
            ' the count-sized arrays, its index 0 is filled from the file.
            ReDim Detail3DArrayNew(bIndex).Danmen(2)
            For i = 0 To 2
                Detail3DArrayNew(bIndex).Danmen(i).BB = ScadTool.FileGetDouble(Fnum, flPos)
                Detail3DArrayNew(bIndex).Danmen(i).DD = ScadTool.FileGetDouble(Fnum, flPos)
            Next i

            Detail3DArrayNew(bIndex).ObiAbaraKaburi.Top = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).ObiAbaraKaburi.BTM = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).ObiAbaraKaburi.Lft = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).ObiAbaraKaburi.Rgt = ScadTool.FileGetInteger(Fnum, flPos)
            ' ObiAbaraBlockN sizes ObiAbara and, through HoopNum, also the Fuku array read later
            ' in the same record.
            Detail3DArrayNew(bIndex).ObiAbaraBlockN = ScadTool.FileGetInteger(Fnum, flPos)

            '帯筋ブロック数の取得
            HoopNum = Detail3DArrayNew(bIndex).ObiAbaraBlockN
            ' HoopNum keeps this value through the whole Shukin section, until PanelBlockN
            ' overwrites it. That is why the Fuku loop can still use it.
            If Not IsCountInFile(Fnum, HoopNum, flPos) Then Return False
            ReDim Detail3DArrayNew(bIndex).ObiAbara(HoopNum)
            For sinTeiNo = 1 To HoopNum
                ' ObiAbara entries read three strings of widths 3, 5 and 1, then four integers.
                ' HoopNum among those integers decides whether OrgData is present.
                Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopMark = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 3, flPos, True))
                Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).Hoop = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 5, flPos, True))
                Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).Mate = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 1, flPos, True))
                Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).SpFlag = ScadTool.FileGetInteger(Fnum, flPos)
                Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).Typ = ScadTool.FileGetInteger(Fnum, flPos)
                Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).Pit = ScadTool.FileGetInteger(Fnum, flPos)
                Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopNum = ScadTool.FileGetInteger(Fnum, flPos)
                ' A block with HoopNum 0 has no OrgData in the file. Only a placeholder element is
                ' allocated and nothing is read, so the next read takes the field that follows
                ' HoopNum.
                If Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopNum = 0 Then
                    ReDim Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).OrgData(0)
                Else
                    ' Otherwise exactly eight OrgData points, 24 doubles, follow in slots 1 to 8
                    ' before the HoopData blocks. These Z values are not shifted by GLpos.
                    ReDim Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).OrgData(8)
                    For i = 1 To 8
                        Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).OrgData(i).X = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).OrgData(i).Y = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).OrgData(i).Z = ScadTool.FileGetDouble(Fnum, flPos)
                    Next i
                End If

                ' HoopNum is validated only after any OrgData reads. The remaining-bytes bound is
                ' therefore taken from the position past those points.
                If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopNum, flPos) Then Return False
                ReDim Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopNum)

                ' Each HoopData block is a PointNum integer, a PointFlag read as a double, a
                ' PointNot integer, and then PointNum XYZ triples. Shukin Main, TeiBlock1,
                ' TeiBlock2 and Panel HoopData use the same header-then-points layout.
                For TeiBlockNum = 1 To Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopNum
                    Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).PointNum = ScadTool.FileGetInteger(Fnum, flPos)
                    Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).PointFlag = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).PointNot = ScadTool.FileGetInteger(Fnum, flPos)
                    ' PointNum is checked only after PointFlag and PointNot are read, so the bound
                    ' reflects the position after the whole block header.
                    If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).PointNum, flPos) Then Return False
                    ReDim Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).XYZ(Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).PointNum)
                    For TeiPointNum = 1 To Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).PointNum
                        Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)

                        '2009/12/02 追加
                        Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).Z = Detail3DArrayNew(bIndex).ObiAbara(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).Z - SIRCADdata.GLpos
                    Next TeiPointNum
                Next TeiBlockNum
            Next sinTeiNo

            '集中筋
            Detail3DArrayNew(bIndex).ShukinNum = ScadTool.FileGetInteger(Fnum, flPos)
            ' The Shukin count comes straight after the last ObiAbara entry. If any width or count
            ' above is read wrongly, this is usually where IsCountInFile first sees a nonsense
            ' value.
            If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).ShukinNum, flPos) Then Return False
            ReDim Detail3DArrayNew(bIndex).Shukin(Detail3DArrayNew(bIndex).ShukinNum)
            For sinTeiNo = 1 To Detail3DArrayNew(bIndex).ShukinNum
                ' Shukin strings are read with widths 1, 5 and 1, unlike ObiAbara's 3, 5 and 1.
                ' These widths have to match the file exactly for the later fields to line up.
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TkeiMark = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 1, flPos, True))
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Tkei = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 5, flPos, True))
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Mate = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 1, flPos, True))

                '本数ブロックデータ
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.PointNum = ScadTool.FileGetInteger(Fnum, flPos)
                ' PointFlag is read as a double although the counts around it are integers.
                ' Reading it with another width would shift every field after it.
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.PointFlag = ScadTool.FileGetDouble(Fnum, flPos)
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.PointNot = ScadTool.FileGetInteger(Fnum, flPos)
                If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.PointNum, flPos) Then Return False
                ReDim Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.XYZ(Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.PointNum)
                For TeiPointNum = 1 To Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.PointNum
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.XYZ(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.XYZ(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.XYZ(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)

                    '2009/12/02 追加
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.XYZ(TeiPointNum).Z = Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.XYZ(TeiPointNum).Z - SIRCADdata.GLpos
                Next TeiPointNum
                ' Vec and OrgData follow the last Main point directly. Neither is shifted by
                ' GLpos.
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.Vec.X = ScadTool.FileGetDouble(Fnum, flPos)
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.Vec.Y = ScadTool.FileGetDouble(Fnum, flPos)
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.Vec.Z = ScadTool.FileGetDouble(Fnum, flPos)
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.OrgData.X = ScadTool.FileGetDouble(Fnum, flPos)
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.OrgData.Y = ScadTool.FileGetDouble(Fnum, flPos)
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).Main.OrgData.Z = ScadTool.FileGetDouble(Fnum, flPos)

                '定着ブロック数
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlockNum1 = ScadTool.FileGetInteger(Fnum, flPos)
                ' PlateFlg1 sits between TeiBlockNum1 and its blocks, so the count is checked only
                ' after the flag has been read.
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).PlateFlg1 = ScadTool.FileGetInteger(Fnum, flPos)

                'PLATE用に仕様変更
                If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlockNum1, flPos) Then Return False
                ReDim Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlockNum1)

                ' Each TeiBlock1 block repeats the header-then-points layout. An empty group
                ' (count 0) reads nothing beyond the count and the flag.
                For TeiBlockNum = 1 To Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlockNum1
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).PointNum = ScadTool.FileGetInteger(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).PointFlag = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).PointNot = ScadTool.FileGetInteger(Fnum, flPos)
                    If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).PointNum, flPos) Then Return False
                    ReDim Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).XYZ(Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).PointNum)
                    For eiTenNum = 1 To Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).PointNum
                        Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).XYZ(eiTenNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).XYZ(eiTenNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).XYZ(eiTenNum).Z = ScadTool.FileGetDouble(Fnum, flPos)

                        '2009/12/02 追加
                        Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).XYZ(eiTenNum).Z = Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock1(TeiBlockNum).XYZ(eiTenNum).Z - SIRCADdata.GLpos
                    Next eiTenNum
                Next TeiBlockNum

                ' The second TeiBlock group repeats the first exactly: a count, a PlateFlg2
                ' integer, then the blocks with shifted Z values.
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlockNum2 = ScadTool.FileGetInteger(Fnum, flPos)
                Detail3DArrayNew(bIndex).Shukin(sinTeiNo).PlateFlg2 = ScadTool.FileGetInteger(Fnum, flPos)

                'PLATE用に仕様変更
                If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlockNum2, flPos) Then Return False
                ReDim Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlockNum2)
                For TeiBlockNum = 1 To Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlockNum2
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).PointNum = ScadTool.FileGetInteger(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).PointFlag = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).PointNot = ScadTool.FileGetInteger(Fnum, flPos)
                    If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).PointNum, flPos) Then Return False
                    ReDim Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).XYZ(Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).PointNum)
                    For eiTenNum = 1 To Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).PointNum
                        Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).XYZ(eiTenNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).XYZ(eiTenNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).XYZ(eiTenNum).Z = ScadTool.FileGetDouble(Fnum, flPos)

                        '2009/12/02 追加
                        Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).XYZ(eiTenNum).Z = Detail3DArrayNew(bIndex).Shukin(sinTeiNo).TeiBlock2(TeiBlockNum).XYZ(eiTenNum).Z - SIRCADdata.GLpos
                    Next eiTenNum
                Next TeiBlockNum

            Next sinTeiNo

            '腹筋
            ReDim Detail3DArrayNew(bIndex).Fuku(HoopNum)
            ' Fuku has no count of its own in the file. It is sized by HoopNum, which still holds
            ' ObiAbaraBlockN here, so one Fuku entry is read per ObiAbara block. For example,
            ' ObiAbaraBlockN 3 gives Fuku(1) to Fuku(3).
            For sinTeiNo = 1 To HoopNum
                Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num1 = ScadTool.FileGetInteger(Fnum, flPos)
                ' Num1 sizes the ST_XYZ1, ED_XYZ1 and Info_XYZ1 arrays together, so the three
                ' arrays always share one length.
                If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num1, flPos) Then Return False
                ReDim Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ1(Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num1)
                ReDim Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ1(Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num1)
                ReDim Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Info_XYZ1(Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num1)
                ' Each point takes nine doubles in the order start XYZ, end XYZ, Info XYZ. Only
                ' the start and end Z values are shifted by GLpos.
                For TeiPointNum = 1 To Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num1
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ1(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ1(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ1(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ1(TeiPointNum).Z = Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ1(TeiPointNum).Z - SIRCADdata.GLpos
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ1(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ1(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ1(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ1(TeiPointNum).Z = Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ1(TeiPointNum).Z - SIRCADdata.GLpos
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Info_XYZ1(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Info_XYZ1(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Info_XYZ1(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)
                Next TeiPointNum

                ' The second list repeats the first list's layout, with its own count Num2 checked
                ' the same way.
                Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num2 = ScadTool.FileGetInteger(Fnum, flPos)
                If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num2, flPos) Then Return False
                ReDim Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ2(Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num2)
                ReDim Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ2(Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num2)
                ReDim Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Info_XYZ2(Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num2)
                For TeiPointNum = 1 To Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Num2
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ2(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ2(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ2(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ2(TeiPointNum).Z = Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ST_XYZ2(TeiPointNum).Z - SIRCADdata.GLpos
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ2(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ2(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ2(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ2(TeiPointNum).Z = Detail3DArrayNew(bIndex).Fuku(sinTeiNo).ED_XYZ2(TeiPointNum).Z - SIRCADdata.GLpos
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Info_XYZ2(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Info_XYZ2(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Fuku(sinTeiNo).Info_XYZ2(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)
                Next TeiPointNum
            Next sinTeiNo

            '幅止筋
            Detail3DArrayNew(bIndex).PanelBlockN = ScadTool.FileGetInteger(Fnum, flPos)
            ' HoopNum is reused for the Panel count. The Fuku loop that needed the earlier value
            ' has already finished.
            HoopNum = Detail3DArrayNew(bIndex).PanelBlockN
            If Not IsCountInFile(Fnum, HoopNum, flPos) Then Return False
            ReDim Detail3DArrayNew(bIndex).Panel(HoopNum)
            For sinTeiNo = 1 To HoopNum
                ' Panel entries read no Mate string after Hoop, unlike ObiAbara, so SpFlag is the
                ' next field.
                Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopMark = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 3, flPos, True))
                Detail3DArrayNew(bIndex).Panel(sinTeiNo).Hoop = MyboxLib.NoSpc(ScadTool.FileGetString(Fnum, 5, flPos, True))
                Detail3DArrayNew(bIndex).Panel(sinTeiNo).SpFlag = ScadTool.FileGetInteger(Fnum, flPos)
                Detail3DArrayNew(bIndex).Panel(sinTeiNo).Typ = ScadTool.FileGetInteger(Fnum, flPos)
                Detail3DArrayNew(bIndex).Panel(sinTeiNo).Pit = ScadTool.FileGetInteger(Fnum, flPos)
                Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopNum = ScadTool.FileGetInteger(Fnum, flPos)

                ' The same zero rule as ObiAbara applies: HoopNum 0 means no OrgData in the file,
                ' and only a placeholder is allocated.
                If Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopNum = 0 Then
                    ReDim Detail3DArrayNew(bIndex).Panel(sinTeiNo).OrgData(0)
                Else
                    ReDim Detail3DArrayNew(bIndex).Panel(sinTeiNo).OrgData(8)
                    For i = 1 To 8
                        Detail3DArrayNew(bIndex).Panel(sinTeiNo).OrgData(i).X = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Panel(sinTeiNo).OrgData(i).Y = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Panel(sinTeiNo).OrgData(i).Z = ScadTool.FileGetDouble(Fnum, flPos)
                    Next i
                End If

                ' Once this check passes, the HoopData blocks use the shared header-then-points
                ' layout, with Z shifted by GLpos.
                If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopNum, flPos) Then Return False
                ReDim Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopNum)

                For TeiBlockNum = 1 To Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopNum
                    Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).PointNum = ScadTool.FileGetInteger(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).PointFlag = ScadTool.FileGetDouble(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).PointNot = ScadTool.FileGetInteger(Fnum, flPos)
                    If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).PointNum, flPos) Then Return False
                    ReDim Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).XYZ(Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).PointNum)
                    For TeiPointNum = 1 To Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).PointNum
                        Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).Z = ScadTool.FileGetDouble(Fnum, flPos)

                        '2009/12/02 追加
                        Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).Z = Detail3DArrayNew(bIndex).Panel(sinTeiNo).HoopData(TeiBlockNum).XYZ(TeiPointNum).Z - SIRCADdata.GLpos
                    Next TeiPointNum
                Next TeiBlockNum
            Next sinTeiNo

        Next bIndex

    End Function


    '基礎柱情報取得
    Private Shared Function GetDetail3dArrayNew_Kiso(ByVal Fnum As Integer, ByRef Detail3DArrayNewNum As Long, ByRef Detail3DArrayNew() As ScadPolyStructure.Detail3D_KisoKuiStructure) As Boolean
        ' Fills Detail3D_KisoKuiStructure records with the same walk from position 33: a record
        ' count, then per record its Tek entries, each Tek's Blocks, and each Block's Pos list.
        ' Every count is checked by IsCountInFile. Strings here are read with FileGetString2,
        ' which takes no width argument, and no Z value is shifted by GLpos.
        Dim bIndex As Integer
        Dim flPos As Long
        Dim TekNo As Integer
        Dim BlockNo As Integer
        Dim eiTenNum As Integer

        ' As in GetDetail3dArrayNew, True holds unless a count check fails and returns False
        ' early, leaving the arrays partly filled.
        GetDetail3dArrayNew_Kiso = True

        flPos = 33
        ' The record count is range-checked before CInt narrows it for ReDim, so an out-of-range
        ' value never reaches the allocation.
        Detail3DArrayNewNum = ScadTool.FileGetLong(Fnum, flPos)
        If Not IsCountInFile(Fnum, Detail3DArrayNewNum, flPos) Then Return False

        '1ﾊﾟｰﾄ目からｽﾀｰﾄ
        ReDim Detail3DArrayNew(CInt(Detail3DArrayNewNum))

        For bIndex = 1 To Detail3DArrayNewNum
            ' No width is passed here, unlike the fixed widths in GetDetail3dArrayNew. Each
            ' string's length is therefore handled inside FileGetString2.
            Detail3DArrayNew(bIndex).Fgo = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, flPos))
            Detail3DArrayNew(bIndex).Hx = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).Hy = ScadTool.FileGetInteger(Fnum, flPos)
            Detail3DArrayNew(bIndex).Hz = ScadTool.FileGetInteger(Fnum, flPos)
            ' StPos and EdPos are kept exactly as read. Any comparison with results from
            ' GetDetail3dArrayNew has to allow for the GLpos shift made there.
            Detail3DArrayNew(bIndex).StPos.X = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).StPos.Y = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).StPos.Z = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).EdPos.X = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).EdPos.Y = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).EdPos.Z = ScadTool.FileGetDouble(Fnum, flPos)
            Detail3DArrayNew(bIndex).STA1 = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, flPos))
            Detail3DArrayNew(bIndex).STA2 = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, flPos))
            Detail3DArrayNew(bIndex).STA3 = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, flPos))
            Detail3DArrayNew(bIndex).Typ = ScadTool.FileGetInteger(Fnum, flPos)
            ' TekNum is read with FileGetLong, while the Block and Pos counts below use
            ' FileGetInteger. The read width must match the file for flPos to stay aligned.
            Detail3DArrayNew(bIndex).TekNum = ScadTool.FileGetLong(Fnum, flPos)
            If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).TekNum, flPos) Then Return False
            ReDim Detail3DArrayNew(bIndex).Tek(CInt(Detail3DArrayNew(bIndex).TekNum))
            For TekNo = 1 To Detail3DArrayNew(bIndex).TekNum
                Detail3DArrayNew(bIndex).Tek(TekNo).ID = ScadTool.FileGetInteger(Fnum, flPos)
                Detail3DArrayNew(bIndex).Tek(TekNo).Tkei = MyboxLib.NoSpc(ScadTool.FileGetString2(Fnum, flPos))
                Detail3DArrayNew(bIndex).Tek(TekNo).BlockN = ScadTool.FileGetInteger(Fnum, flPos)
                ' BlockN is read after ID and Tkei, so the check measures the bytes left from the
                ' position past the Tek string.
                If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Tek(TekNo).BlockN, flPos) Then Return False
                ReDim Detail3DArrayNew(bIndex).Tek(TekNo).Block(Detail3DArrayNew(bIndex).Tek(TekNo).BlockN)
                For BlockNo = 1 To Detail3DArrayNew(bIndex).Tek(TekNo).BlockN
                    Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).Bui = ScadTool.FileGetInteger(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).KEIJYO = ScadTool.FileGetInteger(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).PosN = ScadTool.FileGetInteger(Fnum, flPos)
                    ' PosN is checked after Bui and KEIJYO are read. A PosN of 0 allocates a
                    ' placeholder Pos array and goes straight to R and Deg.
                    If Not IsCountInFile(Fnum, Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).PosN, flPos) Then Return False
                    ReDim Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).Pos(Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).PosN)
                    For eiTenNum = 1 To Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).PosN
                        Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).Pos(eiTenNum).X = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).Pos(eiTenNum).Y = ScadTool.FileGetDouble(Fnum, flPos)
                        Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).Pos(eiTenNum).Z = ScadTool.FileGetDouble(Fnum, flPos)
                    Next eiTenNum
                    ' R and Deg are read as singles after the last Pos point. They therefore close
                    ' each Block, and the next Block or Tek starts right after them.
                    Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).R = ScadTool.FileGetSingle(Fnum, flPos)
                    Detail3DArrayNew(bIndex).Tek(TekNo).Block(BlockNo).Deg = ScadTool.FileGetSingle(Fnum, flPos)
                Next BlockNo
            Next TekNo
        Next bIndex

    End Function

    ''' <summary>
    ''' Checks that a count read from the file is non-negative and no larger than the number of
    ''' bytes from flPos through the end of the file, counting positions from 1. flPos is passed by
    ''' value, so the check never moves the read position.
    ''' </summary>
    Private Shared Function IsCountInFile(ByVal Fnum As Integer, ByVal Count As Long, ByVal flPos As Long) As Boolean
        ' For example, LOF 1000 with flPos 101 gives 1000 - 101 + 1 = 900, so counts 0 to 900
        ' pass, and 901 or -1 returns False.
        Return Count >= 0 AndAlso Count <= LOF(Fnum) - flPos + 1
    End Function

End Class

End Namespace
