' Loads five binary configuration files into shared arrays on ProjectState, one Load function per
' file. Each function returns True when the file was read or is absent, and False when its path is
' empty or a read throws. Each path comes from PathBuilder.BuildPath over a StringTable entry, and
' PathBuilder.ValidatePath is called with the same entry once the file is closed. Three loaders
' share one layout: a header of 6-byte entries, one per channel, each holding a count and a
' 1-based start index, followed from byte 512 by fixed-size rows. The other two place each 64-byte
' record through an index from RecordReader.bpx, so ProjectState.bse, bsf and bsg must be set
' before any loader runs.
Namespace App.Resources
Partial Public Class BinaryModelReader


#Region "读出硬件配置文件"

    '=========================================================
    '作  用：用于读出硬件配置文件
    '=========================================================
    Public Shared Function LoadPrimaryGrid() As Boolean

        ' Stays False unless the Try block runs to its end, so False means an empty path or a
        ' thrown exception; a missing file still returns True, with bxi left at its cleared size.
        Dim 读出硬件配置文件 As Boolean = False
        Dim 读文件出错 As Boolean
        Dim 硬件配置文件名称 As String = ""
        Dim 文件名 As String = ""
        Dim 当前通道号 As Integer = 0
        Dim 读文件偏移地址 As Long
        Dim 数组下标 As Integer = 1
        Dim 通道数组(0) As Integer
        Dim 记录号 As Long
        Dim 记录数组(0) As Long

        读文件出错 = False
        ' Cleared first so that a skipped or failed load never leaves rows from an earlier call in
        ' bxi.
        ReDim ProjectState.bxi(0, 0)
        硬件配置文件名称 = PathBuilder.BuildPath(StringTable.GetText064())
        If 硬件配置文件名称 <> "" Then
            Try
                ' Dir$ returns an empty string when no file matches, so the channel stays 0 and
                ' both the read below and the close in Finally are skipped.
                If (Dir$(硬件配置文件名称) <> "") Then
                    当前通道号 = FreeFile()
                    FileOpen(当前通道号, 硬件配置文件名称, OpenMode.Binary)
                End If
                If (当前通道号 > 0) Then
                    ' Temporary second bound of 1 (the initial value of 数组下标); the real bound is
                    ' set once every channel's count is known.
                    ReDim ProjectState.bxi(ProjectState.bsg + 1, 数组下标)
                    ReDim 通道数组(ProjectState.bsg + 1)
                    ReDim 记录数组(ProjectState.bsg + 1)
                    ReDim ProjectState.bxv(ProjectState.bsg + 1)
                    数组下标 = 0
                    ' Header pass, including channel 0. Entry i starts at i*6+1, so channel 0 is
                    ' at byte 1 and channel 2 at byte 13; each entry is a 2-byte count then a
                    ' 4-byte start index, the same widths the repair branch below writes back.
                    For 通道号 As Integer = 0 To ProjectState.bsg + 1
                        记录号 = 通道号 * 6L + 1
                        ProjectState.bxv(通道号).Count1 = RecordReader.cer(当前通道号, 记录号)
                        ProjectState.bxv(通道号).Stamp = RecordReader.ces(当前通道号, 记录号)
                        通道数组(通道号) = ProjectState.bxv(通道号).Count1
                        记录数组(通道号) = ProjectState.bxv(通道号).Stamp
                        ' Keeps the largest count so that one rectangular array can hold every
                        ' channel's rows.
                        If 数组下标 < 通道数组(通道号) Then
                            数组下标 = 通道数组(通道号)
                        End If
                    Next
                    ' ReDim without Preserve discards the placeholder. The bound is taken from the
                    ' raw counts, before the 8224 reset below, so a channel holding 8224 still
                    ' sets the width.
                    ReDim ProjectState.bxi(ProjectState.bsg + 1, 数组下标)

                    ' Starts at 1, so channel 0's header entry is read but its rows never are.
                    For 通道号 As Integer = 1 To (ProjectState.bsg + 1)
                        ' A count of exactly 8224 is treated as no rows: it is zeroed in memory
                        ' and the header entry is rewritten in the file with count 0 and the
                        ' unchanged start index, so loading can modify the file and a later load
                        ' reads 0.
                        If 通道数组(通道号) = 8224 Then
                            通道数组(通道号) = 0
                            ProjectState.bxv(通道号).Count1 = 通道数组(通道号)
                            ProjectState.bxv(通道号).Stamp = 记录数组(通道号)
                            读文件偏移地址 = 通道号 * 6L + 1
                            ' CShort and CInt fix the written widths at 2 and 4 bytes, matching
                            ' the 6-byte entry stride used to find the position.
                            FilePut(当前通道号, CShort(ProjectState.bxv(通道号).Count1), 读文件偏移地址)
                            读文件偏移地址 = 读文件偏移地址 + 2
                            FilePut(当前通道号, CInt(ProjectState.bxv(通道号).Stamp), 读文件偏移地址)
                            读文件偏移地址 = 读文件偏移地址 + 4
                        End If
                        ' With a count of 0 the loop body never runs and the channel keeps default
                        ' rows.
                        For 序号 As Integer = 1 To 通道数组(通道号)
                            读文件偏移地址 = 512 + ((记录数组(通道号) + 序号 - 2) * 96) + 1
                            ' Every field of the row is read through the one offset variable in
                            ' this order, so moving or inserting a line here changes which bytes
                            ' land in which field.
                            ProjectState.bxi(通道号, 序号).Text1 = Native.TrimEdges(RecordReader.bpx(当前通道号, 32, 读文件偏移地址, True))
                            ProjectState.bxi(通道号, 序号).Count1 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Count2 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Count3 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Count4 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure1 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure2 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure3 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure4 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure5 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure6 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure7 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure8 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure9 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure10 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure11 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Measure12 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxi(通道号, 序号).Text2 = Native.TrimEdges(RecordReader.bpx(当前通道号, 8, 读文件偏移地址, True))
                        Next
                    Next
                End If
                读出硬件配置文件 = True
            Catch ex As Exception
                读文件出错 = True
            Finally
                ' Runs in Finally, so the file is closed whether the rows were read or an
                ' exception stopped the read partway, possibly leaving bxi half filled.
                If (当前通道号 > 0) Then
                    FileClose(当前通道号)
                End If
            End Try
            ' Called after the close on every path that had a non-empty name, whether the read
            ' succeeded or not.
            PathBuilder.ValidatePath(StringTable.GetText064())
        End If

        Return 读出硬件配置文件
    End Function
#End Region

#Region "读入I/O配置文件"
    '=========================================================
    '作  用：用于读出文件读入硬件IO配置
    '=========================================================
    Public Shared Function LoadSecondaryGrid() As Boolean
        ' Same result rules as LoadPrimaryGrid: False only for an empty path or an exception, True
        ' for a read or missing file.
        Dim 读入IO配置文件 As Boolean = False
        Dim 读文件出错 As Boolean
        Dim 硬件配置文件名称 As String = ""
        Dim 文件名 As String = ""
        Dim 当前通道号 As Integer = 0
        Dim 读文件偏移地址 As Long
        Dim 数组下标 As Integer = 1
        Dim 通道数组(0) As Integer
        Dim 记录号 As Long
        Dim 记录数组(0) As Long

        读文件出错 = False
        ' Clears bxk so a skipped or failed load leaves no stale rows.
        ReDim ProjectState.bxk(0, 0)
        硬件配置文件名称 = PathBuilder.BuildPath(StringTable.GetText063())
        If 硬件配置文件名称 <> "" Then
            Try
                If (Dir$(硬件配置文件名称) <> "") Then
                    当前通道号 = FreeFile()
                    FileOpen(当前通道号, 硬件配置文件名称, OpenMode.Binary)
                End If
                If (当前通道号 > 0) Then
                    ReDim ProjectState.bxk(ProjectState.bsg + 1, 数组下标)
                    ReDim 通道数组(ProjectState.bsg + 1)
                    ReDim 记录数组(ProjectState.bsg + 1)
                    ReDim ProjectState.bxs(ProjectState.bsg + 1)
                    数组下标 = 0

                    ' Header entries are 6 bytes each, starting at byte 1 for channel 0, and give
                    ' each channel's row count and 1-based start index.
                    For 通道号 As Integer = 0 To ProjectState.bsg + 1
                        记录号 = 通道号 * 6L + 1
                        ProjectState.bxs(通道号).Count1 = RecordReader.cer(当前通道号, 记录号)
                        ProjectState.bxs(通道号).Stamp = RecordReader.ces(当前通道号, 记录号)
                        通道数组(通道号) = ProjectState.bxs(通道号).Count1
                        记录数组(通道号) = ProjectState.bxs(通道号).Stamp
                        If 数组下标 < 通道数组(通道号) Then
                            数组下标 = 通道数组(通道号)
                        End If
                    Next
                    ' Bound taken from the largest raw count; resizing without Preserve drops the
                    ' placeholder.
                    ReDim ProjectState.bxk(ProjectState.bsg + 1, 数组下标)

                    For 通道号 As Integer = 1 To (ProjectState.bsg + 1)
                        ' A count of 8224 is zeroed and written back to the header, so the file
                        ' itself is updated during loading.
                        If 通道数组(通道号) = 8224 Then
                            通道数组(通道号) = 0
                            ProjectState.bxs(通道号).Count1 = 通道数组(通道号)
                            ProjectState.bxs(通道号).Stamp = 记录数组(通道号)
                            读文件偏移地址 = 通道号 * 6L + 1
                            FilePut(当前通道号, CShort(ProjectState.bxs(通道号).Count1), 读文件偏移地址)
                            读文件偏移地址 = 读文件偏移地址 + 2
                            FilePut(当前通道号, CInt(ProjectState.bxs(通道号).Stamp), 读文件偏移地址)
                            读文件偏移地址 = 读文件偏移地址 + 4
                        End If
                        ' Rows use the same 96-byte stride and 512-byte header offset as
                        ' LoadPrimaryGrid; start 2, row 1 gives 512+1*96+1 = 609.
                        For 序号 As Integer = 1 To 通道数组(通道号)
                            读文件偏移地址 = 512 + ((记录数组(通道号) + 序号 - 2) * 96) + 1
                            ' The field order differs from bxi, with several 1-byte text fields
                            ' between the numbers, and reads must stay in file order because they
                            ' share one offset variable.
                            ProjectState.bxk(通道号, 序号).Text1 = Native.TrimEdges(RecordReader.bpx(当前通道号, 32, 读文件偏移地址, True))
                            ProjectState.bxk(通道号, 序号).Text2 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxk(通道号, 序号).Count1 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Count2 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Measure1 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Measure2 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Measure3 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Text3 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxk(通道号, 序号).Count3 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Count4 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Measure4 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Measure5 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Measure6 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxk(通道号, 序号).Text4 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxk(通道号, 序号).Text5 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ' The final 28-byte text field closes the row.
                            ProjectState.bxk(通道号, 序号).Text6 = Native.TrimEdges(RecordReader.bpx(当前通道号, 28, 读文件偏移地址, True))
                        Next
                    Next
                End If
                读入IO配置文件 = True
            Catch ex As Exception
                读文件出错 = True
            Finally
                ' Closed in Finally, so an exception partway still releases the file.
                If (当前通道号 > 0) Then
                    FileClose(当前通道号)
                End If
            End Try
            PathBuilder.ValidatePath(StringTable.GetText063())
        End If
        Return 读入IO配置文件
    End Function
#End Region

#Region "读出局部变量参数配置文件"

    '=========================================================
    '作  用：用于读出局部变量参数配置文件
    '参  数：无
    '=========================================================
    Public Shared Function LoadVolumeGrid() As Boolean
        ' True after a full read or when the file is absent; False for an empty path or an
        ' exception.
        Dim 读入局部变量参数配置文件 As Boolean = False
        Dim 硬件配置文件名称 As String = ""
        Dim 打开文件号 As Integer = 0
        Dim 读文件出错 As Boolean

        读文件出错 = False
        ' Reset so a missing file leaves a single default element rather than the previous grid.
        ReDim ProjectState.bxm(0, 0, 0)
        硬件配置文件名称 = PathBuilder.BuildPath(StringTable.GetText062())
        If 硬件配置文件名称 <> "" Then
            Try
                If (Dir$(硬件配置文件名称) <> "") Then
                    打开文件号 = FreeFile()
                    FileOpen(打开文件号, 硬件配置文件名称, OpenMode.Binary)
                End If
                If (打开文件号 > 0) Then
                    Dim 机箱号, 槽号 As Integer
                    Dim 偏移地址 As Long
                    ' Three-dimensional grid indexed as (channel up to bse+1, chassis up to bsf+1,
                    ' slot up to bsg+1), every index starting at 0.
                    ReDim ProjectState.bxm(ProjectState.bse + 1, ProjectState.bsf + 1, ProjectState.bsg + 1)
                    ' Loop order does not affect the result, because each element's position comes
                    ' from its own record index rather than from reading sequentially.
                    For 槽号 = 0 To ProjectState.bsg + 1
                        For 机箱号 = 0 To ProjectState.bsf + 1
                            ' The record index from RecordReader.bpx is 1-based and records are 64
                            ' bytes with no header area: index 1 maps to byte 1 and index 3 to
                            ' byte (3-1)*64+1 = 129.
                            For 通道号 As Integer = 0 To ProjectState.bse + 1
                                偏移地址 = ((RecordReader.bpx(通道号, 机箱号, 槽号) - 1L) * 64) + 1
                                ' The fields of one record are read through the shared offset in
                                ' file order: a 32-byte text, four counts, two measures and a
                                ' 16-byte text.
                                ProjectState.bxm(通道号, 机箱号, 槽号).Text1 = Native.TrimEdges(RecordReader.bpx(打开文件号, 32, 偏移地址, True))
                                ProjectState.bxm(通道号, 机箱号, 槽号).Count1 = RecordReader.cer(打开文件号, 偏移地址)
                                ProjectState.bxm(通道号, 机箱号, 槽号).Count2 = RecordReader.cer(打开文件号, 偏移地址)
                                ProjectState.bxm(通道号, 机箱号, 槽号).Count3 = RecordReader.cer(打开文件号, 偏移地址)
                                ProjectState.bxm(通道号, 机箱号, 槽号).Count4 = RecordReader.cer(打开文件号, 偏移地址)
                                ProjectState.bxm(通道号, 机箱号, 槽号).Measure1 = RecordReader.cet(打开文件号, 偏移地址)
                                ProjectState.bxm(通道号, 机箱号, 槽号).Measure2 = RecordReader.cet(打开文件号, 偏移地址)
                                ProjectState.bxm(通道号, 机箱号, 槽号).Text2 = Native.TrimEdges(RecordReader.bpx(打开文件号, 16, 偏移地址, True))
                            Next
                        Next
                    Next

                End If
                读入局部变量参数配置文件 = True
            Catch ex As Exception
                读文件出错 = True
            Finally
                If (打开文件号 > 0) Then
                    FileClose(打开文件号)
                End If
            End Try
            PathBuilder.ValidatePath(StringTable.GetText062())
        End If
        Return 读入局部变量参数配置文件
    End Function
#End Region

#Region "读出机械臂参数配置文件"

    '=========================================================
    '作  用：用于读出机械臂参数配置文件
    '参  数：无
    '=========================================================
    Public Shared Function LoadQuadGrid() As Boolean
        ' True after a full read or a missing file; False for an empty path or an exception.
        Dim 读出机械臂参数配置文件 As Boolean = False
        Dim 硬件配置文件名称 As String
        Dim 打开文件号 As Integer = 0
        Dim 读文件出错 As Boolean
        读文件出错 = False
        Dim 分组号 As Integer = 0
        Dim 坐标轴 As Integer = 0
        Dim 机箱号 As Integer = 0
        Dim 槽号 As Integer = 0
        Dim 记录号 As Long
        ' Unlike the other loaders, bxn is sized to full bounds before the path check and never
        ' reset to zero size, so callers always get these bounds, with default elements where
        ' nothing was read. The slot bound is bsg, not bsg+1.
        ReDim ProjectState.bxn(ProjectState.bse + 1, ProjectState.bsf + 1, ProjectState.bsg, 1)
        硬件配置文件名称 = PathBuilder.BuildPath(StringTable.GetText061())
        If 硬件配置文件名称 <> "" Then
            Try
                If (Dir$(硬件配置文件名称) <> "") Then
                    打开文件号 = FreeFile()
                    FileOpen(打开文件号, 硬件配置文件名称, OpenMode.Binary)
                End If
                If (打开文件号 > 0) Then
                    ' Slot 0 is never loaded and keeps default values.
                    For 槽号 = 1 To ProjectState.bsg
                        分组号 = 0
                        ' Group 0 walks chassis from 1 and axes from 0, so chassis 0 in group 0
                        ' keeps defaults.
                        For 机箱号 = 1 To (ProjectState.bsf + 1)
                            ' Each record is located independently: a 1-based index from
                            ' RecordReader.bpx times 64 bytes, so index 2 starts at byte 65.
                            For 坐标轴 = 0 To ProjectState.bse + 1
                                记录号 = ((RecordReader.bpx(坐标轴, 机箱号, 槽号, 分组号)) - 1L) * 64 + 1
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text1 = Native.TrimEdges(RecordReader.bpx(打开文件号, 32, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Count1 = RecordReader.cer(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Count2 = RecordReader.cer(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Count3 = RecordReader.cer(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Count4 = RecordReader.cer(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text2 = Native.TrimEdges(RecordReader.bpx(打开文件号, 1, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Measure1 = RecordReader.cet(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text3 = Native.TrimEdges(RecordReader.bpx(打开文件号, 1, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Measure2 = RecordReader.cet(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text4 = Native.TrimEdges(RecordReader.bpx(打开文件号, 1, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Measure3 = RecordReader.cet(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text5 = Native.TrimEdges(RecordReader.bpx(打开文件号, 1, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Measure4 = RecordReader.cet(打开文件号, 记录号)
                                ' The 4-byte text field is the last field read for the record.
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text6 = Native.TrimEdges(RecordReader.bpx(打开文件号, 4, 记录号, True))
                            Next
                        Next
                        分组号 = 1
                        ' Group 1 swaps the loop nesting and starts axes at 1, so axis 0 in group
                        ' 1 keeps defaults while chassis 0 is read.
                        For 坐标轴 = 1 To (ProjectState.bse + 1)
                            For 机箱号 = 0 To ProjectState.bsf + 1
                                记录号 = ((RecordReader.bpx(坐标轴, 机箱号, 槽号, 分组号)) - 1L) * 64 + 1
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text1 = Native.TrimEdges(RecordReader.bpx(打开文件号, 32, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Count1 = RecordReader.cer(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Count2 = RecordReader.cer(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Count3 = RecordReader.cer(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Count4 = RecordReader.cer(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text2 = Native.TrimEdges(RecordReader.bpx(打开文件号, 1, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Measure1 = RecordReader.cet(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text3 = Native.TrimEdges(RecordReader.bpx(打开文件号, 1, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Measure2 = RecordReader.cet(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text4 = Native.TrimEdges(RecordReader.bpx(打开文件号, 1, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Measure3 = RecordReader.cet(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text5 = Native.TrimEdges(RecordReader.bpx(打开文件号, 1, 记录号, True))
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Measure4 = RecordReader.cet(打开文件号, 记录号)
                                ProjectState.bxn(坐标轴, 机箱号, 槽号, 分组号).Text6 = Native.TrimEdges(RecordReader.bpx(打开文件号, 4, 记录号, True))
                            Next
                        Next

                    Next
                End If
                读出机械臂参数配置文件 = True
            Catch ex As Exception
                读文件出错 = True
            Finally
                ' Closing in Finally means a partial read still releases the file, though bxn may
                ' be only partly filled.
                If (打开文件号 > 0) Then
                    FileClose(打开文件号)
                End If
            End Try
            PathBuilder.ValidatePath(StringTable.GetText061())
        End If
        Return 读出机械臂参数配置文件
    End Function
#End Region

#Region "读出轴运行参数配置"

    '=========================================================
    '作  用：用于读出轴运行参数配置
    '参  数：无
    '=========================================================
    Public Shared Function LoadExtendedGrid() As Boolean
        ' Same result rules as the other loaders: False only for an empty path or an exception.
        Dim 读出轴运行参数配置 As Boolean = False
        Dim 读文件出错 As Boolean
        Dim 硬件配置文件名称 As String = ""
        Dim 文件名 As String = ""
        Dim 当前通道号 As Integer = 0
        Dim 读文件偏移地址 As Long
        Dim 数组下标 As Integer = 1
        Dim 通道数组(0) As Integer
        Dim 记录号 As Long
        Dim 记录数组(0) As Long

        读文件出错 = False
        ' Cleared first so a missing or failed file leaves no stale rows in bxc.
        ReDim ProjectState.bxc(0, 0)
        硬件配置文件名称 = PathBuilder.BuildPath(StringTable.GetText060())
        If 硬件配置文件名称 <> "" Then
            Try
                If (Dir$(硬件配置文件名称) <> "") Then
                    当前通道号 = FreeFile()
                    FileOpen(当前通道号, 硬件配置文件名称, OpenMode.Binary)
                End If
                If (当前通道号 > 0) Then
                    ReDim ProjectState.bxc(ProjectState.bsg + 1, 数组下标)
                    ReDim 通道数组(ProjectState.bsg + 1)
                    ReDim 记录数组(ProjectState.bsg + 1)
                    ReDim ProjectState.bxu(ProjectState.bsg + 1)
                    数组下标 = 0
                    ' Same 6-byte header scan as the other channel-based loaders: entry i at byte
                    ' i*6+1, with a count and a 1-based start index.
                    For 通道号 As Integer = 0 To ProjectState.bsg + 1
                        记录号 = 通道号 * 6L + 1
                        ProjectState.bxu(通道号).Count1 = RecordReader.cer(当前通道号, 记录号)
                        ProjectState.bxu(通道号).Stamp = RecordReader.ces(当前通道号, 记录号)
                        通道数组(通道号) = ProjectState.bxu(通道号).Count1
                        记录数组(通道号) = ProjectState.bxu(通道号).Stamp
                        If 数组下标 < 通道数组(通道号) Then
                            数组下标 = 通道数组(通道号)
                        End If
                    Next
                    ' Bound set from the largest raw count before any 8224 count is reset.
                    ReDim ProjectState.bxc(ProjectState.bsg + 1, 数组下标)

                    For 通道号 As Integer = 1 To (ProjectState.bsg + 1)
                        ' A count of 8224 is turned into 0 in memory and rewritten in the header,
                        ' so this load can modify the file.
                        If 通道数组(通道号) = 8224 Then
                            通道数组(通道号) = 0
                            ProjectState.bxu(通道号).Count1 = 通道数组(通道号)
                            ProjectState.bxu(通道号).Stamp = 记录数组(通道号)
                            读文件偏移地址 = 通道号 * 6L + 1
                            FilePut(当前通道号, CShort(ProjectState.bxu(通道号).Count1), 读文件偏移地址)
                            读文件偏移地址 = 读文件偏移地址 + 2
                            FilePut(当前通道号, CInt(ProjectState.bxu(通道号).Stamp), 读文件偏移地址)
                            读文件偏移地址 = 读文件偏移地址 + 4
                        End If

                        ' Rows use a 160-byte stride after the 512-byte header area: start 2 and
                        ' row 1 give 512+1*160+1 = 673, and row 2 gives 833.
                        For 序号 As Integer = 1 To 通道数组(通道号)
                            读文件偏移地址 = 512 + ((记录数组(通道号) + 序号 - 2) * 160) + 1
                            ' Two 32-byte texts open the row, and every later field is read
                            ' through the same offset in file order.
                            ProjectState.bxc(通道号, 序号).Text1 = Native.TrimEdges(RecordReader.bpx(当前通道号, 32, 读文件偏移地址, True))
                            ProjectState.bxc(通道号, 序号).Text2 = Native.TrimEdges(RecordReader.bpx(当前通道号, 32, 读文件偏移地址, True))
                            ProjectState.bxc(通道号, 序号).Count1 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count2 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ' In this file the measure fields are read with cet, the same reader
                            ' as in the other files.
                            ProjectState.bxc(通道号, 序号).Measure1 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Measure2 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count3 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count4 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Measure3 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Measure4 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Text3 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxc(通道号, 序号).Measure5 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Text4 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxc(通道号, 序号).Text5 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxc(通道号, 序号).Measure6 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Text6 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxc(通道号, 序号).Measure7 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Text7 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxc(通道号, 序号).Measure8 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Text8 = Native.TrimEdges(RecordReader.bpx(当前通道号, 1, 读文件偏移地址, True))
                            ProjectState.bxc(通道号, 序号).Measure9 = RecordReader.cet(当前通道号, 读文件偏移地址)
                            ' Eight consecutive counts precede the closing text field.
                            ProjectState.bxc(通道号, 序号).Count5 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count6 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count7 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count8 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count9 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count10 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count11 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ProjectState.bxc(通道号, 序号).Count12 = RecordReader.cer(当前通道号, 读文件偏移地址)
                            ' The final 30-byte text ends the row.
                            ProjectState.bxc(通道号, 序号).Text9 = Native.TrimEdges(RecordReader.bpx(当前通道号, 30, 读文件偏移地址, True))
                        Next
                    Next
                End If
                读出轴运行参数配置 = True
            Catch ex As Exception
                读文件出错 = True
            Finally
                ' Released in Finally on both success and failure.
                If (当前通道号 > 0) Then
                    FileClose(当前通道号)
                End If
            End Try
            ' Runs after the close whatever the outcome, as in the other loaders.
            PathBuilder.ValidatePath(StringTable.GetText060())
        End If
        Return 读出轴运行参数配置
    End Function
#End Region

End Class

End Namespace
