Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports UpdateMSExcel

''' <summary>MainForm's update as a user runs it: the paths are typed in, 更新 is clicked and every
''' question is answered.</summary>
Public Class JourneyTests
    ''' <summary>Runs MainForm on the paths; each message box gets the button that answer gives for
    ''' its message, and MainForm is closed when it is left open after one.</summary>
    Friend Shared Function Run(ByVal csv As String, ByVal book As String, ByVal answer As Func(Of String, String),
                               Optional ByVal other As Action(Of Form) = Nothing) As List(Of String)
        Dim main As New MainForm()
        Using dialogs As New Dialogs(
            Sub(f, text)
                If f Is main Then
                    f.Controls.Find("tbCSV", True)(0).Text = csv
                    f.Controls.Find("tbExcel", True)(0).Text = book
                    f.BeginInvoke(Sub() Dialogs.Click(f, "btOK"))
                ElseIf f.GetType().Name = "MessageBoxForm" Then
                    Dialogs.Click(f, answer(text))
                    If Not main.IsDisposed Then main.BeginInvoke(Sub() If main.Controls.Find("btOK", True)(0).Enabled Then main.Close())
                ElseIf other IsNot Nothing Then
                    other(f)
                End If
            End Sub)
            main.ShowDialog()
            Return dialogs.Seen
        End Using
    End Function

    ''' <summary>Yes to 更新, No to the log, OK to the rest.</summary>
    Friend Shared Function Answer(ByVal text As String) As String
        Return If(text.StartsWith("更新"), "Yes", If(text.Contains("ログを表示"), "No", "OK"))
    End Function

    Private Shared Function Cells(ByVal wb As IWorkbook, ByVal sheet As String, ByVal row As Integer, ParamArray cols() As Integer) As String()
        Return cols.Select(Function(c) wb.GetSheet(sheet).GetRow(row).GetCell(c).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub UpdateRewritesTheWorkbookInPlaceAndLogsIt()
        Dim job As New TestJob()
        Run(job.Csv, job.Book, AddressOf Answer)
        Using stream As New FileStream(job.Book, FileMode.Open, FileAccess.Read)
            Dim wb As New XSSFWorkbook(stream)
            ' Column C1: sizes, concrete, top bars, and the base counts from the bottom bars.
            Assert.Equal({"600.000", "700.000", "Fc24", "D25", "4", "3", "2"}, Cells(wb, "柱", 4, 5, 6, 11, 13, 15, 17, 19))
            ' Steel column SC1 gets the new profile, appended to 断面形状.
            Assert.Equal({"-1"}, Cells(wb, "柱", 5, 4))
            Assert.Equal({"-1", "SSC鉄骨柱-H形鋼(X)400*200* 8.0*13.0"}, Cells(wb, "断面形状", 2, 10, 11))
            ' Girder G1: sizes, concrete, top bars and the second bottom layer at each end and the centre.
            Assert.Equal({"400.000", "800.000", "Fc27", "3", "6", "7", "8"}, Cells(wb, "梁", 4, 4, 5, 14, 16, 18, 20, 22))
            Assert.Equal({"フロア", "断面形状", "柱", "梁", "メモ"}, Enumerable.Range(0, wb.NumberOfSheets).Select(Function(i) wb.GetSheetName(i)))
            Assert.Equal({"not touched"}, Cells(wb, "メモ", 0, 0))
        End Using
        Dim log = Convertlog.ConvLog.LogItem.Skip(1).Take(Convertlog.ConvLog.LogNum).ToList()
        Assert.StartsWith("***** エクセルファイルの更新(SS3) 変換開始", log.First())
        Assert.StartsWith("***** エクセルファイルの更新(SS3) 変換完了", log.Last())
        Assert.Contains(" 値の更新 :       【柱】の【躯体寸法1】の値を【500】から【600.000】に変更しました。 (5行目, フロア=1FL, X軸 = X1, Y軸 = Y1)", log)

        ' A new profile takes an index below every one an earlier run gave: -4 after -3.
        Dim earlier As New TestJob(-3)
        Run(earlier.Csv, earlier.Book, AddressOf Answer)
        Using stream As New FileStream(earlier.Book, FileMode.Open, FileAccess.Read)
            Dim wb As New XSSFWorkbook(stream)
            Assert.Equal({"-4"}, Cells(wb, "柱", 5, 4))
            Assert.Equal({"-3", "-4"}, {Cells(wb, "断面形状", 2, 10)(0), Cells(wb, "断面形状", 3, 10)(0)})
        End Using
    End Sub

    <Fact>
    Public Sub UpdateStopsWithAMessageOnEachPathMainFormChecks()
        Dim job As New TestJob()
        Assert.Contains("MessageBoxForm: 指定されたCSVファイルが見つかりませんでした。", Run(job.Csv & ".gone", job.Book, AddressOf Answer))
        Assert.Contains("MessageBoxForm: 指定されたエクセルファイルが見つかりませんでした。", Run(job.Csv, job.Book & ".gone", AddressOf Answer))
        Using held As New FileStream(job.Book, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.Contains("MessageBoxForm: エクセルファイルにアクセスできません。" & vbLf & "ファイルを開いている場合は閉じてから実行してください。",
                            Run(job.Csv, job.Book, AddressOf Answer))
        End Using
        ' A CSV with no job folder of its name beside it: the link program writes no job path.
        Dim other As String = Path.Combine(job.Folder, "other.csv")
        File.WriteAllText(other, "")
        Assert.Contains("MessageBoxForm: CSVの読み込みに失敗しました", Run(other, job.Book, AddressOf Answer))

        ' The paths of the last run are shown at the next start.
        Using main As New MainForm()
            main.Show()
            Assert.Equal({other, job.Book}, {main.Controls.Find("tbCSV", True)(0).Text, main.Controls.Find("tbExcel", True)(0).Text})
        End Using

        ' A workbook that cannot be read stops the run with a message, and the run is not logged as done.
        Dim broken As String = Path.Combine(job.Folder, "broken.xlsx")
        File.WriteAllText(broken, "not a workbook")
        Run(job.Csv, broken, AddressOf Answer)
        Assert.DoesNotContain(Convertlog.ConvLog.LogItem.Skip(1).Take(Convertlog.ConvLog.LogNum), Function(line) line.Contains("変換完了"))
    End Sub
End Class
