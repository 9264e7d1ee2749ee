Imports System.Text
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

''' <summary>
''' Writes, in a new temp folder, what the tests run on: model.csv, the SIRCAD job beside it
''' (model.job, laid out as the readers read it) and the workbook book.xlsx. The job has one span
''' each way (grid X1-X2, Y1-Y2) and the floors 1FL and 2FL: RC column C1 at X1/Y1 and steel column
''' SC1 (H-400x200, a profile the workbook lacks) at X2/Y1 on 1FL, RC girder G1 along X1-X2 on Y1 on
''' 2FL. A non-zero earlierProfile puts a profile that an earlier run added, with that index, in
''' the workbook's table of new profiles.
''' </summary>
Friend NotInheritable Class TestJob
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "UpdateMSExcel-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Csv As String = Path.Combine(Folder, "model.csv")
    Public ReadOnly Job As String = Path.Combine(Folder, "model.job")
    Public ReadOnly Book As String = Path.Combine(Folder, "book.xlsx")

    Public Sub New(Optional ByVal earlierProfile As Integer = 0)
        Directory.CreateDirectory(Job)
        File.WriteAllText(Csv, "")
        WriteJob()
        WriteBook(earlierProfile)
    End Sub

    ''' <summary>The job path as the link program hands it on, with Windows separators.</summary>
    Public ReadOnly Property JobPath As String
        Get
            Return Folder & "\model.job"
        End Get
    End Property

    Private Sub Text(ByVal key As String, ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(Job, key & ".job"), lines)
    End Sub

    Private Sub Bytes(ByVal key As String, ByVal data As Rec)
        File.WriteAllBytes(Path.Combine(Job, key & ".job"), data.ToArray())
    End Sub

    Private Sub WriteJob()
        Text("KEI001", "test job", "2", "1", "1", "0", "1", "0", "1", "0")   ' type, spans X Y, floors, base floor, GL
        Text("KEI002", "6000", "6000", "3500")
        Text("DW-TNAME", "1FL", "2FL", "X1", "X2", "Y1", "Y2")
        Text("FUGOLOG", "CCC,1FL,C1,1C1", "GGG,2FL,G1,2G1", "XXX,1FL,A,B")   ' kind, floor, SIRCAD mark, original mark

        ' RC column section list: 256-byte records.
        Text("CCCPOI", "1", "C1", "5")
        Bytes("CCCSTA", New Rec().S("C1", 7).S("1", 1).F32(600, 700).S("1", 1).S("D25", 3).S("", 3) _
            .I16(4, 0, 0, 0, 5, 0, 0, 0).S("D22", 3).S("", 3).I16(3, 0, 0, 0, 2, 0, 0, 0) _
            .S("D13", 10).S("4", 3).F32(100).S("D13", 10).S("3", 3).F32(150).Pad(256))
        ' RC column placements: 64-byte records, layer 1 is records 5 to 8 (C1 at record 5).
        Bytes("CCCHAI_1", New Rec().Pad(4 * 64).S("C1", 32).Pad(8 * 64))

        ' RC girder section list.
        Text("GGGPOI", "1", "G1", "0", "26")
        Bytes("GGGSTA", New Rec().S("G1", 9).S("1", 1).F32(400, 800, 400, 800, 400, 800, 0, 0) _
            .S("D25", 3).S("", 3).I16(3, 0, 0, 0, 2, 0, 6, 0) _
            .S("D25", 3).S("", 3).I16(3, 0, 0, 0, 2, 0, 7, 0) _
            .S("D25", 3).S("", 3).I16(3, 0, 0, 0, 2, 0, 8, 0).Pad(256))
        ' RC girder placements: 96-byte records, 12 a layer; G1 is record 26 (X1, Y1, layer 2, along X).
        Bytes("GGGHAI_1", New Rec().Pad(25 * 96).S("G1", 32).S("", 1).F32(0, 0, 0, 0).S("", 1).I16(1, 1).S("", 1).I16(2, 1).Pad(36 * 96))

        ' Steel column section list: Dan(0) and Dan(1), 128 bytes each.
        Text("SCCPOI", "1", "SC1", "6")
        Dim dan As Func(Of Rec, Rec) = Function(r) r.S("SC1", 7).S("1", 1).S("H", 2).S("", 2).F32(400, 200, 8, 13).S("1", 1).S("", 2).F32(0, 0, 0, 0).S("1", 1) _
            .S("H", 2).S("", 2).F32(400, 200, 8, 13).S("1", 1).S("", 2).F32(0, 0, 0, 0).S("1", 1)
        Dim sta As Rec = dan(New Rec()).Pad(128)
        Bytes("SCCSTA", dan(sta).Pad(256))

        ' 3D polygons: a 32-byte header, the count, then one record a member.
        Dim poly As Rec = New Rec().Pad(32).I32(3)
        Polygon(poly, 2102, "CCCHAI", 5, "CCCSTA", "C1")
        Polygon(poly, 2203, "GGGHAI", 26, "GGGSTA", "G1")
        Polygon(poly, 3002, "SCCHAI", 6, "SCCSTA", "SC1")
        Bytes("$Poly3D2", poly)

        ' 3D detail of the column: one part with no bars.
        Bytes("$Detail2_Col", New Rec().Pad(32).I32(1).S("C1", 32).I16(1, 1, 1, 0, 1, 1, 2).F64(0, 0, 0, 0, 0, 3500, 1, 0, 0, 0, 1, 0) _
            .S("", 300).I16(0).F64(600, 700, 600, 700, 600, 700).I16(40, 40, 40, 40, 0, 0, 0))

        ' Girder braces and boundary beams: 6-byte header entries (count, head record) a floor; the
        ' count 8224 (two blanks) marks floor 1 as empty.
        For Each key As String In {"HBRAHAI_1", "WWTHAI_1"}
            Bytes(key, New Rec().I16(0).I32(5).I16(8224).I32(1).I16(0).I32(0).Pad(512))
        Next

        ' Materials of the polygons: concrete strength, rebar grades, steel grades.
        Bytes("$MateFileConc", New Rec().I32(2).I32(1).S("", 2).F32(24).I32(2).S("", 2).F32(27))
        Bytes("$MateFileBar", New Rec().I32(2).I32(1).S("I", 1).S("F", 1).I32(2).S("I", 1).S("F", 1))
        Bytes("$MateFileSteel", New Rec().I32(1).I32(3).S("1111", 4))
    End Sub

    Private Shared Sub Polygon(ByVal poly As Rec, ByVal lineId As Short, ByVal haiFile As String, ByVal haiRec As Integer, ByVal staFile As String, ByVal name As String)
        poly.I16(lineId, 1).I32(0).S(haiFile, 10).I32(haiRec).I32(0).S(staFile, 10).I32(1).F64(0).I16(1).S(name, 20).F64(0, 0, 0, 0, 0, 0, 0) _
            .I16(0).F64(0).I16(0).I16(0).F64(0).I16(0).I32(0).I32(0).I32(0).I32(0).I32(0)
    End Sub

    ''' <summary>The sheets that ConvertExcelForm reads, with the old values of the members.</summary>
    Private Sub WriteBook(ByVal earlierProfile As Integer)
        Using wb As New XSSFWorkbook()
            Dim floors As ISheet = wb.CreateSheet("フロア")
            SetRow(floors, 2, 1, 1, "1FL")
            SetRow(floors, 3, 1, 2, "2FL")
            Dim profiles As ISheet = wb.CreateSheet("断面形状")
            SetRow(profiles, 2, 1, 1, "SSC鉄骨柱-角型鋼管(X)300*300*12.0*12.0")
            If earlierProfile <> 0 Then SetRow(profiles, 2, 10, earlierProfile, "SSC鉄骨柱-角型鋼管(X)200*200*9.0*9.0")
            Dim columns As ISheet = wb.CreateSheet("柱")
            Header(columns, {"ID", "フロアインデックス", "組み立て法(0=矩形/3=円形/2=断面形状)", "断面形状インデックス", "躯体寸法1", "躯体寸法2あるいは直径"},
                   {"Grid_Start_X", "Grid_Start_Y", "strength_concrete", "TOP_D_reinforcement_main", "TOP_count_main_X_1st", "BASE_count_main_X_1st", "BASE_count_main_Y_1st"})
            SetRow(columns, 4, 1, "C1", 1, 0, 0, 500, 500, "X1", Nothing, "Y1", Nothing, "Fc21", Nothing, "D22", Nothing, 2, Nothing, 2, Nothing, 2)
            SetRow(columns, 5, 1, "SC1", 1, 2, 1, 0, 0, "X2", Nothing, "Y1")
            Dim girders As ISheet = wb.CreateSheet("梁")
            Header(girders, {"ID", "フロアインデックス", "組み立て法(0=矩形/2=断面形状)", "幅", "梁高さ"},
                   {"Grid_Start_X", "Grid_End_X", "Grid_Start_Y", "Grid_End_Y", "strength_concrete", "START_count_main_top_1st",
                    "START_count_main_bottom_2nd", "CENTER_count_main_bottom_2nd", "END_count_main_bottom_2nd"})
            SetRow(girders, 4, 1, "G1", 2, 0, 300, 600, "X1", Nothing, "X2", Nothing, "Y1", Nothing, "Y1", Nothing, "Fc21", Nothing, 2, Nothing, 0, Nothing, 0, Nothing, 0)
            SetRow(wb.CreateSheet("メモ"), 0, 0, "not touched")
            Using stream As New FileStream(Book, FileMode.Create)
                wb.Write(stream)
            End Using
        End Using
    End Sub

    ''' <summary>Row 1 holds the headers from column B; each property takes two columns, with
    ''' SSCPropertySet and its name in row 3.</summary>
    Private Shared Sub Header(ByVal sheet As ISheet, ByVal names() As String, ByVal properties() As String)
        SetRow(sheet, 1, 1, names)
        For i As Integer = 0 To properties.Length - 1
            Dim col As Integer = names.Length + 1 + 2 * i
            SetRow(sheet, 1, col, "P" & i)
            SetRow(sheet, 3, col, "SSCPropertySet", properties(i))
        Next
    End Sub

    Private Shared Sub SetRow(ByVal sheet As ISheet, ByVal row As Integer, ByVal col As Integer, ParamArray values() As Object)
        Dim r As IRow = If(sheet.GetRow(row), sheet.CreateRow(row))
        For i As Integer = 0 To values.Length - 1
            If TypeOf values(i) Is String Then
                r.CreateCell(col + i).SetCellValue(CStr(values(i)))
            ElseIf values(i) IsNot Nothing Then
                r.CreateCell(col + i).SetCellValue(CDbl(values(i)))
            End If
        Next
    End Sub

    ''' <summary>A binary record: fixed-width ASCII text padded with spaces and little-endian numbers.</summary>
    Friend NotInheritable Class Rec
        Private ReadOnly _data As New List(Of Byte)

        Public Function S(ByVal value As String, ByVal width As Integer) As Rec
            Return Add({Encoding.ASCII.GetBytes(value.PadRight(width))})
        End Function

        Public Function I16(ParamArray values() As Short) As Rec
            Return Add(values.Select(Function(v) BitConverter.GetBytes(v)))
        End Function

        Public Function I32(ByVal value As Integer) As Rec
            Return Add({BitConverter.GetBytes(value)})
        End Function

        Public Function F32(ParamArray values() As Single) As Rec
            Return Add(values.Select(Function(v) BitConverter.GetBytes(v)))
        End Function

        Public Function F64(ParamArray values() As Double) As Rec
            Return Add(values.Select(Function(v) BitConverter.GetBytes(v)))
        End Function

        Private Function Add(ByVal fields As IEnumerable(Of Byte())) As Rec
            For Each field As Byte() In fields : _data.AddRange(field) : Next
            Return Me
        End Function

        ''' <summary>Fills with zeros up to the next multiple of size (a whole size when still empty).</summary>
        Public Function Pad(ByVal size As Integer) As Rec
            Do While _data.Count Mod size <> 0 OrElse _data.Count = 0
                _data.Add(0)
            Loop
            Return Me
        End Function

        Public Function ToArray() As Byte()
            Return _data.ToArray()
        End Function
    End Class
End Class
