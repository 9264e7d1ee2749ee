Namespace App.Resources
Partial Public Class BinaryModelReader

#Region "モデルデータ取得"

    '''=========================================================================
    ''' <summary>セクションデータの取得</summary>
    ''' <param name="pHandle">ファイルハンドル</param>
    ''' <param name="rpCnt">レコード数</param>
    ''' <param name="rpAry">セクションデータ配列</param>
    ''' <returns></returns>
    '''=========================================================================
    Private Shared Function ReadSectionRecords(ByVal pHandle As Integer, _
                               ByRef rpCnt As Long, ByRef rpAry() As Matrix.Actor) As Boolean

        ' Reads nested model records from an open file handle into Matrix.Actor and Matrix.Track
        ' arrays, and builds a list of display names from rig and sprite keys. Each Read function
        ' starts at position 33, reads a record count, then walks a fixed order of counts,
        ' fixed-width texts, numbers and XYZ triples. The functions depend on every RecordReader
        ' call moving a shared position past what it read. Each array is sized to its count and
        ' filled from index 1, leaving index 0 at its default. CollectStringTable walks
        ' ProjectState.MemberArray and MemberArrayAlt and passes each rig and sprite Text3 through
        ' TranslateKey into ProjectState.NameList.
        Dim wLink As Integer
        Dim wPos As Long
        Dim wSprite As Integer
        Dim wSpriteCnt As Integer
        Dim wPoint As Integer
        Dim wFrame As Integer
        Dim wModelNo As Integer
        Dim wSub As Integer
        Dim wSprite2Cnt As Integer
        Dim wSprite2 As Integer

        ' The result is set to True here and never changed, so the function returns True whenever
        ' it finishes; this code does not turn a failed read inside RecordReader into False.
        ReadSectionRecords = True
        ' Reading begins at position 33, and wPos is never advanced in this function. Each field
        ' lands in the right place only because each RecordReader call moves wPos past what it
        ' read, so the order of the calls below must match the file's layout exactly.
        wPos = 33
        '*** レコード数取得 ***
        rpCnt = RecordReader.ReadLong(pHandle, wPos)
        '*** サイズ設定 ***
        ReDim rpAry(rpCnt)
        ' ReDim rpAry(rpCnt) gives indices 0 to rpCnt, and records fill 1 to rpCnt, so element 0
        ' stays at its default. For example, rpCnt = 3 gives four elements with 1, 2 and 3 filled.
        ' With rpCnt = 0 the loop does not run and the array holds one empty element.
        For wModelNo = 1 To rpCnt
            ' The header text is a fixed-width field of 32 characters trimmed by Native.TrimEdges.
            ' The wide text fields, of width 32 and 100, pass False as the last argument, while
            ' the short code fields further down pass True.
            rpAry(wModelNo).Text1 = Native.TrimEdges(RecordReader.ReadField(pHandle, 32, wPos, False))
            rpAry(wModelNo).Count1 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Count2 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Count3 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Count4 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Count5 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Count6 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Count7 = RecordReader.ReadInt(pHandle, wPos)

            ' Coordinates use the two-argument ReadField overload. For Pos1 and Pos2,
            ' ProjectState.ZOffset is taken from Z right after it is read, so with ZOffset = 10 a
            ' stored Z of 25 becomes 15.
            rpAry(wModelNo).Pos1.X = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos1.Y = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos1.Z = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos1.Z = rpAry(wModelNo).Pos1.Z - ProjectState.ZOffset
            rpAry(wModelNo).Pos2.X = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos2.Y = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos2.Z = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos2.Z = rpAry(wModelNo).Pos2.Z - ProjectState.ZOffset

            ' Pos3 and Pos4 keep their Z exactly as stored, with no ZOffset applied. Changing
            ' which triples are shifted changes the values held, not the read order.
            rpAry(wModelNo).Pos3.X = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos3.Y = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos3.Z = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos4.X = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos4.Y = RecordReader.ReadField(pHandle, wPos)
            rpAry(wModelNo).Pos4.Z = RecordReader.ReadField(pHandle, wPos)

            rpAry(wModelNo).Text2 = Native.TrimEdges(RecordReader.ReadField(pHandle, 100, wPos, False))
            rpAry(wModelNo).Text3 = Native.TrimEdges(RecordReader.ReadField(pHandle, 100, wPos, False))
            rpAry(wModelNo).Text4 = Native.TrimEdges(RecordReader.ReadField(pHandle, 100, wPos, False))
            rpAry(wModelNo).Count8 = RecordReader.ReadInt(pHandle, wPos)

            ' Links always holds three Start/End pairs at indices 0 to 2, and all three are read.
            ' Unlike the other arrays here, it has no unused slot 0.
            ReDim rpAry(wModelNo).Links(2)
            For wLink = 0 To 2
                rpAry(wModelNo).Links(wLink).Start = RecordReader.ReadField(pHandle, wPos)
                rpAry(wModelNo).Links(wLink).End = RecordReader.ReadField(pHandle, wPos)
            Next wLink

            ' Range2 is four integers read back-to-back; nothing here checks their values.
            rpAry(wModelNo).Range2.Value1 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Range2.Value2 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Range2.Value3 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wModelNo).Range2.Value4 = RecordReader.ReadInt(pHandle, wPos)

            '----- スプライト -----
            rpAry(wModelNo).Count9 = RecordReader.ReadInt(pHandle, wPos)
            ' The sprite count is kept in wSpriteCnt because it is used twice: here to size
            ' Sprites, and after the rigs to size Clips. Each record therefore has one clip per
            ' sprite.
            wSpriteCnt = rpAry(wModelNo).Count9
            ReDim rpAry(wModelNo).Sprites(wSpriteCnt)
            For wSprite = 1 To wSpriteCnt
                ' Sprite texts have fixed widths of 3, 5 and 1. The 1-character Text3 is the key
                ' that CollectStringTable later passes to TranslateKey.
                rpAry(wModelNo).Sprites(wSprite).Text1 = Native.TrimEdges(RecordReader.ReadField(pHandle, 3, wPos, True))
                rpAry(wModelNo).Sprites(wSprite).Text2 = Native.TrimEdges(RecordReader.ReadField(pHandle, 5, wPos, True))
                rpAry(wModelNo).Sprites(wSprite).Text3 = Native.TrimEdges(RecordReader.ReadField(pHandle, 1, wPos, True))
                rpAry(wModelNo).Sprites(wSprite).Count1 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Sprites(wSprite).Count2 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Sprites(wSprite).Count3 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Sprites(wSprite).Count4 = RecordReader.ReadInt(pHandle, wPos)
                ' Count4 decides whether an eight-vector block is present in the stream. When it
                ' is 0, no vectors are read and Vectors holds only the empty slot 0. Otherwise
                ' exactly eight XYZ triples are read into slots 1 to 8, with no ZOffset shift.
                If rpAry(wModelNo).Sprites(wSprite).Count4 = 0 Then
                    ReDim rpAry(wModelNo).Sprites(wSprite).Vectors(0)
                Else
                    ReDim rpAry(wModelNo).Sprites(wSprite).Vectors(8)
                    For wFrame = 1 To 8
                        rpAry(wModelNo).Sprites(wSprite).Vectors(wFrame).X = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites(wSprite).Vectors(wFrame).Y = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites(wSprite).Vectors(wFrame).Z = RecordReader.ReadField(pHandle, wPos)
                    Next wFrame
                End If
                ' Frames is sized by the same Count4, so Count4 = 2 means the eight vectors above
                ' are read and then two frames follow. Each frame reads a point count, one numeric
                ' value and a second count, then that many points, each with ZOffset taken from Z.
                ReDim rpAry(wModelNo).Sprites(wSprite).Frames(rpAry(wModelNo).Sprites(wSprite).Count4)
                For wFrame = 1 To rpAry(wModelNo).Sprites(wSprite).Count4
                    rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Count1 = RecordReader.ReadInt(pHandle, wPos)
                    rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Measure1 = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Count2 = RecordReader.ReadInt(pHandle, wPos)
                    ReDim rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Vectors(rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Count1)
                    For wPoint = 1 To rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Count1
                        rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Vectors(wPoint).X = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Vectors(wPoint).Y = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Vectors(wPoint).Z = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Vectors(wPoint).Z = rpAry(wModelNo).Sprites(wSprite).Frames(wFrame).Vectors(wPoint).Z - ProjectState.ZOffset
                    Next wPoint
                Next wFrame
            Next wSprite

            '----- リグ -----
            rpAry(wModelNo).Count10 = RecordReader.ReadInt(pHandle, wPos)
            ' In the rig section the loop variable names are reused for other levels. wFrame
            ' indexes the rig, wPoint indexes a point or frame, and wSub indexes the point inside
            ' a frame.
            ReDim rpAry(wModelNo).Rigs(rpAry(wModelNo).Count10)
            For wFrame = 1 To rpAry(wModelNo).Count10
                ' Rig texts have widths of 1, 5 and 1; Text3 is the rig key read by
                ' CollectStringTable.
                rpAry(wModelNo).Rigs(wFrame).Text1 = Native.TrimEdges(RecordReader.ReadField(pHandle, 1, wPos, True))
                rpAry(wModelNo).Rigs(wFrame).Text2 = Native.TrimEdges(RecordReader.ReadField(pHandle, 5, wPos, True))
                rpAry(wModelNo).Rigs(wFrame).Text3 = Native.TrimEdges(RecordReader.ReadField(pHandle, 1, wPos, True))
                ' Root starts with the same count, value, count header as a frame and is followed
                ' by its own point list with ZOffset applied. After that come two triples, Pos1
                ' and Pos2, read without any Z shift.
                rpAry(wModelNo).Rigs(wFrame).Root.Count1 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Root.Measure1 = RecordReader.ReadField(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Root.Count2 = RecordReader.ReadInt(pHandle, wPos)
                ReDim rpAry(wModelNo).Rigs(wFrame).Root.Vectors(rpAry(wModelNo).Rigs(wFrame).Root.Count1)
                For wPoint = 1 To rpAry(wModelNo).Rigs(wFrame).Root.Count1
                    rpAry(wModelNo).Rigs(wFrame).Root.Vectors(wPoint).X = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Rigs(wFrame).Root.Vectors(wPoint).Y = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Rigs(wFrame).Root.Vectors(wPoint).Z = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Rigs(wFrame).Root.Vectors(wPoint).Z = rpAry(wModelNo).Rigs(wFrame).Root.Vectors(wPoint).Z - ProjectState.ZOffset
                Next wPoint
                rpAry(wModelNo).Rigs(wFrame).Root.Pos1.X = RecordReader.ReadField(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Root.Pos1.Y = RecordReader.ReadField(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Root.Pos1.Z = RecordReader.ReadField(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Root.Pos2.X = RecordReader.ReadField(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Root.Pos2.Y = RecordReader.ReadField(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Root.Pos2.Z = RecordReader.ReadField(pHandle, wPos)

                ' Two counts are read together before any frame. Count1 sizes Frames, and Count3
                ' is only stored. The same pattern follows later, with Count2 sizing Frames2 and
                ' Count4 stored, so each pair of counts must be read before the list it sizes.
                rpAry(wModelNo).Rigs(wFrame).Count1 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Count3 = RecordReader.ReadInt(pHandle, wPos)
                ReDim rpAry(wModelNo).Rigs(wFrame).Frames(rpAry(wModelNo).Rigs(wFrame).Count1)
                For wPoint = 1 To rpAry(wModelNo).Rigs(wFrame).Count1
                    rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Count1 = RecordReader.ReadInt(pHandle, wPos)
                    rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Measure1 = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Count2 = RecordReader.ReadInt(pHandle, wPos)
                    ReDim rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Vectors(rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Count1)
                    For wSub = 1 To rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Count1
                        rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Vectors(wSub).X = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Vectors(wSub).Y = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Vectors(wSub).Z = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Vectors(wSub).Z = rpAry(wModelNo).Rigs(wFrame).Frames(wPoint).Vectors(wSub).Z - ProjectState.ZOffset
                    Next wSub
                Next wPoint

                rpAry(wModelNo).Rigs(wFrame).Count2 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Rigs(wFrame).Count4 = RecordReader.ReadInt(pHandle, wPos)
                ' Frames2 is read with the same per-frame layout as Frames, including the ZOffset
                ' shift on each point.
                ReDim rpAry(wModelNo).Rigs(wFrame).Frames2(rpAry(wModelNo).Rigs(wFrame).Count2)
                For wPoint = 1 To rpAry(wModelNo).Rigs(wFrame).Count2
                    rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Count1 = RecordReader.ReadInt(pHandle, wPos)
                    rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Measure1 = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Count2 = RecordReader.ReadInt(pHandle, wPos)
                    ReDim rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Vectors(rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Count1)
                    For wSub = 1 To rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Count1
                        rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Vectors(wSub).X = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Vectors(wSub).Y = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Vectors(wSub).Z = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Vectors(wSub).Z = rpAry(wModelNo).Rigs(wFrame).Frames2(wPoint).Vectors(wSub).Z - ProjectState.ZOffset
                    Next wSub
                Next wPoint
            Next wFrame

            '----- クリップ -----
            ReDim rpAry(wModelNo).Clips(wSpriteCnt)
            ' Clips come after all rigs and reuse wSpriteCnt, so their number is tied to Count9
            ' rather than to a count of their own in the stream.
            For wSprite = 1 To wSpriteCnt
                ' Each clip reads Count1 and sizes three parallel arrays with it. Each step reads
                ' three triples in a fixed order, shifting Z for Vectors and Vectors2 but not for
                ' Vectors3. For Count1 = 2 that is six triples, or 18 numeric fields.
                rpAry(wModelNo).Clips(wSprite).Count1 = RecordReader.ReadInt(pHandle, wPos)
                ReDim rpAry(wModelNo).Clips(wSprite).Vectors(rpAry(wModelNo).Clips(wSprite).Count1)
                ReDim rpAry(wModelNo).Clips(wSprite).Vectors2(rpAry(wModelNo).Clips(wSprite).Count1)
                ReDim rpAry(wModelNo).Clips(wSprite).Vectors3(rpAry(wModelNo).Clips(wSprite).Count1)
                For wFrame = 1 To rpAry(wModelNo).Clips(wSprite).Count1
                    rpAry(wModelNo).Clips(wSprite).Vectors(wFrame).X = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors(wFrame).Y = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors(wFrame).Z = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors(wFrame).Z = rpAry(wModelNo).Clips(wSprite).Vectors(wFrame).Z - ProjectState.ZOffset
                    rpAry(wModelNo).Clips(wSprite).Vectors2(wFrame).X = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors2(wFrame).Y = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors2(wFrame).Z = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors2(wFrame).Z = rpAry(wModelNo).Clips(wSprite).Vectors2(wFrame).Z - ProjectState.ZOffset
                    rpAry(wModelNo).Clips(wSprite).Vectors3(wFrame).X = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors3(wFrame).Y = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors3(wFrame).Z = RecordReader.ReadField(pHandle, wPos)
                Next wFrame
                ' The second group repeats the pattern with Count2: Vectors4 and Vectors5 are
                ' shifted by ZOffset, and Vectors6 is left as stored.
                rpAry(wModelNo).Clips(wSprite).Count2 = RecordReader.ReadInt(pHandle, wPos)
                ReDim rpAry(wModelNo).Clips(wSprite).Vectors4(rpAry(wModelNo).Clips(wSprite).Count2)
                ReDim rpAry(wModelNo).Clips(wSprite).Vectors5(rpAry(wModelNo).Clips(wSprite).Count2)
                ReDim rpAry(wModelNo).Clips(wSprite).Vectors6(rpAry(wModelNo).Clips(wSprite).Count2)
                For wFrame = 1 To rpAry(wModelNo).Clips(wSprite).Count2
                    rpAry(wModelNo).Clips(wSprite).Vectors4(wFrame).X = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors4(wFrame).Y = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors4(wFrame).Z = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors4(wFrame).Z = rpAry(wModelNo).Clips(wSprite).Vectors4(wFrame).Z - ProjectState.ZOffset
                    rpAry(wModelNo).Clips(wSprite).Vectors5(wFrame).X = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors5(wFrame).Y = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors5(wFrame).Z = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors5(wFrame).Z = rpAry(wModelNo).Clips(wSprite).Vectors5(wFrame).Z - ProjectState.ZOffset
                    rpAry(wModelNo).Clips(wSprite).Vectors6(wFrame).X = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors6(wFrame).Y = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Clips(wSprite).Vectors6(wFrame).Z = RecordReader.ReadField(pHandle, wPos)
                Next wFrame
            Next wSprite

            '----- スプライト(2) -----
            rpAry(wModelNo).Count11 = RecordReader.ReadInt(pHandle, wPos)
            ' The second sprite list follows the first sprite layout, except that no 1-character
            ' Text3 follows the two texts, so the four counts begin one field earlier.
            ' CollectStringTable does not visit these sprites.
            wSprite2Cnt = rpAry(wModelNo).Count11
            ReDim rpAry(wModelNo).Sprites2(wSprite2Cnt)
            For wSprite2 = 1 To wSprite2Cnt
                rpAry(wModelNo).Sprites2(wSprite2).Text1 = Native.TrimEdges(RecordReader.ReadField(pHandle, 3, wPos, True))
                rpAry(wModelNo).Sprites2(wSprite2).Text2 = Native.TrimEdges(RecordReader.ReadField(pHandle, 5, wPos, True))
                rpAry(wModelNo).Sprites2(wSprite2).Count1 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Sprites2(wSprite2).Count2 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Sprites2(wSprite2).Count3 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wModelNo).Sprites2(wSprite2).Count4 = RecordReader.ReadInt(pHandle, wPos)
                ' As in the first sprite list, Count4 = 0 means there is no eight-vector block in
                ' the stream and Vectors holds only the empty slot 0. Any other value reads eight
                ' unshifted triples before the frames.
                If rpAry(wModelNo).Sprites2(wSprite2).Count4 = 0 Then
                    ReDim rpAry(wModelNo).Sprites2(wSprite2).Vectors(0)
                Else
                    ReDim rpAry(wModelNo).Sprites2(wSprite2).Vectors(8)
                    For wFrame = 1 To 8
                        rpAry(wModelNo).Sprites2(wSprite2).Vectors(wFrame).X = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites2(wSprite2).Vectors(wFrame).Y = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites2(wSprite2).Vectors(wFrame).Z = RecordReader.ReadField(pHandle, wPos)
                    Next wFrame
                End If
                ' Frame points of these sprites get the same ZOffset shift as those of the first
                ' list.
                ReDim rpAry(wModelNo).Sprites2(wSprite2).Frames(rpAry(wModelNo).Sprites2(wSprite2).Count4)
                For wFrame = 1 To rpAry(wModelNo).Sprites2(wSprite2).Count4
                    rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Count1 = RecordReader.ReadInt(pHandle, wPos)
                    rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Measure1 = RecordReader.ReadField(pHandle, wPos)
                    rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Count2 = RecordReader.ReadInt(pHandle, wPos)
                    ReDim rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Vectors(rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Count1)
                    For wPoint = 1 To rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Count1
                        rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Vectors(wPoint).X = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Vectors(wPoint).Y = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Vectors(wPoint).Z = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Vectors(wPoint).Z = rpAry(wModelNo).Sprites2(wSprite2).Frames(wFrame).Vectors(wPoint).Z - ProjectState.ZOffset
                    Next wPoint
                Next wFrame
            Next wSprite2
        Next wModelNo
    End Function

    '''=========================================================================
    ''' <summary>ノードデータの取得</summary>
    ''' <param name="pHandle">ファイルハンドル</param>
    ''' <param name="rpCnt">レコード数</param>
    ''' <param name="rpAry">ノードデータ配列</param>
    ''' <returns></returns>
    '''=========================================================================
    Private Shared Function ReadNodeRecords(ByVal pHandle As Integer, _
                               ByRef rpCnt As Long, ByRef rpAry() As Matrix.Track) As Boolean

        Dim wPos As Long
        Dim wNode As Integer
        Dim wGroup As Integer
        Dim wEntry As Integer
        Dim wPoint As Integer

        ' Like the section reader, this function returns True whenever it finishes, starts at
        ' position 33 and relies on each read call advancing wPos. Text here comes from ReadString
        ' rather than fixed-width ReadField calls, and no coordinate in a node record is shifted
        ' by ProjectState.ZOffset.
        ReadNodeRecords = True
        wPos = 33
        rpCnt = RecordReader.ReadLong(pHandle, wPos)
        ReDim rpAry(rpCnt)
        ' Nodes fill indices 1 to rpCnt and index 0 stays at its default; rpCnt = 0 leaves one
        ' empty element.
        For wNode = 1 To rpCnt
            rpAry(wNode).Text1 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
            rpAry(wNode).Count1 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wNode).Count2 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wNode).Count3 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wNode).Pos1.X = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos1.Y = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos1.Z = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos2.X = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos2.Y = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos2.Z = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Text2 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
            rpAry(wNode).Text3 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
            rpAry(wNode).Text4 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
            rpAry(wNode).Count4 = RecordReader.ReadInt(pHandle, wPos)
            ' Stamp is read as a Long and serves as the group count: Groups is sized 0 to Stamp,
            ' and groups 1 to Stamp are read.
            rpAry(wNode).Stamp = RecordReader.ReadLong(pHandle, wPos)
            ReDim rpAry(wNode).Groups(rpAry(wNode).Stamp)
            For wGroup = 1 To rpAry(wNode).Stamp
                rpAry(wNode).Groups(wGroup).Count1 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wNode).Groups(wGroup).Text1 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
                rpAry(wNode).Groups(wGroup).Count2 = RecordReader.ReadInt(pHandle, wPos)
                ' Each group reads a count, a text and an entry count. Each entry reads three
                ' counts, with Count3 giving the number of XYZ points, and two ReadMeasure values
                ' close the entry. For an entry with Count3 = 2, that is three integers, six
                ' numeric fields and two measures.
                ReDim rpAry(wNode).Groups(wGroup).Entries(rpAry(wNode).Groups(wGroup).Count2)
                For wEntry = 1 To rpAry(wNode).Groups(wGroup).Count2
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Count1 = RecordReader.ReadInt(pHandle, wPos)
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Count2 = RecordReader.ReadInt(pHandle, wPos)
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Count3 = RecordReader.ReadInt(pHandle, wPos)
                    ReDim rpAry(wNode).Groups(wGroup).Entries(wEntry).Vectors(rpAry(wNode).Groups(wGroup).Entries(wEntry).Count3)
                    For wPoint = 1 To rpAry(wNode).Groups(wGroup).Entries(wEntry).Count3
                        rpAry(wNode).Groups(wGroup).Entries(wEntry).Vectors(wPoint).X = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wNode).Groups(wGroup).Entries(wEntry).Vectors(wPoint).Y = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wNode).Groups(wGroup).Entries(wEntry).Vectors(wPoint).Z = RecordReader.ReadField(pHandle, wPos)
                    Next wPoint
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Measure1 = RecordReader.ReadMeasure(pHandle, wPos)
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Measure2 = RecordReader.ReadMeasure(pHandle, wPos)
                Next wEntry
            Next wGroup
        Next wNode
    End Function

    '''=========================================================================
    ''' <summary>ノードデータの取得(別形式)</summary>
    ''' <param name="pHandle">ファイルハンドル</param>
    ''' <param name="rpCnt">レコード数</param>
    ''' <param name="rpAry">ノードデータ配列</param>
    ''' <returns></returns>
    '''=========================================================================
    Private Shared Function ReadNodeRecordsAlt(ByVal pHandle As Integer, _
                               ByRef rpCnt As Long, ByRef rpAry() As Matrix.Track) As Boolean

        Dim wPos As Long
        Dim wNode As Integer
        Dim wGroup As Integer
        Dim wEntry As Integer
        Dim wPoint As Integer

        ' ReadNodeRecordsAlt reads the same sequence of fields into the same Matrix.Track shape as
        ' ReadNodeRecords. It also starts from position 33 and returns True whenever it finishes.
        ReadNodeRecordsAlt = True
        wPos = 33
        rpCnt = RecordReader.ReadLong(pHandle, wPos)
        ReDim rpAry(rpCnt)
        For wNode = 1 To rpCnt
            rpAry(wNode).Text1 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
            rpAry(wNode).Count1 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wNode).Count2 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wNode).Count3 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wNode).Pos1.X = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos1.Y = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos1.Z = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos2.X = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos2.Y = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Pos2.Z = RecordReader.ReadField(pHandle, wPos)
            rpAry(wNode).Text2 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
            rpAry(wNode).Text3 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
            rpAry(wNode).Text4 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
            rpAry(wNode).Count4 = RecordReader.ReadInt(pHandle, wPos)
            rpAry(wNode).Stamp = RecordReader.ReadLong(pHandle, wPos)
            ' Stamp again sizes Groups. An entry's points keep their Z as read, and its two
            ' measures follow the points.
            ReDim rpAry(wNode).Groups(rpAry(wNode).Stamp)
            For wGroup = 1 To rpAry(wNode).Stamp
                rpAry(wNode).Groups(wGroup).Count1 = RecordReader.ReadInt(pHandle, wPos)
                rpAry(wNode).Groups(wGroup).Text1 = Native.TrimEdges(RecordReader.ReadString(pHandle, wPos))
                rpAry(wNode).Groups(wGroup).Count2 = RecordReader.ReadInt(pHandle, wPos)
                ReDim rpAry(wNode).Groups(wGroup).Entries(rpAry(wNode).Groups(wGroup).Count2)
                For wEntry = 1 To rpAry(wNode).Groups(wGroup).Count2
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Count1 = RecordReader.ReadInt(pHandle, wPos)
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Count2 = RecordReader.ReadInt(pHandle, wPos)
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Count3 = RecordReader.ReadInt(pHandle, wPos)
                    ReDim rpAry(wNode).Groups(wGroup).Entries(wEntry).Vectors(rpAry(wNode).Groups(wGroup).Entries(wEntry).Count3)
                    For wPoint = 1 To rpAry(wNode).Groups(wGroup).Entries(wEntry).Count3
                        rpAry(wNode).Groups(wGroup).Entries(wEntry).Vectors(wPoint).X = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wNode).Groups(wGroup).Entries(wEntry).Vectors(wPoint).Y = RecordReader.ReadField(pHandle, wPos)
                        rpAry(wNode).Groups(wGroup).Entries(wEntry).Vectors(wPoint).Z = RecordReader.ReadField(pHandle, wPos)
                    Next wPoint
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Measure1 = RecordReader.ReadMeasure(pHandle, wPos)
                    rpAry(wNode).Groups(wGroup).Entries(wEntry).Measure2 = RecordReader.ReadMeasure(pHandle, wPos)
                Next wEntry
            Next wGroup
        Next wNode
    End Function

#End Region

#Region "名称一覧作成"

    '''=========================================================================
    ''' <summary>リグ・スプライトの名称一覧を作成する</summary>
    '''=========================================================================
    Public Shared Sub CollectStringTable()

        Dim wIdx As Integer
        Dim wMember As Integer
        Dim wRig As Integer
        Dim wSprite As Integer

        ' NameList starts with 101 slots, 0 to 100. wIdx counts names from 1, so slot 0 is never
        ' written.
        ReDim ProjectState.NameList(100)
        wIdx = 0
        ' Names are appended member by member, rigs before sprites within each member, and all
        ' MemberArray members before any MemberArrayAlt member. A name's index depends only on
        ' this order.
        For wMember = 1 To ProjectState.MemberCount
            ' Bounds come from UBound of each array, so Rigs and Sprites must already be allocated
            ' for every member up to MemberCount. An array sized 0 adds no names.
            For wRig = 1 To UBound(ProjectState.MemberArray(wMember).Rigs)
                wIdx = wIdx + 1
                ' The list grows in steps of 100, and Preserve keeps the earlier names; for
                ' example, the 101st name raises the upper bound from 100 to 200.
                If UBound(ProjectState.NameList) < wIdx Then
                    ReDim Preserve ProjectState.NameList(UBound(ProjectState.NameList) + 100)
                End If
                ' A key that TranslateKey does not match still takes a slot and holds an empty
                ' string, so indices stay aligned with the walk order.
                ProjectState.NameList(wIdx) = TranslateKey(ProjectState.MemberArray(wMember).Rigs(wRig).Text3)
            Next wRig
            For wSprite = 1 To UBound(ProjectState.MemberArray(wMember).Sprites)
                wIdx = wIdx + 1
                If UBound(ProjectState.NameList) < wIdx Then
                    ReDim Preserve ProjectState.NameList(UBound(ProjectState.NameList) + 100)
                End If
                ProjectState.NameList(wIdx) = TranslateKey(ProjectState.MemberArray(wMember).Sprites(wSprite).Text3)
            Next wSprite
        Next wMember

        ' The second member set repeats the same rig-then-sprite walk and continues numbering from
        ' where the first set stopped.
        For wMember = 1 To ProjectState.MemberCountAlt
            For wRig = 1 To UBound(ProjectState.MemberArrayAlt(wMember).Rigs)
                wIdx = wIdx + 1
                If UBound(ProjectState.NameList) < wIdx Then
                    ReDim Preserve ProjectState.NameList(UBound(ProjectState.NameList) + 100)
                End If
                ProjectState.NameList(wIdx) = TranslateKey(ProjectState.MemberArrayAlt(wMember).Rigs(wRig).Text3)
            Next wRig
            For wSprite = 1 To UBound(ProjectState.MemberArrayAlt(wMember).Sprites)
                wIdx = wIdx + 1
                If UBound(ProjectState.NameList) < wIdx Then
                    ReDim Preserve ProjectState.NameList(UBound(ProjectState.NameList) + 100)
                End If
                ProjectState.NameList(wIdx) = TranslateKey(ProjectState.MemberArrayAlt(wMember).Sprites(wSprite).Text3)
            Next wSprite
        Next wMember

        ' The final trim sets the upper bound to the name count. For two members with one rig and
        ' two sprites each and no second set, wIdx = 6 and NameList ends as 0 to 6. With no names
        ' it shrinks to a single empty slot 0.
        ReDim Preserve ProjectState.NameList(wIdx)
    End Sub

    '''=========================================================================
    ''' <summary>キーを表示用の名称に変換する</summary>
    ''' <param name="pKey">キー</param>
    ''' <returns>名称(該当なしは空文字)</returns>
    '''=========================================================================
    Public Shared Function TranslateKey(ByVal pKey As String) As String
        ' The result starts empty, so any key not listed below returns an empty string.
        Dim wRet As String = ""

        ' The Case expressions are method calls, evaluated in order until one equals pKey, so a
        ' lookup may call several StringTable methods. The first match wins, and each case maps
        ' one key to one StringTable text.
        Select Case pKey
            Case StringTable.DecodeAt150Len2()
                wRet = StringTable.GetText045()
            Case StringTable.DecodeAt152Len2()
                wRet = StringTable.GetText046()
            Case StringTable.DecodeAt4Len2()
                wRet = StringTable.GetText047()
            Case StringTable.DecodeAt20Len2()
                wRet = StringTable.GetText048()
            Case StringTable.DecodeAt132Len2()
                wRet = StringTable.GetText049()
            Case StringTable.DecodeAt370Len2()
                wRet = StringTable.GetText050()
            Case StringTable.DecodeAt156Len2()
                wRet = StringTable.GetText051()
            Case StringTable.DecodeAt158Len2()
                wRet = StringTable.GetText052()
            Case StringTable.DecodeAt134Len2()
                wRet = StringTable.GetText053()
            Case StringTable.DecodeAt3728Len2()
                wRet = StringTable.GetText054()
            Case StringTable.DecodeAt130Len2()
                wRet = StringTable.GetText055()
            Case StringTable.DecodeAt618Len2()
                wRet = StringTable.GetText056()
            Case StringTable.DecodeAt26Len2()
                wRet = StringTable.GetText057()
            Case StringTable.DecodeAt610Len2()
                wRet = StringTable.GetText058()
            Case StringTable.DecodeAt2142Len2()
                wRet = StringTable.GetText059()
        End Select

        ' Callers receive either the text chosen by the matching case or the initial empty string.
        Return wRet
    End Function

#End Region

End Class
End Namespace
