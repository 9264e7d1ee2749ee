Imports System.Reflection
Imports UpdateMSExcel

''' <summary>The job is read through ReadDataForm's readers and its members built by MakeBuzaiForm,
''' as MainForm hands a job path on (Convert_SircadData); no workbook is given, so the run stops
''' before the sheets.</summary>
Public Class JobTests
    <Fact>
    Public Sub ReadersAndBuildersFileTheColumnAndGirder()
        Dim job As New TestJob()
        GetType(MainForm).GetMethod("InitData", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        MainForm.VBLnkpath = Path.Combine(Path.GetDirectoryName(GetType(MainForm).Assembly.Location), "bin", "AC21UEVBLnk.exe")
        Commons.ExcelPath = ""
        Using dialogs As New Dialogs(Sub(f, text) If f.GetType().Name = "MessageBoxForm" Then Dialogs.Click(f, "OK"))
            MainForm.Convert_SircadData(job.JobPath)
        End Using
        Assert.Equal(600.0F, ExcelData.SS3Datas_Column_RC("1FL")("C1").Dx)
        Assert.Equal(800.0F, ExcelData.SS3Datas_Girder_RC("2FL")("G1").CDD)
        Assert.Equal("SSC鉄骨柱-H形鋼(X)400*200* 8.0*13.0", ExcelData.SS3Datas_Column_S("1FL")("SC1").ProfileName)
        Assert.Equal("C1", ExcelData.SS3Datas_Column_Grid("1FL-X1-Y1"))
        Assert.Equal("G1", ExcelData.SS3Datas_Girder_Grid("2FL-X1-X2-Y1-Y1"))

        ' The mark-conversion log, by member kind from index 1; unknown kinds are left out.
        Assert.True(Commons.ConvFugoFlag)
        Assert.Equal({"1FL", "C1", "1C1"}, {Commons.ConvFugo.CCC(1).Z, Commons.ConvFugo.CCC(1).sirFugo, Commons.ConvFugo.CCC(1).orgFugo})
        Assert.Equal(2, Commons.ConvFugo.GGG.Length)
        Assert.Equal(1, Commons.ConvFugo.FFF.Length)

        ' The FCC section list does not wipe the RC column list read before it.
        Assert.Equal(1, SIRCADdata.RCpoi.Num)
        Assert.Equal("C1", SIRCADdata.RCpoi.Fugo(1))
        ' A blank floor entry (count 8224) is written back as 0 at its own place in the header.
        For Each key As String In {"HBRAHAI_1", "WWTHAI_1"}
            Dim header() As Byte = File.ReadAllBytes(Path.Combine(job.Job, key & ".job"))
            Assert.Equal({0S, 0S, 0S}, {BitConverter.ToInt16(header, 0), BitConverter.ToInt16(header, 6), BitConverter.ToInt16(header, 12)})
            Assert.Equal({5, 1}, {BitConverter.ToInt32(header, 2), BitConverter.ToInt32(header, 8)})
        Next

        ' A header file that cannot be read, or a detail file cut short after its count, stops the
        ' read with a message; the header file is closed again.
        Dim broken As New TestJob()
        Dim kei001 As String = Path.Combine(broken.Job, "KEI001.job")
        File.WriteAllLines(kei001, {"test job", "two"})
        Dim truncated As New TestJob()
        File.WriteAllBytes(Path.Combine(truncated.Job, "$Detail2_Col.job"), New TestJob.Rec().Pad(32).I32(1).ToArray())
        For Each brokenJob As TestJob In {broken, truncated}
            Dim seen As New List(Of String)
            Using dialogs As New Dialogs(Sub(f, text) If f.GetType().Name = "MessageBoxForm" Then seen.Add(text) : Dialogs.Click(f, "OK"))
                MainForm.Convert_SircadData(brokenJob.JobPath)
            End Using
            Assert.Equal({"データを読み込めませんでした！！！"}, seen)
        Next
        File.Open(kei001, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
    End Sub
End Class
