' Updates an Excel workbook in place from structural data already held in shared dictionaries,
' using this form as the progress display. On its first activation the form checks that the file
' can be opened for writing and loads it with C1XLBook. It then reads the フロア and 断面形状 sheets,
' rewrites cells row by row on the 柱 and 梁 sheets, appends newly numbered profiles to 断面形状, and
' saves to the same path. Each sheet update first scans a title row to map column titles to column
' numbers, and ChangeCellValue and ChangeCellValue_Id then write only through those maps and log
' every change. NewProfileIndex, ProfileName_Dictionary and NewProfileName_Dictionary carry
' profile numbering from the 断面形状 read, through the column and girder updates, to the final
' append, so that call order must hold.
Imports ClientDll.Common
Imports ClientDll.DataStructures
Imports C1.C1Excel

Namespace UpdateMSExcel
''' <summary>
''' Progress form that performs the entire workbook update on the UI thread. It starts the run on
''' its first activation, closes itself when done, and reports through DialogResult: OK, or Abort
''' when the workbook could not be opened for writing or the update failed. The screen stays current only through the
''' Refresh and DoEvents calls scattered through the steps.
''' </summary>
Public Class ConvertExcelForm

    ''' <summary>
    ''' Activated can fire many times over the form's life, so the Tag check limits the conversion
    ''' to the first activation after Load has set Tag to "Init".
    ''' </summary>
    Private Sub ConvertExcelForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Me.Tag.ToString() = "Init" Then
            '初回の呼び出しだけ実行する

            '一番手前に表示する
            Call Me.BringToFront()
            ' Refresh paints the form once before the long synchronous run starts, because nothing
            ' else repaints it until the first Refresh or DoEvents inside ReadExcelFile.
            Call Me.Refresh()
            ' Moving Tag off "Init" stops any later activation, such as one delivered by DoEvents
            ' during the run, from starting a second conversion. While Tag holds "Conv",
            ' FormClosing also cancels attempts to close the form.
            Me.Tag = "Conv"

            Me.Text = Commons.ProductName

            ' A Maximum of 0 leaves the bar empty until UpdateColumnSheet and UpdateGirderSheet
            ' set their own counts of filled rows.
            Me.Guage.Minimum = 0
            Me.Guage.Value = 0
            Me.Guage.Maximum = 0
            Me.GuageLbl.Text = ""
            Me.GuageLbl2.Text = ""

            ' OK is the default. Only a False from ReadExcelFile switches it to Abort, so a run
            ' that found no フロア sheet and edited nothing still reports OK.
            Dim result As DialogResult = DialogResult.OK

            'Excelファイルの変換を行う
            If Not (ReadExcelFile()) Then
                result = DialogResult.Abort
            End If

            Me.GuageLbl2.Text = ""
            Me.GuageLbl.Text = ""
            ' Tag must be "" before the result is set and this Close call, or FormClosing cancels
            ' this close as well and the form stays open.
            Me.Tag = ""
            Me.DialogResult = result
            Me.Close()

        End If

    End Sub


    ''' <summary>
    ''' Cancels every close request, including the user's, while Tag holds anything other than the
    ''' "" literal that Activated assigns just before its own Close. The form therefore cannot be
    ''' dismissed between Load and the end of the run.
    ''' </summary>
    Private Sub ConvertExcelForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me.Tag IsNot "" Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Load runs before the first Activated. It is where Tag gets the "Init" value that Activated
    ''' looks for, and where the progress controls get their starting state.
    ''' </summary>
    Private Sub ConvertExcelForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        '初回の呼び出しをアクティブになったときにさせるためのフラグ
        Me.Tag = "Init"

        Me.GuageLbl.Text = ""

        Me.Guage.Minimum = 0
        Me.Guage.Value = 0
        Me.Guage.Maximum = 0
        Me.Guage.Style = ProgressBarStyle.Blocks

        Me.GuageLbl2.Text = ""
        ' GuageLbl2 stays hidden until ReadExcelFile shows it for the per-sheet and per-element
        ' progress text.
        Me.GuageLbl2.Visible = False

        ' The form starts out reporting Abort; Activated replaces this with OK or Abort once the
        ' run ends.
        DialogResult = DialogResult.Abort

    End Sub

    ''' <summary>
    ''' Runs the whole update against one C1XLBook. It returns False only when the write probe fails
    ''' or an exception escapes the steps. The book is disposed in Finally on every path, including
    ''' the early Return inside the probe.
    ''' </summary>
    Private Function ReadExcelFile() As Boolean

        Dim result As Boolean = False

        Dim c1XLBook1 As C1.C1Excel.C1XLBook = New C1.C1Excel.C1XLBook()
        Try

            'ファイルが開けるか確認してからロードする。
            Try
                ' OpenWrite followed at once by Close works as a lock probe. If another program
                ' holds the file, it throws here, before any loading or editing, rather than at
                ' Save after all the work is done.
                Dim fs As IO.FileStream = IO.File.OpenWrite(ExcelPath)
                fs.Close()
                fs.Dispose()
            Catch ex As Exception
                MessageBox.Show("エクセルファイルにアクセスできません。" & vbLf & "ファイルを開いている場合は閉じてから実行してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' This path, like an exception later in the function, makes ReadExcelFile return
                ' False, and with it makes Activated report Abort.
                Return (False)
            End Try

            ' Label text is pushed out with Refresh and DoEvents because the run executes on the
            ' UI thread, and the form would not repaint otherwise.
            Me.GuageLbl.Visible = True
            Me.GuageLbl.Text = "エクセルファイル読み込み"

            Me.GuageLbl.Refresh()
            Application.DoEvents()

            ' Load reads the workbook from ExcelPath. The individual sheets are later taken from
            ' this same book object through GetXLSheet.
            c1XLBook1.Load(ExcelPath, False)

            Me.GuageLbl.Text = "エクセルファイル更新"
            Me.GuageLbl.Refresh()
            Application.DoEvents()

            Dim flag As Boolean

            ' Only this result gates the remaining steps. ReadFloorSheet returns False only when
            ' no sheet is named フロア; in that case nothing is edited or saved, yet the function
            ' still reaches result = True.
            flag = ReadFloorSheet(c1XLBook1)

            If flag Then

                ' The 断面形状 read must come before the column and girder updates. Those updates look
                ' up profile indices in ProfileName_Dictionary and draw new ones from
                ' NewProfileIndex, and this call fills both.
                flag = ReadProfileSheet(c1XLBook1)

                ' From here on GuageLbl2 carries the per-sheet text, and DecGuage rewrites it for
                ' each updated element.
                Me.GuageLbl2.Visible = True
                Me.GuageLbl2.Text = "柱データ更新中..."
                Me.GuageLbl2.Refresh()
                Application.DoEvents()
                ' Column updates run before girder updates, and both share ProfileName_Dictionary.
                ' A profile first met on the 柱 sheet therefore gets its new index there, and the 梁
                ' sheet reuses that index.
                flag = UpdateColumnSheet(c1XLBook1)

                Me.GuageLbl2.Visible = True
                Me.GuageLbl2.Text = "梁データ更新中..."
                Me.GuageLbl2.Refresh()
                Application.DoEvents()
                flag = UpdateGirderSheet(c1XLBook1)

                ' UpdateProfileSheet must come after both element updates, because it writes out
                ' everything they added to NewProfileName_Dictionary.
                flag = UpdateProfileSheet(c1XLBook1)

                ' This runs after every edit and immediately before Save. Every sheet except 柱,
                ' 梁 and 断面形状 has Load called on it here.
                LoadAnotherXLSheet(c1XLBook1)

                Me.GuageLbl2.Text = "エクセルファイル保存中..."
                Me.GuageLbl2.Refresh()
                Application.DoEvents()

                ' Save writes back to the same ExcelPath that was loaded, so the workbook on disk
                ' is replaced by the edited one.
                c1XLBook1.Save(ExcelPath)

            End If

        Catch ex As Exception
            ' Any exception from loading, updating or saving shows its message and makes the
            ' function return False. Finally still disposes the book.
            MessageBox.Show(ex.Message)
            Return (False)
        Finally
            c1XLBook1.Dispose()
        End Try

        result = True

        Return (result)

    End Function

#Region "sheetデータ更新"

    ''' <summary>フロアシートを読み込む</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadFloorSheet(ByRef c1XLBook1 As C1.C1Excel.C1XLBook) As Boolean

        ' Reads the フロア sheet as pairs: an integer floor number in column 1 and a name in column
        ' 2. Each pair goes to AddFloorName_Dictionary. Returns False only when the sheet is
        ' missing, and True otherwise, even after an exception.
        Dim result As Boolean = False

        Dim sheet As C1.C1Excel.XLSheet = Nothing

        Dim buf As String = ""
        Dim bufTemp As String = ""
        Dim KeyID As String = ""

        Dim row As Integer

        Try

            ' GetXLSheet matches the sheet name exactly and returns Nothing when no sheet has it.
            sheet = GetXLSheet(c1XLBook1, "フロア")
            If (sheet Is Nothing) Then
                Convertlog.ConvLog.AddItem(" 警告 : フロアシートが見つかりませんでした。")
                Return (result)
            End If

            Dim col As Integer = 1
            ' The sheet indexer is zero-based (log lines add one when they report rows), so row 2
            ' is the third spreadsheet row and column 1 the second column.
            row = 2
            Dim cnt1 As Integer = 0
            Dim cnt As Integer = 1

            ' The loop has no fixed end. cnt1 counts consecutive rows whose first cell is empty,
            ' and the scan stops at the third such row in a row. For example, data in rows 2 to 5
            ' with blanks from row 6 ends the loop after row 8.
            While (True)

                If sheet(row, col).Text Is Nothing Then
                    cnt1 = cnt1 + 1

                Else
                    buf = sheet(row, col).Text.ToString()
                    If buf = "" Then
                        cnt1 = cnt1 + 1

                    Else
                        ' A non-empty first cell resets the blank count even when it is not an
                        ' integer. Such a row, or one whose second cell is empty, adds nothing.
                        bufTemp = buf
                        cnt1 = 0
                        If sheet(row, col + 1).Text Is Nothing = False Then
                            buf = sheet(row, col + 1).Text.ToString()
                            Dim kai As Integer
                            If Integer.TryParse(bufTemp, kai) = True Then
                                Call AddFloorName_Dictionary(buf, kai)
                                cnt += 1
                            End If
                        End If
                    End If
                End If

                If cnt1 > 2 Then
                    cnt1 = 0
                    Exit While
                End If

                row += 1

            End While

        Catch ex As Exception
            ' An exception is only shown. The function still returns True, so ReadExcelFile
            ' carries on with whatever pairs were read before it.
            MessageBox.Show(ex.Message)

        End Try

        result = True

        Return (result)

    End Function


    ''' <summary>断面形状シートの読込み</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadProfileSheet(ByRef c1XLBook1 As C1.C1Excel.C1XLBook) As Boolean

        ' Fills ProfileName_Dictionary (name to index) from two ranges of the 断面形状 sheet: the main
        ' list in columns 1 and 2, and the 新規断面形状 list in columns 10 and 11, which
        ' UpdateProfileSheet appends to. The second range also pushes NewProfileIndex below every
        ' index found there.
        Dim result As Boolean = False

        Dim sheet As C1.C1Excel.XLSheet = Nothing

        Dim buf As String = ""
        Dim bufTemp As String = ""
        Dim KeyID As String = ""

        Dim row As Integer

        Try

            sheet = GetXLSheet(c1XLBook1, "断面形状")
            If (sheet Is Nothing) Then
                Convertlog.ConvLog.AddItem(" 警告 : 断面形状シートが見つかりませんでした。")
                Return (result)
            End If


            Dim col As Integer = 1
            row = 2
            ' Counter列開始位置修正しまくり
            '以降、データが無くなるまで追加
            Dim cnt1 As Integer = 0
            ' Same end rule as the floor read: three consecutive rows with an empty index cell end
            ' the scan.
            While (True)

                If sheet(row, col).Text Is Nothing Then
                    cnt1 = cnt1 + 1

                Else
                    buf = sheet(row, col).Text.ToString()
                    If buf = "" Then
                        cnt1 = cnt1 + 1

                    Else
                        bufTemp = buf
                        cnt1 = 0
                        If sheet(row, col + 1).Text Is Nothing = False Then
                            buf = sheet(row, col + 1).Text.ToString()
                            Dim kai As Integer
                            If Integer.TryParse(bufTemp, kai) = True Then
                                ' Dictionary.Add throws when the name is already present. A
                                ' repeated profile name therefore ends the read through the Catch
                                ' below, and the rows after it stay unread.
                                Call ProfileName_Dictionary.Add(buf, kai)
                            End If
                        End If
                    End If
                End If

                If cnt1 > 2 Then
                    cnt1 = 0
                    Exit While
                End If

                row += 1

            End While

            '新規追加されたProfileに対するINDEXの中で一番小さいものを出力
            col = 10
            ' cnt1 was set back to 0 when the first loop exited, so the blank count for this
            ' second range starts fresh from the third row.
            row = 2
            '以降、データが無くなるまで追加
            While (True)

                If sheet(row, col).Text Is Nothing Then
                    cnt1 = cnt1 + 1

                Else
                    buf = sheet(row, col).Text.ToString()
                    If buf = "" Then
                        cnt1 = cnt1 + 1

                    Else
                        bufTemp = buf
                        cnt1 = 0
                        If sheet(row, col + 1).Text Is Nothing = False Then
                            buf = sheet(row, col + 1).Text.ToString()
                            Dim kai As Integer
                            ' For example, reading index -3 while NewProfileIndex is -5 gives
                            ' Math.Min(-6, -4) = -6, so the next new profile gets -6.
                            If Integer.TryParse(bufTemp, kai) = True Then
                                ' A profile appended to this list by an earlier save is found here
                                ' by name, so the updates reuse its index instead of allocating
                                ' another one.
                                Call ProfileName_Dictionary.Add(buf, kai)

                                ' NewProfileIndex only moves down here. Each row lowers it by at
                                ' least one, or to one below that row's index when that is smaller. New
                                ' profiles found during the updates take indices from this value
                                ' downward.
                                NewProfileIndex = Math.Min(NewProfileIndex - 1, kai - 1)
                            End If
                        End If
                    End If
                End If

                If cnt1 > 2 Then
                    cnt1 = 0
                    Exit While
                End If

                row += 1

            End While

        Catch ex As Exception
            ' As in ReadFloorSheet, an exception is only reported, and True is still returned.
            MessageBox.Show(ex.Message)

        End Try

        result = True

        Return (result)

    End Function

#Region "柱"

    ''' <summary>柱シートの読込み</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateColumnSheet(ByRef c1XLBook1 As C1.C1Excel.C1XLBook) As Boolean

        ' Works in three passes over the 柱 sheet. First, a header scan along row 1 maps column
        ' titles into Column_Dictionary, RCS_Dictionary and SCS_Dictionary. Second, a count of
        ' filled rows sets the progress bar. Third, an update pass from row 4 resolves each row's
        ' floor and ID and passes the row to UpdateColumn_RC and UpdateColumn_S. Returns False
        ' only when the sheet, its ID column or its フロアインデックス column is missing.
        Dim result As Boolean = False

        Dim sheet As C1.C1Excel.XLSheet = Nothing

        Dim buf As String = ""
        Dim bufTemp As String = ""
        Dim KeyID As String = ""
        Dim KeyFloor As String = ""
        Dim gridX As String
        Dim gridY As String

        Dim row As Integer

        ' -1 marks a title not yet found. The checks after the header scan stop the update when
        ' either value is still -1.
        Dim idCol As Integer = -1
        Dim floorCol As Integer = -1

        Dim st As DateTime = Now

        Try

            sheet = GetXLSheet(c1XLBook1, "柱")
            If (sheet Is Nothing) Then
                Convertlog.ConvLog.AddItem(" 警告 : 柱シートが見つかりませんでした。")
                Return (result)
            End If

            ' The header scan walks right along row 1, the second spreadsheet row, starting at
            ' column 1 and moving one column per pass.
            Dim col As Integer = 1
            row = 1
            Dim cnt1 As Integer = 0

            While (True)

                ' A cell with no value counts as blank. A cell whose value is "" counts only when
                ' its background is white, so colored empty cells inside the header band do not
                ' end the scan.
                If sheet(row, col).Value Is Nothing Then
                    cnt1 = cnt1 + 1

                Else
                    buf = sheet(row, col).Value.ToString()
                    If buf = "" Then
                        If sheet(row, col).Style.BackColor = Color.White Then
                            cnt1 = cnt1 + 1
                        End If

                    Else
                        bufTemp = buf
                        ' Any non-empty title resets the blank count, whether or not it is one of
                        ' the recognised titles.
                        cnt1 = 0

                        ' AddDictionary stores only the first column that carries a title, so the
                        ' same title appearing later in the row is ignored.
                        If buf = "ID" Then
                            idCol = col
                            Call AddDictionary(buf, "ID", col, Column_Dictionary)

                        ElseIf buf = "フロアインデックス" Then
                            floorCol = col
                            Call AddDictionary(buf, "フロアインデックス", col, Column_Dictionary)

                        ElseIf buf = "組み立て法(0=矩形/3=円形/2=断面形状)" Then
                            Call AddDictionary(buf, "組み立て法(0=矩形/3=円形/2=断面形状)", col, Column_Dictionary)
                        ElseIf buf = "断面形状インデックス" Then
                            Call AddDictionary(buf, "断面形状インデックス", col, Column_Dictionary)

                        ElseIf buf = "躯体寸法1" Then
                            Call AddDictionary(buf, "躯体寸法1", col, Column_Dictionary)
                        ElseIf buf = "躯体寸法2あるいは直径" Then
                            Call AddDictionary(buf, "躯体寸法2あるいは直径", col, Column_Dictionary)

                        End If

                        ' Two rows below the title, a cell reading "SSCPropertySet" marks a
                        ' property column. The cell to its right holds the property name, and that
                        ' name is registered against this column, not the one to its right.
                        If sheet(row + 2, col).Value Is Nothing = False Then
                            buf = sheet(row + 2, col).Value.ToString()
                            If buf = "SSCPropertySet" Then

                                If sheet(row + 2, col + 1).Value Is Nothing = False Then
                                    buf = sheet(row + 2, col + 1).Value.ToString()
                                    If buf = "Grid_Start_X" Then
                                        Call AddDictionary(buf, "Grid_Start_X", col, Column_Dictionary)

                                    ElseIf buf = "Grid_Start_Y" Then
                                        Call AddDictionary(buf, "Grid_Start_Y", col, Column_Dictionary)

                                    End If
                                    ' Every property name is offered to both helpers. Each
                                    ' AddDictionary call adds only on an exact match with its
                                    ' fixed name, so the name is registered only where one of that
                                    ' helper's names equals it.
                                    GetIFCPropertyColumn_RC(buf, col)
                                    GetIFCPropertyColumn_S(buf, col)

                                End If

                            End If

                        End If

                    End If
                End If

                ' The scan ends after five consecutive blank title cells (cnt1 > 4).
                If cnt1 > 4 Then
                    cnt1 = 0
                    Exit While
                End If

                col += 1

            End While

            '実行予定取得
            If idCol < 0 Then
                Convertlog.ConvLog.AddItem(" 警告 : ID列が見つかりませんでした。")
                Return (result)
            End If

            If floorCol < 0 Then
                Convertlog.ConvLog.AddItem(" 警告 : フロアインデックス列が見つかりませんでした。")
                Return (result)
            End If

            ' col is reused here as a counter of rows whose ID and フロアインデックス cells both hold a
            ' value, and it becomes the progress bar maximum.
            col = 0
            row = 1
            Dim f As Integer = 0

            ' A filled row does not reset f, so this count ends at the third row, counted over the
            ' whole sheet, whose ID or floor cell is empty. It starts at row 1, the title row, so
            ' filled cells in rows 1 to 3 are counted even though the update pass starts at row 4.
            While (True)

                If sheet(row, idCol).Value Is Nothing Or sheet(row, floorCol).Value Is Nothing Then
                    f = f + 1

                Else
                    col = col + 1
                End If

                If f > 2 Then
                    f = 0
                    Exit While
                End If

                row += 1

            End While

            'guage element
            Me.Guage.Minimum = 0
            Me.Guage.Value = 0
            ' When the count exceeds the number of elements actually updated, the bar simply stops
            ' short. DecGuage skips values above Maximum.
            Me.Guage.Maximum = col
            Me.Guage.Style = ProgressBarStyle.Blocks

            Dim elementCount As Integer = 0
            Me.GuageLbl2.Visible = True
            Me.GuageLbl2.Text = "柱データ更新中..."
            Me.GuageLbl2.Refresh()

            ' st restarts here, so the first DoEvents that DecGuage allows comes three seconds
            ' after the update pass begins.
            st = Now


            'フロアループ
            '実データはフロア毎にまとまらないらしい
            col = 1
            ' Data rows start at row 4, the fifth spreadsheet row. Row 1 holds the titles and row
            ' 3 the SSCPropertySet markers.
            row = 4
            Dim f2 As Integer = 0

            ' Same end rule as the count: the third row overall whose ID or floor cell is empty
            ' stops the pass, wherever it occurs.
            While (True)

                If sheet(row, idCol).Value Is Nothing Or sheet(row, floorCol).Value Is Nothing Then
                    f2 = f2 + 1

                Else
                    '#Key設定
                    KeyID = sheet(row, idCol).Value.ToString() 'SS3_ID ID
                    KeyFloor = sheet(row, floorCol).Value.ToString()
                    '#フロア名取得
                    Dim floorNumber As Integer

                    ' GetFloorNumber takes KeyFloor ByRef and replaces the numeric text with the
                    ' floor name when the number is known, so the data dictionaries below are
                    ' looked up by name. When the number is unknown or not an integer, a warning
                    ' with the one-based row is logged, and the row is still processed with the
                    ' text it has.
                    bufTemp = KeyFloor
                    Dim kai As Integer

                    If Integer.TryParse(bufTemp, kai) = True Then
                        If GetFloorNumber(kai, KeyFloor, floorNumber) = False Then
                            Convertlog.ConvLog.AddItem(String.Format(" 警告 : フロアが不明です。{0}行目", row + 1))
                        End If
                    Else
                        Convertlog.ConvLog.AddItem(String.Format(" 警告 : フロアが不明です。{0}行目", row + 1))
                    End If

                    ' A missing Grid_Start_X column or an empty cell gives "". That empty part
                    ' still takes its place in the grid key below.
                    If Column_Dictionary.ContainsKey("Grid_Start_X") Then
                        If sheet(row, Column_Dictionary("Grid_Start_X")).Value Is Nothing = False Then
                            gridX = sheet(row, Column_Dictionary("Grid_Start_X")).Value.ToString()
                        Else
                            gridX = ""
                        End If
                    Else
                        gridX = ""
                    End If
                    If Column_Dictionary.ContainsKey("Grid_Start_Y") Then
                        If sheet(row, Column_Dictionary("Grid_Start_Y")).Value Is Nothing = False Then
                            gridY = sheet(row, Column_Dictionary("Grid_Start_Y")).Value.ToString()
                        Else
                            gridY = ""
                        End If
                    Else
                        gridY = ""
                    End If
                    ' The grid key joins floor name and grid values with hyphens; for example
                    ' floor "3F", X "X2" and Y "Y1" give "3F-X2-Y1". When the key is known, its
                    ' value replaces the sheet's ID as the key into the RC and S data.
                    If (SS3Datas_Column_Grid.ContainsKey(String.Format("{0}-{1}-{2}", KeyFloor, gridX, gridY))) Then
                        KeyID = SS3Datas_Column_Grid(String.Format("{0}-{1}-{2}", KeyFloor, gridX, gridY))
                    End If


                    ' Both updaters run on every row, and each checks its own data dictionary and
                    ' the 組み立て法 cell. elementCount and st are passed ByRef, so the shared progress
                    ' count keeps moving across both calls and all rows.
                    Call UpdateColumn_RC(sheet, elementCount, st, KeyFloor, KeyID, row, idCol, floorNumber,
                                         gridX, gridY)
                    Call UpdateColumn_S(sheet, elementCount, st, KeyFloor, KeyID, row, idCol, floorNumber,
                                         gridX, gridY)

                End If

                If f2 > 2 Then
                    f2 = 0
                    Exit While
                End If

                row += 1

            End While

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        result = True

        Return (result)

    End Function

    ''' <summary>RC柱データの更新</summary>
    ''' <param name="sheet"></param>
    ''' <param name="elementCount"></param>
    ''' <param name="st"></param>
    ''' <param name="Floor"></param>
    ''' <param name="id"></param>
    ''' <param name="row"></param>
    ''' <param name="idIndex"></param>
    ''' <param name="floorNumber"></param>
    ''' <remarks></remarks>
    Private Sub UpdateColumn_RC(ByRef sheet As C1.C1Excel.XLSheet, ByRef elementCount As Integer, ByRef st As DateTime,
                                ByVal Floor As String, ByVal id As String, ByVal row As Integer, ByVal idIndex As Integer, ByVal floorNumber As Integer,
                                ByVal grid_start_X As String, ByVal grid_start_Y As String)

        'RC柱
        If (SS3Datas_Column_RC.ContainsKey(Floor)) AndAlso
            SS3Datas_Column_RC(Floor).ContainsKey(id) Then
            '組み立て法が0(矩形)または3(円形)の場合
            If CheckKumitatehou(sheet, row, "組み立て法(0=矩形/3=円形/2=断面形状)", "0", Column_Dictionary) Or
                CheckKumitatehou(sheet, row, "組み立て法(0=矩形/3=円形/2=断面形状)", "3", Column_Dictionary) Then

                ' Reached only when the RC data holds this floor and ID and CheckKumitatehou
                ' accepts "0" or "3". An empty 組み立て法 cell passes that check too, so the same row
                ' can also go through UpdateColumn_S. The count rises for every such row, whether
                ' or not any cell changes.
                elementCount = elementCount + 1
                'guage
                DecGuage(String.Format("柱データ更新中 {0}/{1}...", elementCount, Guage.Maximum), elementCount, st)


                '#IDの更新
                ChangeCellValue_Id(sheet, SS3Datas_Column_Grid, row, idIndex, Floor, grid_start_X, grid_start_Y, False)

                '躯体寸法の設定(X,Y）
                If SS3Datas_Column_RC(Floor)(id).KEIJYO = "0" Then
                    ' When KEIJYO is "0", the row is switched to 組み立て法 "3" and both size cells
                    ' receive Dy. Otherwise it becomes "0", with Dx in 躯体寸法1 and Dy in the second
                    ' cell. ToString("F3") gives three decimals, for example 650 becomes
                    ' "650.000"; ChangeCellValue compares that numerically, so an existing 650 is
                    ' not rewritten.
                    Call ChangeCellValue(sheet, row, "組み立て法(0=矩形/3=円形/2=断面形状)", "3", Column_Dictionary, Floor, grid_start_X, grid_start_Y, False)

                    Call ChangeCellValue(sheet, row, "躯体寸法1", SS3Datas_Column_RC(Floor)(id).Dy.ToString("F3"), Column_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                    Call ChangeCellValue(sheet, row, "躯体寸法2あるいは直径", SS3Datas_Column_RC(Floor)(id).Dy.ToString("F3"), Column_Dictionary, Floor, grid_start_X, grid_start_Y, False)

                Else
                    Call ChangeCellValue(sheet, row, "組み立て法(0=矩形/3=円形/2=断面形状)", "0", Column_Dictionary, Floor, grid_start_X, grid_start_Y, False)

                    Call ChangeCellValue(sheet, row, "躯体寸法1", SS3Datas_Column_RC(Floor)(id).Dx.ToString("F3"), Column_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                    Call ChangeCellValue(sheet, row, "躯体寸法2あるいは直径", SS3Datas_Column_RC(Floor)(id).Dy.ToString("F3"), Column_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                End If

                'コンクリート
                Call ChangeCellValue(sheet, row, "strength_concrete", SS3Datas_Column_RC(Floor)(id).FC, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)


                'Reinf
                ''Main
                Call ChangeCellValue(sheet, row, "TOP_D_reinforcement_main", SS3Datas_Column_RC(Floor)(id).TFUTO, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)        'TOP鉄筋径-主筋
                Call ChangeCellValue(sheet, row, "TOP_D_reinforcement_2nd_main", SS3Datas_Column_RC(Floor)(id).THOSO, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'TOP鉄筋径-2段主筋
                ' The main bars and the second-layer main bars both receive the same Syukin
                ' strength, as do the top and base sections below.
                Call ChangeCellValue(sheet, row, "TOP_strength_reinforcement_main", SS3Datas_Column_RC(Floor)(id).Syukin, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'TOP鉄筋強度-主筋
                Call ChangeCellValue(sheet, row, "TOP_strength_reinforcement_2nd_main", SS3Datas_Column_RC(Floor)(id).Syukin, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'TOP鉄筋強度-2段主筋

                ' TOP is read from index 1. Elements 1 to 4 fill the X-direction count cells and
                ' elements 5 to 8 the Y-direction ones, each group in the order main 1st, 2nd main
                ' 1st, main 2nd, 2nd main 2nd.
                Call ChangeCellValue(sheet, row, "TOP_count_main_X_1st", SS3Datas_Column_RC(Floor)(id).TOP(1).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)            'TOP本数-主筋-1列(X方向)
                Call ChangeCellValue(sheet, row, "TOP_count_2nd_main_X_1st", SS3Datas_Column_RC(Floor)(id).TOP(2).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)           'TOP本数-2段主筋-1列
                Call ChangeCellValue(sheet, row, "TOP_count_main_X_2nd", SS3Datas_Column_RC(Floor)(id).TOP(3).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)            'TOP本数-主筋-2列
                Call ChangeCellValue(sheet, row, "TOP_count_2nd_main_X_2nd", SS3Datas_Column_RC(Floor)(id).TOP(4).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)           'TOP本数-2段主筋-2列

                Call ChangeCellValue(sheet, row, "TOP_count_main_Y_1st", SS3Datas_Column_RC(Floor)(id).TOP(5).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)            'TOP本数-主筋 1列(Y方向)
                Call ChangeCellValue(sheet, row, "TOP_count_2nd_main_Y_1st", SS3Datas_Column_RC(Floor)(id).TOP(6).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)           'TOP本数-2段主筋-1列
                Call ChangeCellValue(sheet, row, "TOP_count_main_Y_2nd", SS3Datas_Column_RC(Floor)(id).TOP(7).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)            'TOP本数-主筋-2列
                Call ChangeCellValue(sheet, row, "TOP_count_2nd_main_Y_2nd", SS3Datas_Column_RC(Floor)(id).TOP(8).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)           'TOP本数-2段主筋-2列

                ''Band
                Call ChangeCellValue(sheet, row, "TOP_D_reinforcement_band", SS3Datas_Column_RC(Floor)(id).THKEI, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)            'TOP鉄筋径-帯筋
                Call ChangeCellValue(sheet, row, "TOP_strength_reinforcement_band", SS3Datas_Column_RC(Floor)(id).ObiAba, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'TOP鉄筋強度-帯筋
                ' The pitch is formatted to three decimals like the sizes, so ChangeCellValue's
                ' numeric comparison applies. Counts are written with plain ToString.
                Call ChangeCellValue(sheet, row, "TOP_pitch_band", SS3Datas_Column_RC(Floor)(id).THPIT.ToString("F3"), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)               'TOPピッチ-帯筋
                Dim work_countband_x As Integer
                Dim work_countband_y As Integer

                ' ConvRebarType2Integer fills the X and Y band counts from THTYP through its two
                ' ByRef arguments. The same two variables are reused for the base section further
                ' down.
                Call MakeBuzaiForm.ConvRebarType2Integer(SS3Datas_Column_RC(Floor)(id).THTYP, work_countband_x, work_countband_y)
                Call ChangeCellValue(sheet, row, "TOP_count_band_dir_X", work_countband_x.ToString, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)                                 'TOP本数-帯筋 (X方向)
                Call ChangeCellValue(sheet, row, "TOP_count_band_dir_Y", work_countband_y.ToString, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)                                 'TOP本数-帯筋 (Y方向)

                ''Axial
                Call ChangeCellValue(sheet, row, "TOP_D_reinforcement_axial", SS3Datas_Column_RC(Floor)(id).TSFUTO, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'TOP鉄筋径-軸筋
                Call ChangeCellValue(sheet, row, "TOP_D_reinforcement_2nd_axial", SS3Datas_Column_RC(Floor)(id).TSHOSO, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'TOP鉄筋径-2段軸筋
                ' TSIN(1) to TSIN(4) go, in order, to axial X, 2nd axial X, axial Y and 2nd axial
                ' Y.
                Call ChangeCellValue(sheet, row, "TOP_count_axial_X", SS3Datas_Column_RC(Floor)(id).TSIN(1).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'TOP本数-中子筋-1段(X方向)
                Call ChangeCellValue(sheet, row, "TOP_count_2nd_axial_X", SS3Datas_Column_RC(Floor)(id).TSIN(2).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'TOP本数-2段中子筋-1段
                Call ChangeCellValue(sheet, row, "TOP_count_axial_Y", SS3Datas_Column_RC(Floor)(id).TSIN(3).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'TOP本数-中子筋-2段 (Y方向)
                Call ChangeCellValue(sheet, row, "TOP_count_2nd_axial_Y", SS3Datas_Column_RC(Floor)(id).TSIN(4).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'TOP本数-2段中子筋-2段
                Call ChangeCellValue(sheet, row, "TOP_depth_cover_axial_X", SS3Datas_Column_RC(Floor)(id).TDsx.ToString("F3"), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'TOPかぶり-軸筋（X方向)
                Call ChangeCellValue(sheet, row, "TOP_depth_cover_axial_Y", SS3Datas_Column_RC(Floor)(id).TDsy.ToString("F3"), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'TOPかぶり-軸筋（Y方向)


                'Reinf-Base
                'Main
                Call ChangeCellValue(sheet, row, "BASE_D_reinforcement_main", SS3Datas_Column_RC(Floor)(id).BFUTO, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)        'BASE_鉄筋径-主筋
                Call ChangeCellValue(sheet, row, "BASE_D_reinforcement_2nd_main", SS3Datas_Column_RC(Floor)(id).BHOSO, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'BASE_鉄筋径-2段主筋
                Call ChangeCellValue(sheet, row, "BASE_strength_reinforcement_main", SS3Datas_Column_RC(Floor)(id).Syukin, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'BASE_鉄筋強度-主筋
                Call ChangeCellValue(sheet, row, "BASE_strength_reinforcement_2nd_main", SS3Datas_Column_RC(Floor)(id).Syukin, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'BASE_鉄筋強度-2段主筋

                ' The base section mirrors the top. BTM(1..8) follow the same order as TOP, and
                ' BSIN follows TSIN.
                Call ChangeCellValue(sheet, row, "BASE_count_main_X_1st", SS3Datas_Column_RC(Floor)(id).BTM(1).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)           'BASE_本数-主筋-1列(X方向)
                Call ChangeCellValue(sheet, row, "BASE_count_2nd_main_X_1st", SS3Datas_Column_RC(Floor)(id).BTM(2).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)  'BASE_本数-2段主筋-1列
                Call ChangeCellValue(sheet, row, "BASE_count_main_X_2nd", SS3Datas_Column_RC(Floor)(id).BTM(3).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)           'BASE_本数-主筋-2列
                Call ChangeCellValue(sheet, row, "BASE_count_2nd_main_X_2nd", SS3Datas_Column_RC(Floor)(id).BTM(4).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)  'BASE_本数-2段主筋-2列

                Call ChangeCellValue(sheet, row, "BASE_count_main_Y_1st", SS3Datas_Column_RC(Floor)(id).BTM(5).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)           'BASE_本数-主筋-1列(Y方向)
                Call ChangeCellValue(sheet, row, "BASE_count_2nd_main_Y_1st", SS3Datas_Column_RC(Floor)(id).BTM(6).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)  'BASE_本数-2段主筋-1列
                Call ChangeCellValue(sheet, row, "BASE_count_main_Y_2nd", SS3Datas_Column_RC(Floor)(id).BTM(7).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)           'BASE_本数-主筋-2列
                Call ChangeCellValue(sheet, row, "BASE_count_2nd_main_Y_2nd", SS3Datas_Column_RC(Floor)(id).BTM(8).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)  'BASE_本数-2段主筋-2列

                'Band
                Call ChangeCellValue(sheet, row, "BASE_D_reinforcement_band", SS3Datas_Column_RC(Floor)(id).BHKEI, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)            'BASE_鉄筋径-帯筋
                Call ChangeCellValue(sheet, row, "BASE_strength_reinforcement_band", SS3Datas_Column_RC(Floor)(id).ObiAba, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'BASE_鉄筋強度-帯筋
                Call ChangeCellValue(sheet, row, "BASE_pitch_band", SS3Datas_Column_RC(Floor)(id).BHPIT.ToString("F3"), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)               'BASE_ピッチ-帯筋

                ' This second conversion overwrites work_countband_x and work_countband_y with the
                ' BHTYP values before the base band cells are written.
                Call MakeBuzaiForm.ConvRebarType2Integer(SS3Datas_Column_RC(Floor)(id).BHTYP, work_countband_x, work_countband_y)
                Call ChangeCellValue(sheet, row, "BASE_count_band_dir_X", work_countband_x.ToString, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)                                 'BASE_本数-帯筋 (X方向)
                Call ChangeCellValue(sheet, row, "BASE_count_band_dir_Y", work_countband_y.ToString, RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)                                 'BASE_本数-帯筋 (Y方向)

                'Axial
                Call ChangeCellValue(sheet, row, "BASE_D_reinforcement_axial", SS3Datas_Column_RC(Floor)(id).BSFUTO.ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)     'BASE_鉄筋径-軸筋
                Call ChangeCellValue(sheet, row, "BASE_D_reinforcement_2nd_axial", SS3Datas_Column_RC(Floor)(id).BSHOSO.ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)   'BASE_鉄筋径-2段軸筋
                Call ChangeCellValue(sheet, row, "BASE_count_axial_X", SS3Datas_Column_RC(Floor)(id).BSIN(1).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)        'BASE_本数-軸筋(X方向) (1段目)
                Call ChangeCellValue(sheet, row, "BASE_count_2nd_axial_X", SS3Datas_Column_RC(Floor)(id).BSIN(2).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'BASE_本数-2段軸筋(X方向) (1段目)
                Call ChangeCellValue(sheet, row, "BASE_count_axial_Y", SS3Datas_Column_RC(Floor)(id).BSIN(3).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)        'BASE_本数-軸筋(Y方向) (2段目)
                Call ChangeCellValue(sheet, row, "BASE_count_2nd_axial_Y", SS3Datas_Column_RC(Floor)(id).BSIN(4).ToString(), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)    'BASE_本数-2段軸筋(Y方向) (2段目)

                Call ChangeCellValue(sheet, row, "BASE_depth_cover_axial_X", SS3Datas_Column_RC(Floor)(id).BDsx.ToString("F3"), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'BASEかぶり-軸筋（X方向)
                Call ChangeCellValue(sheet, row, "BASE_depth_cover_axial_Y", SS3Datas_Column_RC(Floor)(id).BDsy.ToString("F3"), RCS_Dictionary, Floor, grid_start_X, grid_start_Y, False) 'BASEかぶり-軸筋（Y方向)

            End If

        End If


    End Sub

    ''' <summary>S柱データの更新</summary>
    ''' <param name="sheet"></param>
    ''' <param name="elementCount"></param>
    ''' <param name="st"></param>
    ''' <param name="Floor"></param>
    ''' <param name="id"></param>
    ''' <param name="row"></param>
    ''' <param name="idIndex"></param>
    ''' <param name="floorNumber"></param>
    ''' <remarks></remarks>
    Private Sub UpdateColumn_S(ByRef sheet As C1.C1Excel.XLSheet, ByRef elementCount As Integer, ByRef st As DateTime,
                               ByVal Floor As String, ByVal id As String, ByVal row As Integer, ByVal idIndex As Integer, ByVal floorNumber As Integer,
                               ByVal grid_start_X As String, ByVal grid_start_Y As String)


        'Ｓ柱
        If (SS3Datas_Column_S.ContainsKey(Floor)) AndAlso
            SS3Datas_Column_S(Floor).ContainsKey(id) Then
            '組み立て法

            If (CheckKumitatehou(sheet, row, "組み立て法(0=矩形/3=円形/2=断面形状)", "2", Column_Dictionary)) Then

                '断面材料(上)
                Dim MatTy = GetSMat((SS3Datas_Column_S(Floor)(id).Dan(1).TYMM))
                ' GetSMat turns each one-character material code into a grade name, or "" for a
                ' code it does not list. Only section 1 of Dan supplies the top and base values.
                Dim MatTx = GetSMat((SS3Datas_Column_S(Floor)(id).Dan(1).TXMM))

                '断面材料(下)
                Dim MatBy = GetSMat((SS3Datas_Column_S(Floor)(id).Dan(1).BYMM))
                Dim MatBx = GetSMat((SS3Datas_Column_S(Floor)(id).Dan(1).BXMM))

                'guage element
                elementCount = elementCount + 1
                ' Counted only when the S data holds this floor and ID and the 組み立て法 cell is "2"
                ' or empty.
                DecGuage(String.Format("柱データ更新中 {0}/{1}...", elementCount, Guage.Maximum), elementCount, st)

                'ID
                Call ChangeCellValue_Id(sheet, SS3Datas_Column_Grid, row, idIndex, Floor, grid_start_X, grid_start_Y, False)

                ',断面形状インデックス
                Dim ProfileIndex As Integer
                ' An existing name keeps its index. A new name takes NewProfileIndex, goes into
                ' NewProfileName_Dictionary for the later append and into ProfileName_Dictionary
                ' so later rows reuse it, and then NewProfileIndex drops by one. For example, with
                ' NewProfileIndex at -4, the first new name gets -4 and the next one -5.
                If ProfileName_Dictionary.ContainsKey(SS3Datas_Column_S(Floor)(id).ProfileName) Then
                    ProfileIndex = ProfileName_Dictionary.Item(SS3Datas_Column_S(Floor)(id).ProfileName)
                Else
                    ProfileIndex = NewProfileIndex
                    NewProfileName_Dictionary.Add(SS3Datas_Column_S(Floor)(id).ProfileName, ProfileIndex)
                    ' Without this second Add, a later row with the same profile would reach
                    ' NewProfileName_Dictionary.Add again, and that call throws on the duplicate
                    ' name.
                    ProfileName_Dictionary.Add(SS3Datas_Column_S(Floor)(id).ProfileName, ProfileIndex)
                    NewProfileIndex -= 1
                End If

                ' 断面形状インデックス is a plain title in row 1, so it is found in Column_Dictionary, while
                ' the section fields below come from SCS_Dictionary.
                Call ChangeCellValue(sheet, row, "断面形状インデックス", ProfileIndex.ToString(), Column_Dictionary, Floor, grid_start_X, grid_start_Y, False)

                'Profile上部情報
                Call ChangeCellValue(sheet, row, "Top_Typey", SS3Datas_Column_S(Floor)(id).Dan(1).TYKEI, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_Typex", SS3Datas_Column_S(Floor)(id).Dan(1).TXKEI, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_Materialy", MatTy, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_Materialx", MatTx, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_By", (SS3Datas_Column_S(Floor)(id).Dan(1).TYBB.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_Hy", (SS3Datas_Column_S(Floor)(id).Dan(1).TYHH.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_twy", (SS3Datas_Column_S(Floor)(id).Dan(1).TYTW.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_tfy", (SS3Datas_Column_S(Floor)(id).Dan(1).TYTF.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                ' Top_ry and BASE_ry both take YRR, and Top_rx and BASE_rx both take XRR, so the
                ' top and base r values written here are always the same.
                Call ChangeCellValue(sheet, row, "Top_ry", (SS3Datas_Column_S(Floor)(id).Dan(1).YRR.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_Bx", (SS3Datas_Column_S(Floor)(id).Dan(1).TXBB.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_Hx", (SS3Datas_Column_S(Floor)(id).Dan(1).TXHH.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_twx", (SS3Datas_Column_S(Floor)(id).Dan(1).TXTW.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_tfx", (SS3Datas_Column_S(Floor)(id).Dan(1).TXTF.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "Top_rx", (SS3Datas_Column_S(Floor)(id).Dan(1).XRR.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)

                'Profile下部情報
                Call ChangeCellValue(sheet, row, "BASE_Typey", SS3Datas_Column_S(Floor)(id).Dan(1).BYKEI, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_Typex", SS3Datas_Column_S(Floor)(id).Dan(1).BXKEI, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_Materialy", MatBy, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_Materialx", MatBx, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_By", (SS3Datas_Column_S(Floor)(id).Dan(1).BYBB.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_Hy", (SS3Datas_Column_S(Floor)(id).Dan(1).BYHH.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_twy", (SS3Datas_Column_S(Floor)(id).Dan(1).BYTW.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_tfy", (SS3Datas_Column_S(Floor)(id).Dan(1).BYTF.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_ry", (SS3Datas_Column_S(Floor)(id).Dan(1).YRR.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_Bx", (SS3Datas_Column_S(Floor)(id).Dan(1).BXBB.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_Hx", (SS3Datas_Column_S(Floor)(id).Dan(1).BXHH.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_twx", (SS3Datas_Column_S(Floor)(id).Dan(1).BXTW.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_tfx", (SS3Datas_Column_S(Floor)(id).Dan(1).BXTF.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)
                Call ChangeCellValue(sheet, row, "BASE_rx", (SS3Datas_Column_S(Floor)(id).Dan(1).XRR.ToString("F3")), SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)


                'コンクリート
                Call ChangeCellValue(sheet, row, "FC", SS3Datas_Column_S(Floor)(id).FC, SCS_Dictionary, Floor, grid_start_X, grid_start_Y, False)

            End If

        End If

    End Sub

    ''' <summary>RC柱の項目をDictionaryに追加</summary>
    ''' <param name="Str"></param>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Private Sub GetIFCPropertyColumn_RC(ByVal Str As String, ByVal col As Integer)

        'RC柱

        ''Concrete
        AddDictionary(Str, "strength_concrete", col, RCS_Dictionary)            'コンクリート強度

        ''Reinf-Top
        'Main
        AddDictionary(Str, "TOP_D_reinforcement_main", col, RCS_Dictionary)         'TOP鉄筋径-主筋
        ' For any one header column, only a call whose fixed name equals Str can add an entry, and
        ' only if that name has no column yet. The first marked column for each property wins.
        AddDictionary(Str, "TOP_D_reinforcement_2nd_main", col, RCS_Dictionary)     'TOP鉄筋径-2段主筋
        AddDictionary(Str, "TOP_strength_reinforcement_main", col, RCS_Dictionary)  'TOP鉄筋強度-主筋
        AddDictionary(Str, "TOP_strength_reinforcement_2nd_main", col, RCS_Dictionary)  'TOP鉄筋強度-2段主筋

        AddDictionary(Str, "TOP_count_main_X_1st", col, RCS_Dictionary)         'TOP本数-主筋-1列(X方向)
        AddDictionary(Str, "TOP_count_2nd_main_X_1st", col, RCS_Dictionary)     'TOP本数-2段主筋-1列
        AddDictionary(Str, "TOP_count_main_X_2nd", col, RCS_Dictionary)         'TOP本数-主筋-2列
        AddDictionary(Str, "TOP_count_2nd_main_X_2nd", col, RCS_Dictionary)     'TOP本数-2段主筋-2列

        AddDictionary(Str, "TOP_count_main_Y_1st", col, RCS_Dictionary)         'TOP本数-主筋-1列(Y方向)
        AddDictionary(Str, "TOP_count_2nd_main_Y_1st", col, RCS_Dictionary)     'TOP本数-2段主筋-1列
        AddDictionary(Str, "TOP_count_main_Y_2nd", col, RCS_Dictionary)         'TOP本数-主筋-2列
        AddDictionary(Str, "TOP_count_2nd_main_Y_2nd", col, RCS_Dictionary)     'TOP本数-2段主筋-2列

        'Band
        AddDictionary(Str, "TOP_D_reinforcement_band", col, RCS_Dictionary)         'TOP鉄筋径-帯筋
        AddDictionary(Str, "TOP_strength_reinforcement_band", col, RCS_Dictionary)  'TOP鉄筋強度-帯筋
        AddDictionary(Str, "TOP_pitch_band", col, RCS_Dictionary)                   'TOPピッチ- 帯筋
        AddDictionary(Str, "TOP_count_band_dir_X", col, RCS_Dictionary)             'TOP本数-帯筋 (X方向)
        AddDictionary(Str, "TOP_count_band_dir_Y", col, RCS_Dictionary)             'TOP本数-帯筋 (Y方向)

        'Axial
        AddDictionary(Str, "TOP_D_reinforcement_axial", col, RCS_Dictionary)         'TOP鉄筋径-軸筋
        AddDictionary(Str, "TOP_D_reinforcement_2nd_axial", col, RCS_Dictionary)     'TOP鉄筋径-2段軸筋
        AddDictionary(Str, "TOP_count_axial_X", col, RCS_Dictionary)                'TOP本数-中子筋-1段(X方向)
        AddDictionary(Str, "TOP_count_2nd_axial_X", col, RCS_Dictionary)            'TOP本数-2段中子筋-1段
        AddDictionary(Str, "TOP_count_axial_Y", col, RCS_Dictionary)                'TOP本数-中子筋-2段 (Y方向)
        AddDictionary(Str, "TOP_count_2nd_axial_Y", col, RCS_Dictionary)            'TOP本数-2段中子筋-2段
        AddDictionary(Str, "TOP_depth_cover_axial_X", col, RCS_Dictionary)          'TOPかぶり-軸筋（X方向)
        AddDictionary(Str, "TOP_depth_cover_axial_Y", col, RCS_Dictionary)          'TOPかぶり-軸筋（Y方向)


        ''Reinf-Base
        'Main
        AddDictionary(Str, "BASE_D_reinforcement_main", col, RCS_Dictionary)        'BASE_鉄筋径-主筋
        AddDictionary(Str, "BASE_D_reinforcement_2nd_main", col, RCS_Dictionary)    'BASE_鉄筋径-2段主筋
        AddDictionary(Str, "BASE_strength_reinforcement_main", col, RCS_Dictionary) 'BASE_鉄筋強度-主筋
        AddDictionary(Str, "BASE_strength_reinforcement_2nd_main", col, RCS_Dictionary) 'BASE_鉄筋強度-2段主筋

        AddDictionary(Str, "BASE_count_main_X_1st", col, RCS_Dictionary)           'BASE_本数-主筋-1列(X方向)
        AddDictionary(Str, "BASE_count_2nd_main_X_1st", col, RCS_Dictionary)       'BASE_本数-2段主筋-1列
        AddDictionary(Str, "BASE_count_main_X_2nd", col, RCS_Dictionary)           'BASE_本数-主筋-2列
        AddDictionary(Str, "BASE_count_2nd_main_X_2nd", col, RCS_Dictionary)       'BASE_本数-2段主筋-2列

        AddDictionary(Str, "BASE_count_main_Y_1st", col, RCS_Dictionary)           'BASE_本数-主筋-1列(Y方向)
        AddDictionary(Str, "BASE_count_2nd_main_Y_1st", col, RCS_Dictionary)       'BASE_本数-2段主筋-1列
        AddDictionary(Str, "BASE_count_main_Y_2nd", col, RCS_Dictionary)           'BASE_本数-主筋-2列
        AddDictionary(Str, "BASE_count_2nd_main_Y_2nd", col, RCS_Dictionary)       'BASE_本数-2段主筋-2列

        'Band
        AddDictionary(Str, "BASE_D_reinforcement_band", col, RCS_Dictionary)        'BASE_鉄筋径-帯筋
        AddDictionary(Str, "BASE_strength_reinforcement_band", col, RCS_Dictionary) 'BASE_鉄筋強度-帯筋
        AddDictionary(Str, "BASE_pitch_band", col, RCS_Dictionary)                  'BASE_ピッチ-帯筋
        AddDictionary(Str, "BASE_count_band_dir_X", col, RCS_Dictionary)            'BASE_本数-帯筋 (X方向)
        AddDictionary(Str, "BASE_count_band_dir_Y", col, RCS_Dictionary)            'BASE_本数-帯筋 (Y方向)

        'Axial
        AddDictionary(Str, "BASE_D_reinforcement_axial", col, RCS_Dictionary)       'BASE_鉄筋径-軸筋
        AddDictionary(Str, "BASE_D_reinforcement_2nd_axial", col, RCS_Dictionary)   'BASE_鉄筋径-2段軸筋
        AddDictionary(Str, "BASE_count_axial_X", col, RCS_Dictionary)               'BASE_本数-軸筋(X方向) (1段目)
        AddDictionary(Str, "BASE_count_2nd_axial_X", col, RCS_Dictionary)           'BASE_本数-2段軸筋(X方向)
        AddDictionary(Str, "BASE_count_axial_Y", col, RCS_Dictionary)               'BASE_本数-軸筋(Y方向) (2段目)
        AddDictionary(Str, "BASE_count_2nd_axial_Y", col, RCS_Dictionary)           'BASE_本数-2段軸筋(Y方向)
        AddDictionary(Str, "BASE_depth_cover_axial_X", col, RCS_Dictionary)         'BASEかぶり-軸筋（X方向)
        AddDictionary(Str, "BASE_depth_cover_axial_Y", col, RCS_Dictionary)         'BASEかぶり-軸筋（Y方向)


    End Sub

    ''' <summary>S柱の項目をDictionaryに追加</summary>
    ''' <param name="Str"></param>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Private Sub GetIFCPropertyColumn_S(ByVal Str As String, ByVal col As Integer)

        'Ｓ柱

        ''Profile
        AddDictionary(Str, "Top_Typey", col, SCS_Dictionary)
        ' Fills SCS_Dictionary in the same way, with the section, material and FC names that
        ' UpdateColumn_S writes through.
        AddDictionary(Str, "Top_Typex", col, SCS_Dictionary)
        AddDictionary(Str, "Top_Materialy", col, SCS_Dictionary)
        AddDictionary(Str, "Top_Materialx", col, SCS_Dictionary)
        AddDictionary(Str, "Top_By", col, SCS_Dictionary)
        AddDictionary(Str, "Top_Hy", col, SCS_Dictionary)
        AddDictionary(Str, "Top_twy", col, SCS_Dictionary)
        AddDictionary(Str, "Top_tfy", col, SCS_Dictionary)
        AddDictionary(Str, "Top_ry", col, SCS_Dictionary)
        AddDictionary(Str, "Top_Bx", col, SCS_Dictionary)
        AddDictionary(Str, "Top_Hx", col, SCS_Dictionary)
        AddDictionary(Str, "Top_twx", col, SCS_Dictionary)
        AddDictionary(Str, "Top_tfx", col, SCS_Dictionary)
        AddDictionary(Str, "Top_rx", col, SCS_Dictionary)

        AddDictionary(Str, "BASE_Typey", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_Typex", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_Materialy", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_Materialx", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_By", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_Hy", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_twy", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_tfy", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_ry", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_Bx", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_Hx", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_twx", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_tfx", col, SCS_Dictionary)
        AddDictionary(Str, "BASE_rx", col, SCS_Dictionary)

        ''Concrete
        AddDictionary(Str, "FC", col, SCS_Dictionary)       'コンクリート強度


    End Sub

    Private Function GetRebarMaterialColumnMain(ByVal floor As Integer, ByVal kei As String) As String

        ' Maps a bar size written as "D9" to "D41" to the main-bar material of the given floor in
        ' MaterialArray_Rebar_Floor, using floor directly as the index. Any other text, including
        ' an unlisted size, returns "".
        Dim result As String = ""

        If kei = "D9" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D9
        ElseIf kei = "D10" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D10
        ElseIf kei = "D13" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D13
        ElseIf kei = "D16" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D16
        ElseIf kei = "D19" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D19
        ElseIf kei = "D22" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D22
        ElseIf kei = "D25" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D25
        ElseIf kei = "D29" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D29
        ElseIf kei = "D32" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D32
        ElseIf kei = "D35" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D35
        ElseIf kei = "D38" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D38
        ElseIf kei = "D41" Then
            result = MaterialArray_Rebar_Floor(floor).Col.Shukin_X.D41

        End If

        Return result

    End Function


    '#	帯筋（X方向）
    Private Function GetRebarMaterialColumnHoopX(ByVal floor As Integer, ByVal kei As String) As String

        ' GetRebKind2 is tried first: size text containing one of its marker letters returns that
        ' kind directly, so "UH13" gives "UHY". A plain "D13" contains none of the markers, gets
        ' "", and falls through to the floor table.
        Dim result As String = ""
        Dim temp As String = ""

        result = GetRebKind2(kei, temp)
        If result = "" Then

            If kei = "D9" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D9
            ElseIf kei = "D10" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D10
            ElseIf kei = "D13" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D13
            ElseIf kei = "D16" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D16
            ElseIf kei = "D19" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D19
            ElseIf kei = "D22" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D22
            ElseIf kei = "D25" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D25
            ElseIf kei = "D29" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D29
            ElseIf kei = "D32" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D32
            ElseIf kei = "D35" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D35
            ElseIf kei = "D38" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D38
            ElseIf kei = "D41" Then
                result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_X.D41
            End If

        End If

        Return result

    End Function


    '#	帯筋（Y方向）
    Private Function GetRebarMaterialColumnHoopY(ByVal floor As Integer, ByVal kei As String) As String

        ' Unlike the X version, this one matches bare numbers such as "13", so "D13" returns "".
        ' It also does not consult GetRebKind2.
        Dim result As String = ""

        If kei = "9" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D9
        ElseIf kei = "10" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D10
        ElseIf kei = "13" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D13
        ElseIf kei = "16" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D16
        ElseIf kei = "19" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D19
        ElseIf kei = "22" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D22
        ElseIf kei = "25" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D25
        ElseIf kei = "29" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D29
        ElseIf kei = "32" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D32
        ElseIf kei = "35" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D35
        ElseIf kei = "38" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D38
        ElseIf kei = "41" Then
            result = MaterialArray_Rebar_Floor(floor).Col.ObiAbara_Y.D41
        End If

        Return result

    End Function

#End Region

#Region "梁"

    ''' <summary>梁シートの読込み</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateGirderSheet(ByRef c1XLBook1 As C1.C1Excel.C1XLBook) As Boolean

        ' Follows the same three passes as UpdateColumnSheet, on the 梁 sheet. Titles go into
        ' Girder_Dictionary and properties into RGS_Dictionary and SGS_Dictionary, and four grid
        ' columns (start and end, X and Y) take the place of two.
        Dim result As Boolean = False

        Dim sheet As C1.C1Excel.XLSheet = Nothing

        Dim buf As String = ""
        Dim bufTemp As String = ""
        Dim KeyID As String = ""
        Dim KeyFloor As String = ""
        Dim gridStartX As String
        Dim gridEndX As String
        Dim gridStartY As String
        Dim gridEndY As String

        Dim row As Integer

        Dim idCol As Integer = -1
        Dim floorCol As Integer = -1

        Dim st As DateTime = Now

        Try

            sheet = GetXLSheet(c1XLBook1, "梁")
            If (sheet Is Nothing) Then
                Convertlog.ConvLog.AddItem(" 警告 : 梁シートが見つかりませんでした。")
                Return (result)
            End If

            ' Counter列開始位置修正しまくり
            Dim col As Integer = 1
            row = 1
            '以降、データが無くなるまで追加
            Dim cnt1 As Integer = 0

            While (True)

                ' The blank rules match the column header scan: an empty cell counts, a "" value
                ' counts only on a white background, and five in a row end the scan.
                If sheet(row, col).Value Is Nothing Then
                    cnt1 = cnt1 + 1

                Else
                    buf = sheet(row, col).Value.ToString()
                    If buf = "" Then
                        If sheet(row, col).Style.BackColor = Color.White Then
                            cnt1 = cnt1 + 1
                        End If

                    Else
                        bufTemp = buf
                        cnt1 = 0
                        If buf = "ID" Then
                            idCol = col
                            Call AddDictionary(buf, "ID", col, Girder_Dictionary)

                        ElseIf buf = "フロアインデックス" Then
                            floorCol = col
                            Call AddDictionary(buf, "フロアインデックス", col, Girder_Dictionary)

                        ElseIf buf = "組み立て法(0=矩形/2=断面形状)" Then
                            ' The girder title lists only 0 and 2, unlike the column title. This
                            ' exact text is what CheckKumitatehou and ChangeCellValue later look
                            ' up, so a title that differs by even one character leaves those cells
                            ' unmapped.
                            Call AddDictionary(buf, "組み立て法(0=矩形/2=断面形状)", col, Girder_Dictionary)
                        ElseIf buf = "断面形状インデックス" Then
                            Call AddDictionary(buf, "断面形状インデックス", col, Girder_Dictionary)

                        ElseIf buf = "幅" Then
                            Call AddDictionary(buf, "幅", col, Girder_Dictionary)
                        ElseIf buf = "梁高さ" Then
                            Call AddDictionary(buf, "梁高さ", col, Girder_Dictionary)

                        End If

                        If sheet(row + 2, col).Value Is Nothing = False Then
                            buf = sheet(row + 2, col).Value.ToString()
                            If buf = "SSCPropertySet" Then

                                If sheet(row + 2, col + 1).Value Is Nothing = False Then
                                    buf = sheet(row + 2, col + 1).Value.ToString()
                                    If buf = "Grid_Start_X" Then
                                        Call AddDictionary(buf, "Grid_Start_X", col, Girder_Dictionary)

                                    ElseIf buf = "Grid_Start_Y" Then
                                        Call AddDictionary(buf, "Grid_Start_Y", col, Girder_Dictionary)
                                    ElseIf buf = "Grid_End_X" Then
                                        Call AddDictionary(buf, "Grid_End_X", col, Girder_Dictionary)

                                    ElseIf buf = "Grid_End_Y" Then
                                        Call AddDictionary(buf, "Grid_End_Y", col, Girder_Dictionary)

                                    End If

                                    ' Property names found next to SSCPropertySet are offered to
                                    ' the RC and S girder lists, which fill RGS_Dictionary and
                                    ' SGS_Dictionary.
                                    GetIFCPropertyGirder_RC(buf, col)
                                    GetIFCPropertyGirder_S(buf, col)

                                End If

                            End If

                        End If

                    End If
                End If

                If cnt1 > 4 Then
                    cnt1 = 0
                    Exit While
                End If

                col += 1
            End While

            '#実行予定取得
            If idCol < 0 Then
                Convertlog.ConvLog.AddItem(" 警告 : ID列が見つかりませんでした。")
                Return (result)
            End If

            If floorCol < 0 Then
                Convertlog.ConvLog.AddItem(" 警告 : フロアインデックス列が見つかりませんでした。")
                Return (result)
            End If

            col = 0
            row = 1
            Dim f As Integer = 0

            ' Counts rows where both ID and floor are filled, to set the bar maximum. As on the
            ' column sheet, the count starts at the title row and stops at the third incomplete
            ' row overall.
            While (True)

                If sheet(row, idCol).Value Is Nothing Or sheet(row, floorCol).Value Is Nothing Then
                    f = f + 1

                Else
                    col = col + 1
                End If

                If f > 2 Then
                    f = 0
                    Exit While
                End If

                row += 1

            End While

            ''guage element
            Me.Guage.Minimum = 0
            Me.Guage.Value = 0
            Me.Guage.Maximum = col
            Me.Guage.Style = ProgressBarStyle.Blocks

            Dim elementCount As Integer = 0
            Me.GuageLbl2.Visible = True
            Me.GuageLbl2.Text = "梁データ更新中..."
            Me.GuageLbl2.Refresh()

            st = Now


            'フロアループ
            '実データはフロア毎にまとまらないらしい
            col = 1
            ' The update pass starts at row 4 and ends like the count, at the third row overall
            ' whose ID or floor cell is empty.
            row = 4
            Dim f2 As Integer = 0

            While (True)

                If sheet(row, idCol).Value Is Nothing Or sheet(row, floorCol).Value Is Nothing Then
                    f2 = f2 + 1

                Else
                    'ID設定
                    KeyID = sheet(row, idCol).Value.ToString() 'SS3_ID ID
                    'フロア設定
                    KeyFloor = sheet(row, floorCol).Value.ToString()
                    Dim floorNumber As Integer
                    'フロア番号取得
                    bufTemp = KeyFloor
                    Dim kai As Integer
                    ' Floor resolution and its warnings follow the column update. KeyFloor becomes
                    ' the floor name once GetFloorNumber's first lookup succeeds.
                    If Integer.TryParse(bufTemp, kai) = True Then
                        If GetFloorNumber(kai, KeyFloor, floorNumber) = False Then
                            Convertlog.ConvLog.AddItem(String.Format(" 警告 : フロアが不明です。{0}行目", row + 1))
                        End If
                    Else
                        Convertlog.ConvLog.AddItem(String.Format(" 警告 : フロアが不明です。{0}行目", row + 1))
                    End If




                    ' Each of the four grid values falls back to "" when its column is unmapped or
                    ' its cell is empty, and the empty part still takes its place in the key.
                    If Girder_Dictionary.ContainsKey("Grid_Start_X") Then
                        If sheet(row, Girder_Dictionary("Grid_Start_X")).Value Is Nothing = False Then
                            gridStartX = sheet(row, Girder_Dictionary("Grid_Start_X")).Value.ToString()
                        Else
                            gridStartX = ""
                        End If
                    Else
                        gridStartX = ""
                    End If

                    If Girder_Dictionary.ContainsKey("Grid_End_X") Then
                        If sheet(row, Girder_Dictionary("Grid_End_X")).Value Is Nothing = False Then
                            gridEndX = sheet(row, Girder_Dictionary("Grid_End_X")).Value.ToString()
                        Else
                            gridEndX = ""
                        End If
                    Else
                        gridEndX = ""
                    End If

                    If Girder_Dictionary.ContainsKey("Grid_Start_Y") Then
                        If sheet(row, Girder_Dictionary("Grid_Start_Y")).Value Is Nothing = False Then
                            gridStartY = sheet(row, Girder_Dictionary("Grid_Start_Y")).Value.ToString()
                        Else
                            gridStartY = ""
                        End If
                    Else
                        gridStartY = ""
                    End If

                    If Girder_Dictionary.ContainsKey("Grid_End_Y") Then
                        If sheet(row, Girder_Dictionary("Grid_End_Y")).Value Is Nothing = False Then
                            gridEndY = sheet(row, Girder_Dictionary("Grid_End_Y")).Value.ToString()
                        Else
                            gridEndY = ""
                        End If
                    Else
                        gridEndY = ""
                    End If

                    ' Girder keys have five parts; for example floor 2F running from X1 to X2
                    ' along Y3 gives "2F-X1-X2-Y3-Y3". The updaters later pass start and end
                    ' joined by a hyphen as gridX and gridY, so ChangeCellValue_Id's three-part
                    ' format rebuilds exactly this key.
                    If (SS3Datas_Girder_Grid.ContainsKey(String.Format("{0}-{1}-{2}-{3}-{4}", KeyFloor, gridStartX, gridEndX, gridStartY, gridEndY))) Then
                        KeyID = SS3Datas_Girder_Grid(String.Format("{0}-{1}-{2}-{3}-{4}", KeyFloor, gridStartX, gridEndX, gridStartY, gridEndY))
                    End If

                    ' The RC and S girder updaters both see every row. Each one decides for itself
                    ' from its data dictionary and the 組み立て法 cell.
                    Call UpdateGirder_RC(sheet, elementCount, st, KeyFloor, KeyID, row, idCol, floorNumber,
                                         gridStartX, gridEndX, gridStartY, gridEndY)


                    Call UpdateGirder_S(sheet, elementCount, st, KeyFloor, KeyID, row, idCol, floorNumber,
                                         gridStartX, gridEndX, gridStartY, gridEndY)

                End If

                If f2 > 2 Then
                    f2 = 0
                    Exit While
                End If
                row += 1

            End While

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        result = True

        Return (result)

    End Function

    ''' <summary>RC梁データを更新</summary>
    ''' <param name="sheet"></param>
    ''' <param name="elementCount"></param>
    ''' <param name="st"></param>
    ''' <param name="Floor"></param>
    ''' <param name="id"></param>
    ''' <param name="row"></param>
    ''' <param name="idIndex"></param>
    ''' <param name="floorNumber"></param>
    ''' <remarks></remarks>
    Private Sub UpdateGirder_RC(ByRef sheet As C1.C1Excel.XLSheet, ByRef elementCount As Integer, ByRef st As DateTime,
                                ByVal Floor As String, ByVal id As String, ByVal row As Integer, ByVal idIndex As Integer, ByVal floorNumber As Integer,
                                ByVal grid_start_X As String, ByVal grid_end_X As String, ByVal grid_start_Y As String, ByVal grid_end_Y As String)

        ' Acts only when the RC girder data holds this floor and ID and the 組み立て法 cell is "0" or
        ' empty. Rows whose data has IsBeam set still advance the progress count, but no cell is
        ' written for them.
        If (SS3Datas_Girder_RC.ContainsKey(Floor)) AndAlso
            SS3Datas_Girder_RC(Floor).ContainsKey(id) Then
            '組み立て法(0=矩形/2=断面形状)
            If CheckKumitatehou(sheet, row, "組み立て法(0=矩形/2=断面形状)", "0", Girder_Dictionary) Then

                elementCount = elementCount + 1
                'guage
                DecGuage(String.Format("梁データ更新中 {0}/{1}...", elementCount, Guage.Maximum), elementCount, st)

                '#IDの更新
                If SS3Datas_Girder_RC(Floor)(id).IsBeam = False Then
                    ' The grid arguments are joined as start-end, so ChangeCellValue_Id rebuilds
                    ' the five-part key. NoGrid is False, so its log line shows the joined values
                    ' as the X and Y axes.
                    Call ChangeCellValue_Id(sheet, SS3Datas_Girder_Grid, row, idIndex, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, False)

                    ' IsBeam is passed as NoGrid. Inside this IsBeam = False branch it is always
                    ' False, so every log line from this block includes the axes.
                    Call ChangeCellValue(sheet, row, "組み立て法(0=矩形/2=断面形状)", "0", Girder_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)

                    Call ChangeCellValue(sheet, row, "幅", SS3Datas_Girder_RC(Floor)(id).CBB.ToString("F3"), Girder_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)
                    Call ChangeCellValue(sheet, row, "梁高さ", SS3Datas_Girder_RC(Floor)(id).CDD.ToString("F3"), Girder_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)
                End If

                'Concrete
                If SS3Datas_Girder_RC(Floor)(id).IsBeam = False Then
                    Call ChangeCellValue(sheet, row, "strength_concrete", SS3Datas_Girder_RC(Floor)(id).FC, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)

                    ' secNum is the section count written to StbSectionNum_Beam. Type "2" or "E"
                    ' gives 2; Type "3", "O", "4" or "L" gives 3; anything else keeps 1. For
                    ' example, Type "L" writes "3".
                    Dim secNum As Integer = 1
                    If SS3Datas_Girder_RC(Floor)(id).Type.ToString() = "2" Or
                       SS3Datas_Girder_RC(Floor)(id).Type = "E" Then
                        secNum = 2

                    ElseIf SS3Datas_Girder_RC(Floor)(id).Type.ToString() = "3" Or
                           SS3Datas_Girder_RC(Floor)(id).Type = "O" Or
                           SS3Datas_Girder_RC(Floor)(id).Type.ToString() = "4" Or
                           SS3Datas_Girder_RC(Floor)(id).Type = "L" Then
                        secNum = 3
                    End If
                    Call ChangeCellValue(sheet, row, "StbSectionNum_Beam", (secNum).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)

                    'Reinf-Start
                    'End-前
                    Call ChangeCellValue(sheet, row, "START_D_reinforcement_main", SS3Datas_Girder_RC(Floor)(id).LFKEI, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                   'START_鉄筋径-主筋
                    Call ChangeCellValue(sheet, row, "START_D_reinforcement_2nd_main", SS3Datas_Girder_RC(Floor)(id).LHKEI, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)

                    Call ChangeCellValue(sheet, row, "START_strength_reinforcement_main", SS3Datas_Girder_RC(Floor)(id).Syukin, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)         'START_鉄筋強度-主筋
                    Call ChangeCellValue(sheet, row, "START_strength_reinforcement_2nd_main", SS3Datas_Girder_RC(Floor)(id).Syukin, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam) 'START_鉄筋強度-2段主筋

                    ' LTEK(1..4) fill the top counts and LTEK(5..8) the bottom counts. The
                    ' third-row counts come from L3TK: elements 1 and 2 for the top, 3 and 4 for
                    ' the bottom.
                    Call ChangeCellValue(sheet, row, "START_count_main_top_1st", SS3Datas_Girder_RC(Floor)(id).LTEK(1).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                  'START_本数-主筋-top-1列
                    Call ChangeCellValue(sheet, row, "START_count_2nd_main_top_1st", SS3Datas_Girder_RC(Floor)(id).LTEK(2).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)             'START_本数-2段主筋-top-1列
                    Call ChangeCellValue(sheet, row, "START_count_main_top_2nd", SS3Datas_Girder_RC(Floor)(id).LTEK(3).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                  'START_本数-主筋-top-2列
                    Call ChangeCellValue(sheet, row, "START_count_2nd_main_top_2nd", SS3Datas_Girder_RC(Floor)(id).LTEK(4).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)             'START_本数-2段主筋-top-2列
                    Call ChangeCellValue(sheet, row, "START_count_main_top_3rd", SS3Datas_Girder_RC(Floor)(id).L3TK(1).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                  'START_本数-主筋-top-3列
                    Call ChangeCellValue(sheet, row, "START_count_2nd_main_top_3rd", SS3Datas_Girder_RC(Floor)(id).L3TK(2).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)             'START_本数-2段主筋-top-3列

                    Call ChangeCellValue(sheet, row, "START_count_main_bottom_1st", SS3Datas_Girder_RC(Floor)(id).LTEK(5).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)               'START_本数-主筋-bottom-1列
                    Call ChangeCellValue(sheet, row, "START_count_2nd_main_bottom_1st", SS3Datas_Girder_RC(Floor)(id).LTEK(6).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)           'START_本数-2段主筋-bottom-1列
                    Call ChangeCellValue(sheet, row, "START_count_main_bottom_2nd", SS3Datas_Girder_RC(Floor)(id).LTEK(7).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)               'START_本数-主筋-bottom-2列
                    Call ChangeCellValue(sheet, row, "START_count_2nd_main_bottom_2nd", SS3Datas_Girder_RC(Floor)(id).LTEK(8).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)         'START_本数-2段主筋-bottom-2列
                    Call ChangeCellValue(sheet, row, "START_count_main_bottom_3rd", SS3Datas_Girder_RC(Floor)(id).L3TK(3).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)               'START_本数-主筋-bottom-3列
                    Call ChangeCellValue(sheet, row, "START_count_2nd_main_bottom_3rd", SS3Datas_Girder_RC(Floor)(id).L3TK(4).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)           'START_本数-2段主筋-bottom-3列

                    ' LSTRK and LSTRT are passed as they are, while the value for
                    ' START_pitch_stirrup goes through ToString("F3"). Stirrup strength uses
                    ' ObiAba in all three segments.
                    Call ChangeCellValue(sheet, row, "START_D_stirrup", SS3Datas_Girder_RC(Floor)(id).LSTRK, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                                      'START_径-スターラップ
                    Call ChangeCellValue(sheet, row, "START_strength_stirrup", SS3Datas_Girder_RC(Floor)(id).ObiAba, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                       'START_強度-スターラップ
                    Call ChangeCellValue(sheet, row, "START_pitch_stirrup", SS3Datas_Girder_RC(Floor)(id).LSTRP.ToString("F3"), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)              'START_間隔-スターラップ
                    Call ChangeCellValue(sheet, row, "START_count_stirrup", SS3Datas_Girder_RC(Floor)(id).LSTRT, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                          'START_組数-スターラップ

                    'Reinf-Segment
                    Call ChangeCellValue(sheet, row, "CENTER_D_reinforcement_main", SS3Datas_Girder_RC(Floor)(id).CFKEI, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                   'CENTER_鉄筋径-主筋
                    ' The CENTER block uses the C-prefixed fields with the same index layout as
                    ' START: CTEK for rows 1 and 2, C3TK for the third row.
                    Call ChangeCellValue(sheet, row, "CENTER_D_reinforcement_2nd_main", SS3Datas_Girder_RC(Floor)(id).CHKEI, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)   'CENTER_鉄筋径-2段主筋
                    Call ChangeCellValue(sheet, row, "CENTER_strength_reinforcement_main", SS3Datas_Girder_RC(Floor)(id).Syukin, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)         'CENTER_鉄筋強度-主筋
                    Call ChangeCellValue(sheet, row, "CENTER_strength_reinforcement_2nd_main", SS3Datas_Girder_RC(Floor)(id).Syukin, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)   'CENTER_鉄筋強度-2段主筋

                    Call ChangeCellValue(sheet, row, "CENTER_count_main_top_1st", SS3Datas_Girder_RC(Floor)(id).CTEK(1).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                 'CENTER_本数-主筋-top-1列
                    Call ChangeCellValue(sheet, row, "CENTER_count_2nd_main_top_1st", SS3Datas_Girder_RC(Floor)(id).CTEK(2).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)           'CENTER_本数-2段主筋-top-1列
                    Call ChangeCellValue(sheet, row, "CENTER_count_main_top_2nd", SS3Datas_Girder_RC(Floor)(id).CTEK(3).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                 'CENTER_本数-主筋-top-2列
                    Call ChangeCellValue(sheet, row, "CENTER_count_2nd_main_top_2nd", SS3Datas_Girder_RC(Floor)(id).CTEK(4).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)           'CENTER_本数-2段主筋-top-2列
                    Call ChangeCellValue(sheet, row, "CENTER_count_main_top_3rd", SS3Datas_Girder_RC(Floor)(id).C3TK(1).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                 'CENTER_本数-主筋-top-3列
                    Call ChangeCellValue(sheet, row, "CENTER_count_2nd_main_top_3rd", SS3Datas_Girder_RC(Floor)(id).C3TK(2).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)           'CENTER_本数-2段主筋-top-3列

                    Call ChangeCellValue(sheet, row, "CENTER_count_main_bottom_1st", SS3Datas_Girder_RC(Floor)(id).CTEK(5).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)              'CENTER_本数-主筋-bottom-1列
                    Call ChangeCellValue(sheet, row, "CENTER_count_2nd_main_bottom_1st", SS3Datas_Girder_RC(Floor)(id).CTEK(6).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)        'CENTER_本数-2段主筋-bottom-1列
                    Call ChangeCellValue(sheet, row, "CENTER_count_main_bottom_2nd", SS3Datas_Girder_RC(Floor)(id).CTEK(7).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)              'CENTER_本数-主筋-bottom-2列
                    Call ChangeCellValue(sheet, row, "CENTER_count_2nd_main_bottom_2nd", SS3Datas_Girder_RC(Floor)(id).CTEK(8).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)      'CENTER_本数-2段主筋-bottom-2列
                    Call ChangeCellValue(sheet, row, "CENTER_count_main_bottom_3rd", SS3Datas_Girder_RC(Floor)(id).C3TK(3).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)              'CENTER_本数-主筋-bottom-3列
                    Call ChangeCellValue(sheet, row, "CENTER_count_2nd_main_bottom_3rd", SS3Datas_Girder_RC(Floor)(id).C3TK(4).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)        'CENTER_本数-2段主筋-bottom-3列

                    Call ChangeCellValue(sheet, row, "CENTER_D_stirrup", SS3Datas_Girder_RC(Floor)(id).CSTRK, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                               'CENTER_径-スターラップ
                    Call ChangeCellValue(sheet, row, "CENTER_strength_stirrup", SS3Datas_Girder_RC(Floor)(id).ObiAba, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                      'CENTER_強度-スターラップ
                    Call ChangeCellValue(sheet, row, "CENTER_pitch_stirrup", SS3Datas_Girder_RC(Floor)(id).CSTRP.ToString("F3"), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                  'CENTER_間隔-スターラップ
                    Call ChangeCellValue(sheet, row, "CENTER_count_stirrup", SS3Datas_Girder_RC(Floor)(id).CSTRT, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                                   'CENTER_組数-スターラップ

                    'Reinf-Segment
                    Call ChangeCellValue(sheet, row, "END_D_reinforcement_main", SS3Datas_Girder_RC(Floor)(id).RFKEI, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                            'END-後_鉄筋径-主筋
                    ' The END block repeats the layout with the R-prefixed fields, RTEK and R3TK.
                    Call ChangeCellValue(sheet, row, "END_D_reinforcement_2nd_main", SS3Datas_Girder_RC(Floor)(id).RHKEI, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)    'END-後_鉄筋径-2段主筋
                    Call ChangeCellValue(sheet, row, "END_strength_reinforcement_main", SS3Datas_Girder_RC(Floor)(id).Syukin, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)         'END-後_鉄筋強度-主筋
                    Call ChangeCellValue(sheet, row, "END_strength_reinforcement_2nd_main", SS3Datas_Girder_RC(Floor)(id).Syukin, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)   'END-後_鉄筋強度-2段主筋

                    Call ChangeCellValue(sheet, row, "END_count_main_top_1st", SS3Datas_Girder_RC(Floor)(id).RTEK(1).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                   'END-後_本数-主筋-top-1列
                    Call ChangeCellValue(sheet, row, "END_count_2nd_main_top_1st", SS3Datas_Girder_RC(Floor)(id).RTEK(2).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)               'END-後_本数-2段主筋-top-1列
                    Call ChangeCellValue(sheet, row, "END_count_main_top_2nd", SS3Datas_Girder_RC(Floor)(id).RTEK(3).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                   'END-後_本数-主筋-top-2列
                    Call ChangeCellValue(sheet, row, "END_count_2nd_main_top_2nd", SS3Datas_Girder_RC(Floor)(id).RTEK(4).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)             'END-後_本数-2段主筋-top-2列
                    Call ChangeCellValue(sheet, row, "END_count_main_top_3rd", SS3Datas_Girder_RC(Floor)(id).R3TK(1).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                   'END-後_本数-主筋-top-3列
                    Call ChangeCellValue(sheet, row, "END_count_2nd_main_top_3rd", SS3Datas_Girder_RC(Floor)(id).R3TK(2).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)             'END-後_本数-2段主筋-top-3列

                    Call ChangeCellValue(sheet, row, "END_count_main_bottom_1st", SS3Datas_Girder_RC(Floor)(id).RTEK(5).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                'END-後_本数-主筋-bottom-1列
                    Call ChangeCellValue(sheet, row, "END_count_2nd_main_bottom_1st", SS3Datas_Girder_RC(Floor)(id).RTEK(6).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)       'END-後_本数-2段主筋-bottom-1列
                    Call ChangeCellValue(sheet, row, "END_count_main_bottom_2nd", SS3Datas_Girder_RC(Floor)(id).RTEK(7).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                'END-後_本数-主筋-bottom-2列
                    Call ChangeCellValue(sheet, row, "END_count_2nd_main_bottom_2nd", SS3Datas_Girder_RC(Floor)(id).RTEK(8).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)        'END-後_本数-2段主筋-bottom-2列
                    Call ChangeCellValue(sheet, row, "END_count_main_bottom_3rd", SS3Datas_Girder_RC(Floor)(id).R3TK(3).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                'END-後_本数-主筋-bottom-3列
                    Call ChangeCellValue(sheet, row, "END_count_2nd_main_bottom_3rd", SS3Datas_Girder_RC(Floor)(id).R3TK(4).ToString(), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)        'END-後_本数-2段主筋-bottom-3列

                    Call ChangeCellValue(sheet, row, "END_D_stirrup", SS3Datas_Girder_RC(Floor)(id).RSTRK, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                                        'END-後_径-スターラップ
                    Call ChangeCellValue(sheet, row, "END_strength_stirrup", SS3Datas_Girder_RC(Floor)(id).ObiAba, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                       'END-後_強度-スターラップ
                    Call ChangeCellValue(sheet, row, "END_pitch_stirrup", SS3Datas_Girder_RC(Floor)(id).RSTRP.ToString("F3"), RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)               'END-後_間隔-スターラップ
                    Call ChangeCellValue(sheet, row, "END_count_stirrup", SS3Datas_Girder_RC(Floor)(id).RSTRT, RGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_RC(Floor)(id).IsBeam)                          'END-後_組数-スターラップ
                End If

            End If

        End If

    End Sub

    ''' <summary>S梁データを更新</summary>
    ''' <param name="sheet"></param>
    ''' <param name="elementCount"></param>
    ''' <param name="st"></param>
    ''' <param name="Floor"></param>
    ''' <param name="id"></param>
    ''' <param name="row"></param>
    ''' <param name="idIndex"></param>
    ''' <param name="floorNumber"></param>
    ''' <remarks></remarks>
    Private Sub UpdateGirder_S(ByRef sheet As C1.C1Excel.XLSheet, ByRef elementCount As Integer, ByRef st As DateTime,
                               ByVal Floor As String, ByVal id As String, ByVal row As Integer, ByVal idIndex As Integer, ByVal floorNumber As Integer,
                               ByVal grid_start_X As String, ByVal grid_end_X As String, ByVal grid_start_Y As String, ByVal grid_end_Y As String)

        ' Acts when the S girder data holds this floor and ID and the 組み立て法 cell is "2" or empty.
        If (SS3Datas_Girder_S.ContainsKey(Floor)) AndAlso
            SS3Datas_Girder_S(Floor).ContainsKey(id) Then
            '組み立て法
            If CheckKumitatehou(sheet, row, "組み立て法(0=矩形/2=断面形状)", "2", Girder_Dictionary) Then

                '断面材料
                Dim Mat = GetSMat(SS3Datas_Girder_S(Floor)(id).CMM)

                ' The count rises before the IsBeam check, so IsBeam entries appear in the
                ' progress text but leave the row unchanged.
                elementCount = elementCount + 1
                'guage
                DecGuage(String.Format("梁データ更新中 {0}/{1}...", elementCount, Guage.Maximum), elementCount, st)

                'まだつくって無い
                If SS3Datas_Girder_S(Floor)(id).IsBeam Then
                    Exit Sub
                End If

                'ID
                Call ChangeCellValue_Id(sheet, SS3Datas_Girder_Grid, row, idIndex, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, False)

                '断面形状インデックス
                Dim ProfileIndex As Integer
                ' Uses the same profile index allocation as UpdateColumn_S and draws from the same
                ' NewProfileIndex, so column and girder profiles share one run of new indices.
                If ProfileName_Dictionary.ContainsKey(SS3Datas_Girder_S(Floor)(id).ProfileName) Then
                    ProfileIndex = ProfileName_Dictionary.Item(SS3Datas_Girder_S(Floor)(id).ProfileName)
                Else
                    ProfileIndex = NewProfileIndex
                    NewProfileName_Dictionary.Add(SS3Datas_Girder_S(Floor)(id).ProfileName, ProfileIndex)
                    ProfileName_Dictionary.Add(SS3Datas_Girder_S(Floor)(id).ProfileName, ProfileIndex)
                    NewProfileIndex -= 1
                End If

                ' IsBeam is False at this point, so NoGrid is False and the log line keeps the
                ' axes.
                Call ChangeCellValue(sheet, row, "断面形状インデックス", ProfileIndex.ToString(), Girder_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)


                ' Type through r come from the C-prefixed section fields, and the sizes are
                ' formatted with three decimals.
                Call ChangeCellValue(sheet, row, "Type", SS3Datas_Girder_S(Floor)(id).CTP, SGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)
                Call ChangeCellValue(sheet, row, "B", SS3Datas_Girder_S(Floor)(id).CBB.ToString("F3"), SGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)
                Call ChangeCellValue(sheet, row, "H", SS3Datas_Girder_S(Floor)(id).CHH.ToString("F3"), SGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)
                Call ChangeCellValue(sheet, row, "tw", SS3Datas_Girder_S(Floor)(id).CTW.ToString("F3"), SGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)
                Call ChangeCellValue(sheet, row, "tf", SS3Datas_Girder_S(Floor)(id).CTF.ToString("F3"), SGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)
                Call ChangeCellValue(sheet, row, "r", SS3Datas_Girder_S(Floor)(id).CRR.ToString("F3"), SGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)

                Call ChangeCellValue(sheet, row, "Material", Mat, SGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)

                'コンクリート
                Call ChangeCellValue(sheet, row, "FC", SS3Datas_Girder_S(Floor)(id).FC, SGS_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, SS3Datas_Girder_S(Floor)(id).IsBeam)

            End If

        End If


    End Sub

    ''' <summary>RC梁の項目をDictionaryに追加</summary>
    ''' <param name="Str"></param>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Private Sub GetIFCPropertyGirder_RC(ByVal Str As String, ByVal col As Integer)


        ''RC梁
        'Concrete
        AddDictionary(Str, "strength_concrete", col, RGS_Dictionary)            'コンクリート強度


        ' StbSectionNum_Beam is registered like the other names, so UpdateGirder_RC writes secNum
        ' only where some column is marked with that exact name.
        AddDictionary(Str, "StbSectionNum_Beam", col, RGS_Dictionary)           'StbSectionNum_Beam

        ''Reinf-Start
        'End-前
        AddDictionary(Str, "START_D_reinforcement_main", col, RGS_Dictionary)            'START_鉄筋径-主筋
        AddDictionary(Str, "START_D_reinforcement_2nd_main", col, RGS_Dictionary)       'START_鉄筋径-2段主筋
        AddDictionary(Str, "START_strength_reinforcement_main", col, RGS_Dictionary)    'START_鉄筋強度-主筋
        AddDictionary(Str, "START_strength_reinforcement_2nd_main", col, RGS_Dictionary)    'START_鉄筋強度-2段主筋

        AddDictionary(Str, "START_count_main_top_1st", col, RGS_Dictionary)              'START_本数-主筋-top-1列
        AddDictionary(Str, "START_count_2nd_main_top_1st", col, RGS_Dictionary)         'START_本数-2段主筋-top-1列
        AddDictionary(Str, "START_count_main_top_2nd", col, RGS_Dictionary)             'START_本数-主筋-top-2列
        AddDictionary(Str, "START_count_2nd_main_top_2nd", col, RGS_Dictionary)         'START_本数-2段主筋-top-2列
        AddDictionary(Str, "START_count_main_top_3rd", col, RGS_Dictionary)              'START_本数-主筋-top-3列
        AddDictionary(Str, "START_count_2nd_main_top_3rd", col, RGS_Dictionary)         'START_本数-2段主筋-top-3列

        AddDictionary(Str, "START_count_main_bottom_1st", col, RGS_Dictionary)          'START_本数-主筋-bottom-1列
        AddDictionary(Str, "START_count_2nd_main_bottom_1st", col, RGS_Dictionary)      'START_本数-2段主筋-bottom-1列
        AddDictionary(Str, "START_count_main_bottom_2nd", col, RGS_Dictionary)          'START_本数-主筋-bottom-2列
        AddDictionary(Str, "START_count_2nd_main_bottom_2nd", col, RGS_Dictionary)      'START_本数-2段主筋-bottom-2列
        AddDictionary(Str, "START_count_main_bottom_3rd", col, RGS_Dictionary)          'START_本数-主筋-bottom-3列
        AddDictionary(Str, "START_count_2nd_main_bottom_3rd", col, RGS_Dictionary)      'START_本数-2段主筋-bottom-3列

        AddDictionary(Str, "START_D_stirrup", col, RGS_Dictionary)                      'START_径-スターラップ
        AddDictionary(Str, "START_strength_stirrup", col, RGS_Dictionary)               'START_強度-スターラップ
        AddDictionary(Str, "START_pitch_stirrup", col, RGS_Dictionary)                  'START_間隔-スターラップ
        AddDictionary(Str, "START_count_stirrup", col, RGS_Dictionary)                  'START_組数-スターラップ

        'Reinf-Segment
        AddDictionary(Str, "CENTER_D_reinforcement_main", col, RGS_Dictionary)          'CENTER_鉄筋径-主筋
        AddDictionary(Str, "CENTER_D_reinforcement_2nd_main", col, RGS_Dictionary)      'CENTER_鉄筋径-2段主筋
        AddDictionary(Str, "CENTER_strength_reinforcement_main", col, RGS_Dictionary)   'CENTER_鉄筋強度-主筋
        AddDictionary(Str, "CENTER_strength_reinforcement_2nd_main", col, RGS_Dictionary)   'CENTER_鉄筋強度-2段主筋

        AddDictionary(Str, "CENTER_count_main_top_1st", col, RGS_Dictionary)            'CENTER_本数-主筋-top-1列
        AddDictionary(Str, "CENTER_count_2nd_main_top_1st", col, RGS_Dictionary)        'CENTER_本数-2段主筋-top-1列
        AddDictionary(Str, "CENTER_count_main_top_2nd", col, RGS_Dictionary)            'CENTER_本数-主筋-top-2列
        AddDictionary(Str, "CENTER_count_2nd_main_top_2nd", col, RGS_Dictionary)        'CENTER_本数-2段主筋-top-2列
        AddDictionary(Str, "CENTER_count_main_top_3rd", col, RGS_Dictionary)           'CENTER_本数-主筋-top-3列
        AddDictionary(Str, "CENTER_count_2nd_main_top_3rd", col, RGS_Dictionary)       'CENTER_本数-2段主筋-top-3列

        AddDictionary(Str, "CENTER_count_main_bottom_1st", col, RGS_Dictionary)         'CENTER_本数-主筋-bottom-1列
        AddDictionary(Str, "CENTER_count_2nd_main_bottom_1st", col, RGS_Dictionary)     'CENTER_本数-2段主筋-bottom-1列
        AddDictionary(Str, "CENTER_count_main_bottom_2nd", col, RGS_Dictionary)         'CENTER_本数-主筋-bottom-2列
        AddDictionary(Str, "CENTER_count_2nd_main_bottom_2nd", col, RGS_Dictionary)     'CENTER_本数-2段主筋-bottom-2列
        AddDictionary(Str, "CENTER_count_main_bottom_3rd", col, RGS_Dictionary)         'CENTER_本数-主筋-bottom-3列
        AddDictionary(Str, "CENTER_count_2nd_main_bottom_3rd", col, RGS_Dictionary)     'CENTER_本数-2段主筋-bottom-3列

        AddDictionary(Str, "CENTER_D_stirrup", col, RGS_Dictionary)                     'CENTER_径-スターラップ
        AddDictionary(Str, "CENTER_strength_stirrup", col, RGS_Dictionary)              'CENTER_強度-スターラップ
        AddDictionary(Str, "CENTER_pitch_stirrup", col, RGS_Dictionary)                 'CENTER_間隔-スターラップ
        AddDictionary(Str, "CENTER_count_stirrup", col, RGS_Dictionary)                 'CENTER_組数-スターラップ

        'Reinf-Segment

        AddDictionary(Str, "END_D_reinforcement_main", col, RGS_Dictionary)             'END-後_鉄筋径-主筋
        AddDictionary(Str, "END_D_reinforcement_2nd_main", col, RGS_Dictionary)         'END-後_鉄筋径-2段主筋
        AddDictionary(Str, "END_strength_reinforcement_main", col, RGS_Dictionary)      'END-後_鉄筋強度-主筋
        AddDictionary(Str, "END_strength_reinforcement_2nd_main", col, RGS_Dictionary)  'END-後_鉄筋強度-2段主筋

        AddDictionary(Str, "END_count_main_top_1st", col, RGS_Dictionary)               'END-後_本数-主筋-top-1列
        AddDictionary(Str, "END_count_2nd_main_top_1st", col, RGS_Dictionary)           'END-後_本数-2段主筋-top-1列
        AddDictionary(Str, "END_count_main_top_2nd", col, RGS_Dictionary)               'END-後_本数-主筋-top-2列
        AddDictionary(Str, "END_count_2nd_main_top_2nd", col, RGS_Dictionary)           'END-後_本数-2段主筋-top-2列
        AddDictionary(Str, "END_count_main_top_3rd", col, RGS_Dictionary)               'END-後_本数-主筋-top-3列
        AddDictionary(Str, "END_count_2nd_main_top_3rd", col, RGS_Dictionary)           'END-後_本数-2段主筋-top-3列

        AddDictionary(Str, "END_count_main_bottom_1st", col, RGS_Dictionary)            'END-後_本数-主筋-bottom-1列
        AddDictionary(Str, "END_count_2nd_main_bottom_1st", col, RGS_Dictionary)        'END-後_本数-2段主筋-bottom-1列
        AddDictionary(Str, "END_count_main_bottom_2nd", col, RGS_Dictionary)            'END-後_本数-主筋-bottom-2列
        AddDictionary(Str, "END_count_2nd_main_bottom_2nd", col, RGS_Dictionary)        'END-後_本数-2段主筋-bottom-2列
        AddDictionary(Str, "END_count_main_bottom_3rd", col, RGS_Dictionary)            'END-後_本数-主筋-bottom-3列
        AddDictionary(Str, "END_count_2nd_main_bottom_3rd", col, RGS_Dictionary)        'END-後_本数-2段主筋-bottom-3列

        AddDictionary(Str, "END_D_stirrup", col, RGS_Dictionary)                        'END-後_径-スターラップ
        AddDictionary(Str, "END_strength_stirrup", col, RGS_Dictionary)                 'END-後_強度-スターラップ
        AddDictionary(Str, "END_pitch_stirrup", col, RGS_Dictionary)                    'END-後_間隔-スターラップ
        AddDictionary(Str, "END_count_stirrup", col, RGS_Dictionary)                    'END-後_組数-スターラップ


    End Sub

    ''' <summary>S梁の項目をDictionaryに追加</summary>
    ''' <param name="Str"></param>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Private Sub GetIFCPropertyGirder_S(ByVal Str As String, ByVal col As Integer)


        'S梁
        'Profile
        AddDictionary(Str, "Type", col, SGS_Dictionary)
        ' Short names such as "B", "H" and "r" must appear exactly as the property name next to an
        ' SSCPropertySet marker to be mapped.
        AddDictionary(Str, "B", col, SGS_Dictionary)
        AddDictionary(Str, "H", col, SGS_Dictionary)
        AddDictionary(Str, "tw", col, SGS_Dictionary)
        AddDictionary(Str, "tf", col, SGS_Dictionary)
        AddDictionary(Str, "r", col, SGS_Dictionary)

        AddDictionary(Str, "Material", col, SGS_Dictionary)

        'Concrete
        AddDictionary(Str, "FC", col, SGS_Dictionary)               'コンクリート強度


    End Sub

    ' 梁は X Y 両方ある。
    Private Function GetRebarMaterialGirderMain(ByVal floor As Integer, ByVal kei As String,
                                                ByVal hoko As Integer) As String

        ' hoko selects the table: 1 reads the Y-direction main bars, 0 the X-direction ones. Any
        ' other value returns "", just as an unlisted size does.
        Dim result As String = ""

        'Y方向
        If hoko = 1 Then
            If kei = "D9" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D9
            ElseIf kei = "D10" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D10
            ElseIf kei = "D13" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D13
            ElseIf kei = "D16" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D16
            ElseIf kei = "D19" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D19
            ElseIf kei = "D22" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D22
            ElseIf kei = "D25" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D25
            ElseIf kei = "D29" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D29
            ElseIf kei = "D32" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D32
            ElseIf kei = "D35" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D35
            ElseIf kei = "D38" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D38
            ElseIf kei = "D41" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_Y.D41
            End If

            'X方向
        ElseIf hoko = 0 Then
            If kei = "D9" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D9

            ElseIf kei = "D10" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D10

            ElseIf kei = "D13" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D13

            ElseIf kei = "D16" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D16

            ElseIf kei = "D19" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D19

            ElseIf kei = "D22" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D22

            ElseIf kei = "D25" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D25

            ElseIf kei = "D29" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D29

            ElseIf kei = "D32" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D32

            ElseIf kei = "D35" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D35

            ElseIf kei = "D38" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D38

            ElseIf kei = "D41" Then
                result = MaterialArray_Rebar_Floor(floor).Gir.Shukin_X.D41

            End If

        End If

        Return result

    End Function

    '#	帯筋（－側面形状）
    ' 梁は X Y 両方ある。
    Private Function GetRebarMaterialGirderSTP(ByVal floor As Integer, ByVal kei As String,
                                               ByVal hoko As Integer) As String

        ' As in GetRebarMaterialColumnHoopX, a marker letter in kei returns GetRebKind2's kind
        ' before hoko is looked at. Only plain D sizes reach the X or Y tables.
        Dim result As String = ""
        Dim temp As String = ""

        result = GetRebKind2(kei, temp)
        If result = "" Then

            'Y方向
            If hoko = 1 Then

                If kei = "D9" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D9
                ElseIf kei = "D10" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D10
                ElseIf kei = "D13" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D13
                ElseIf kei = "D16" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D16
                ElseIf kei = "D19" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D19
                ElseIf kei = "D22" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D22
                ElseIf kei = "D25" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D25
                ElseIf kei = "D29" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D29
                ElseIf kei = "D32" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D32
                ElseIf kei = "D35" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D35
                ElseIf kei = "D38" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D38
                ElseIf kei = "D41" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_Y.D41
                End If
                'X方向
            ElseIf hoko = 0 Then

                If kei = "D9" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D9
                ElseIf kei = "D10" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D10
                ElseIf kei = "D13" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D13
                ElseIf kei = "D16" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D16
                ElseIf kei = "D19" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D19
                ElseIf kei = "D22" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D22
                ElseIf kei = "D25" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D25
                ElseIf kei = "D29" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D29
                ElseIf kei = "D32" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D32
                ElseIf kei = "D35" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D35
                ElseIf kei = "D38" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D38
                ElseIf kei = "D41" Then
                    result = MaterialArray_Rebar_Floor(floor).Gir.ObiAbara_X.D41
                End If

            End If
        End If

        Return result

    End Function


    ''' <summary>柱作成法のチェック</summary>
    ''' <param name="sheet"></param>
    ''' <param name="row"></param>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckKumitatehou(ByRef sheet As C1.C1Excel.XLSheet, ByVal row As Integer, ByVal name As String, ByVal value As String, ByVal Dictionary As Dictionary(Of String, Integer)) As Boolean

        ' Returns False when the title is not in the dictionary. It returns True when the cell is
        ' empty or "", so an empty cell accepts any value. Otherwise it returns True only when the
        ' cell text equals value exactly; a cell holding 2 accepts "2" but not "0".
        Dim key As Integer

        'checkable element
        If Dictionary.ContainsKey(name) Then

            key = Dictionary(name)
            If (sheet(row, key).Value Is Nothing = False) Then
                If (sheet(row, key).Value.ToString() <> "") Then
                    If (sheet(row, key).Value Is Nothing = False) AndAlso
                        (sheet(row, key).Value.ToString() = value) Then
                    Else
                        Return (False)
                    End If
                End If
            End If
        Else
            Return (False)

        End If

        Return (True)

    End Function

    ''' <summary>断面寸法のマテリアル文字を返却</summary>
    ''' <param name="mat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSMat(ByVal mat As String) As String

        ' Maps a one-character code to a steel grade name by a fixed table. "P" and any code not
        ' in the table give "". The comparison is exact, so lower-case letters also give "".
        Dim result As String = ""

        If mat = "1" Then
            result = "SS400"
        ElseIf mat = "2" Then
            result = "SM400"
        ElseIf mat = "3" Then
            result = "SM490"
        ElseIf mat = "4" Then
            result = "SM520"
        ElseIf mat = "5" Then
            result = "STK400"
        ElseIf mat = "6" Then
            result = "STK490"
        ElseIf mat = "7" Then
            result = "STKR400"
        ElseIf mat = "8" Then
            result = "STKR490"
        ElseIf mat = "A" Then
            result = "SN400"
        ElseIf mat = "B" Then
            result = "SN490"
        ElseIf mat = "C" Then
            result = "SS490"
        ElseIf mat = "D" Then
            result = "SS540"
        ElseIf mat = "E" Then
            result = "BCR295"
        ElseIf mat = "F" Then
            result = "BCP235"
        ElseIf mat = "G" Then
            result = "BCP295"
        ElseIf mat = "H" Then
            result = "BCP325"
        ElseIf mat = "I" Then
            result = "BCP325T"
        ElseIf mat = "J" Then
            result = "TM490"
        ElseIf mat = "K" Then
            result = "TM520"
        ElseIf mat = "L" Then
            result = "SA440"
        ElseIf mat = "M" Then
            result = "SHC400"
        ElseIf mat = "N" Then
            result = "SHC490"
        ElseIf mat = "O" Then
            result = "SHCK490"
        ElseIf mat = "P" Then
            result = ""
        ElseIf mat = "Q" Then
            result = "SHC275"
        ElseIf mat = "R" Then
            result = "SHC355"
        ElseIf mat = "S" Then
            result = "NBCP325EX"
        ElseIf mat = "T" Then
            result = "STKN400"
        ElseIf mat = "U" Then
            result = "STKN490"
        ElseIf mat = "V" Then
            result = "G385"
        ElseIf mat = "W" Then
            result = "PBCP440"
        ElseIf mat = "X" Then
            result = "SPS1"
        ElseIf (mat = "Y") Then
            result = "SPS2"
        ElseIf (mat = "Z") Then
            result = "SPS3"
        End If

        Return result

    End Function

    ''' <summary>鉄筋種類を返却（少数鉄筋）</summary>
    ''' <param name="Kind"></param>
    ''' <param name="KIGO"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRebKind2(ByVal Kind As String, ByRef KIGO As String) As String

        ' KIGO defaults to "D" and is overwritten with the matched marker. Contains is
        ' case-sensitive, and the tests run in a fixed order where the first match wins. The order
        ' matters because markers overlap: "HDD" is tested before "H", and "UD" and "UH" before
        ' "U" and "H". "UH10" therefore gives "UHY" and "UH", while text with no marker returns
        ' "".
        Dim ret As String = ""

        KIGO = "D"

        If Kind.Contains("HDD") = True Then

            ret = "HIDEC"
            KIGO = "HDD"

        ElseIf Kind.Contains("RB") = True Then

            ret = "SBPDN"
            KIGO = "RB"

        ElseIf Kind.Contains("UD") = True Then

            ret = "SBPD"
            KIGO = "UD"
        ElseIf Kind.Contains("UH") = True Then

            ret = "UHY"
            KIGO = "UH"

        ElseIf Kind.Contains("H") = True Then

            ret = "HIDEC"
            KIGO = "H"

        ElseIf Kind.Contains("K") = True Then

            ret = "SBPDN"
            KIGO = "K"

        ElseIf Kind.Contains("S") = True Then

            ret = "KSS"
            KIGO = "S"
        ElseIf Kind.Contains("U") = True Then

            ret = "SBPD"
            KIGO = "U"


        End If

        Return (ret)

    End Function

#End Region

#Region "床"
    ''' <summary>床シートの読込み</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateSlabSheet(ByRef c1XLBook1 As C1.C1Excel.C1XLBook) As Boolean

        ' Has the same structure as the column and girder updates, on the 床 sheet. The header scan
        ' looks only for ID, フロアインデックス and スラブ厚さ and reads no grid columns. Each data row goes to
        ' UpdateSlab, keyed by floor name and the sheet's own ID.
        Dim result As Boolean = False

        Dim sheet As C1.C1Excel.XLSheet = Nothing

        Dim buf As String = ""
        Dim bufTemp As String = ""
        Dim KeyID As String = ""
        Dim KeyFloor As String = ""
        Dim buf2 As String

        Dim row As Integer

        Dim idCol As Integer = -1
        Dim floorCol As Integer = -1

        Dim st As DateTime = Now

        Try

            sheet = GetXLSheet(c1XLBook1, "床")
            If (sheet Is Nothing) Then
                Convertlog.ConvLog.AddItem(" 警告 : 床シートが見つかりませんでした。")
                Return (result)
            End If

            ' Counter列開始位置修正しまくり
            Dim col As Integer = 1
            row = 1
            Dim cnt1 As Integer = 0
            While (True)

                ' Same blank rules and five-blank stop as the other header scans.
                If sheet(row, col).Value Is Nothing Then
                    cnt1 = cnt1 + 1

                Else
                    buf = sheet(row, col).Value.ToString()
                    If buf = "" Then
                        If sheet(row, col).Style.BackColor = Color.White Then
                            cnt1 = cnt1 + 1
                        End If

                    Else
                        bufTemp = buf
                        cnt1 = 0

                        If buf = "ID" Then
                            idCol = col
                            Call AddDictionary(buf, "ID", col, Slab_Dictionary)

                        ElseIf buf = "フロアインデックス" Then
                            floorCol = col
                            Call AddDictionary(buf, "フロアインデックス", col, Slab_Dictionary)

                        ElseIf buf = "スラブ厚さ" Then
                            Call AddDictionary(buf, "スラブ厚さ", col, Slab_Dictionary)


                        End If

                    End If
                End If

                If cnt1 > 4 Then
                    cnt1 = 0
                    Exit While
                End If

                col += 1
            End While

            ''#実行予定取得
            If idCol < 0 Then
                Convertlog.ConvLog.AddItem(" 警告 : ID列が見つかりませんでした。")
                Return (result)
            End If

            If floorCol < 0 Then
                Convertlog.ConvLog.AddItem(" 警告 : フロアインデックス列が見つかりませんでした。")
                Return (result)
            End If

            col = 0
            row = 1
            Dim f As Integer = 0

            ' Row count for the bar, with the same cumulative stop after three incomplete rows.
            While (True)

                If sheet(row, idCol).Value Is Nothing Or sheet(row, floorCol).Value Is Nothing Then
                    f = f + 1

                Else
                    col = col + 1
                End If

                If f > 2 Then
                    f = 0
                    Exit While
                End If

                row += 1

            End While

            ''guage element
            Me.Guage.Minimum = 0
            Me.Guage.Value = 0
            Me.Guage.Maximum = col
            Me.Guage.Style = ProgressBarStyle.Blocks

            Dim elementCount As Integer = 0
            Me.GuageLbl2.Visible = True
            Me.GuageLbl2.Text = "床データ更新中..."
            Me.GuageLbl2.Refresh()

            st = Now

            'フロアループ
            '実データはフロア毎にまとまらないらしい
            col = 1
            row = 4
            Dim f2 As Integer = 0

            While (True)

                If sheet(row, idCol).Value Is Nothing Or sheet(row, floorCol).Value Is Nothing Then
                    f2 = f2 + 1

                Else
                    'ID設定
                    KeyID = sheet(row, idCol).Value.ToString() 'SS3_ID ID
                    'フロア設定
                    KeyFloor = sheet(row, floorCol).Value.ToString()
                    Dim floorNumber As Integer
                    'フロア番号取得
                    'フロア名取得
                    bufTemp = KeyFloor
                    Dim kai As Integer
                    If Integer.TryParse(bufTemp, kai) = True Then
                        If GetFloorNumber(kai, KeyFloor, floorNumber) = False Then
                            Convertlog.ConvLog.AddItem(String.Format(" 警告 : フロアが不明です。{0}行目", row + 1))
                        End If
                    Else
                        Convertlog.ConvLog.AddItem(String.Format(" 警告 : フロアが不明です。{0}行目", row + 1))
                    End If


                    If Slab_Dictionary.ContainsKey("スラブ厚さ") Then
                        If sheet(row, Slab_Dictionary("スラブ厚さ")).Value Is Nothing = False Then
                            buf2 = sheet(row, Slab_Dictionary("スラブ厚さ")).Value.ToString()
                        End If
                    End If

                    ' With no grid columns here, the ID is never replaced through a grid key, so
                    ' the sheet's own ID is the data key.
                    Call UpdateSlab(sheet, elementCount, st, KeyFloor, KeyID, row, idCol, floorNumber)

                End If

                If f2 > 2 Then
                    f2 = 0
                    Exit While
                End If
                row += 1

            End While

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        result = True

        Return (result)

    End Function

    ''' <summary>床データの更新</summary>
    ''' <param name="sheet"></param>
    ''' <param name="elementCount"></param>
    ''' <param name="st"></param>
    ''' <param name="Floor"></param>
    ''' <param name="id"></param>
    ''' <param name="row"></param>
    ''' <param name="idIndex"></param>
    ''' <param name="floorNumber"></param>
    ''' <remarks></remarks>
    Private Sub UpdateSlab(ByRef sheet As C1.C1Excel.XLSheet, ByRef elementCount As Integer, ByRef st As DateTime,
                           ByVal Floor As String, ByVal id As String, ByVal row As Integer, ByVal idIndex As Integer, ByVal floorNumber As Integer)

        ' The progress count rises for every matching row, but the thickness is written only when
        ' ConvSlab is True. The grid arguments are Nothing, so a change log line shows empty axis
        ' values.
        If (SS3Datas_Slab.ContainsKey(Floor)) AndAlso
            SS3Datas_Slab(Floor).ContainsKey(id) Then

            elementCount = elementCount + 1
            'guage
            DecGuage(String.Format("床データ更新中 {0}/{1}...", elementCount, Guage.Maximum), elementCount, st)

            If (ConvSlab = True) Then
                'スラブ厚さ
                Call ChangeCellValue(sheet, row, "スラブ厚さ", SS3Datas_Slab(Floor)(id).ATU.ToString("F3"), Slab_Dictionary, Floor, Nothing, Nothing, False)
            End If

        End If

    End Sub
#End Region

#Region "壁"

    ''' <summary>壁シートの読込み</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateWallSheet(ByRef c1XLBook1 As C1.C1Excel.C1XLBook) As Boolean

        ' Uses the same passes as the girder update, on the 壁 sheet. Only ID, フロアインデックス and 壁厚さ
        ' are mapped from titles, plus the four grid columns from SSCPropertySet markers; walls
        ' have no property dictionary pass.
        Dim result As Boolean = False

        Dim sheet As C1.C1Excel.XLSheet = Nothing

        Dim buf As String = ""
        Dim bufTemp As String = ""
        Dim KeyID As String = ""
        Dim KeyFloor As String = ""
        Dim gridStartX As String
        Dim gridEndX As String
        Dim gridStartY As String
        Dim gridEndY As String

        Dim row As Integer

        Dim idCol As Integer = -1
        Dim floorCol As Integer = -1

        Dim st As DateTime = Now

        Try

            sheet = GetXLSheet(c1XLBook1, "壁")
            If (sheet Is Nothing) Then
                Convertlog.ConvLog.AddItem(" 警告 : 壁シートが見つかりませんでした。")
                Return (result)
            End If

            ' Counter列開始位置修正しまくり
            Dim col As Integer = 1
            row = 1
            '以降、データが無くなるまで追加
            Dim cnt1 As Integer = 0
            While (True)

                If sheet(row, col).Value Is Nothing Then
                    cnt1 = cnt1 + 1

                Else
                    buf = sheet(row, col).Value.ToString()
                    If buf = "" Then
                        If sheet(row, col).Style.BackColor = Color.White Then
                            cnt1 = cnt1 + 1
                        End If

                    Else
                        bufTemp = buf
                        cnt1 = 0

                        If buf = "ID" Then
                            idCol = col
                            Call AddDictionary(buf, "ID", col, Wall_Dictionary)

                        ElseIf buf = "フロアインデックス" Then
                            floorCol = col
                            Call AddDictionary(buf, "フロアインデックス", col, Wall_Dictionary)

                        ElseIf buf = "壁厚さ" Then
                            Call AddDictionary(buf, "壁厚さ", col, Wall_Dictionary)

                        End If

                        ' Wall markers register only the four grid columns. Other property names
                        ' next to SSCPropertySet are ignored on this sheet.
                        If sheet(row + 2, col).Value Is Nothing = False Then
                            buf = sheet(row + 2, col).Value.ToString()
                            If buf = "SSCPropertySet" Then

                                If sheet(row + 2, col + 1).Value Is Nothing = False Then
                                    buf = sheet(row + 2, col + 1).Value.ToString()
                                    If buf = "Grid_Start_X" Then
                                        Call AddDictionary(buf, "Grid_Start_X", col, Wall_Dictionary)

                                    ElseIf buf = "Grid_Start_Y" Then
                                        Call AddDictionary(buf, "Grid_Start_Y", col, Wall_Dictionary)
                                    ElseIf buf = "Grid_End_X" Then
                                        Call AddDictionary(buf, "Grid_End_X", col, Wall_Dictionary)

                                    ElseIf buf = "Grid_End_Y" Then
                                        Call AddDictionary(buf, "Grid_End_Y", col, Wall_Dictionary)

                                    End If
                                End If

                            End If

                        End If

                    End If
                End If

                If cnt1 > 4 Then
                    cnt1 = 0
                    Exit While
                End If

                col += 1

            End While

            'guage element
            '#実行予定取得
            If idCol < 0 Then
                Convertlog.ConvLog.AddItem(" 警告 : ID列が見つかりませんでした。")
                Return (result)
            End If

            If floorCol < 0 Then
                Convertlog.ConvLog.AddItem(" 警告 : フロアインデックス列が見つかりませんでした。")
                Return (result)
            End If

            col = 0
            row = 1
            Dim f As Integer = 0

            ' Row count for the bar, with the same cumulative stop as the other sheets.
            While (True)

                If sheet(row, idCol).Value Is Nothing Or sheet(row, floorCol).Value Is Nothing Then
                    f = f + 1

                Else
                    col = col + 1
                End If

                If f > 2 Then
                    f = 0
                    Exit While
                End If

                row += 1

            End While

            Me.Guage.Minimum = 0
            Me.Guage.Value = 0
            Me.Guage.Maximum = col
            Me.Guage.Style = ProgressBarStyle.Blocks


            Dim elementCount As Integer = 0
            Me.GuageLbl2.Visible = True
            Me.GuageLbl2.Text = "壁データ更新中..."
            Me.GuageLbl2.Refresh()

            st = Now

            'フロアループ
            '実データはフロア毎にまとまらないらしい
            col = 1
            row = 4
            Dim f2 As Integer = 0

            While (True)

                If sheet(row, idCol).Value Is Nothing Or sheet(row, floorCol).Value Is Nothing Then
                    f2 = f2 + 1

                Else
                    'ID設定
                    KeyID = sheet(row, idCol).Value.ToString() 'SS3_ID ID
                    'フロア設定
                    KeyFloor = sheet(row, floorCol).Value.ToString()
                    Dim floorNumber As Integer

                    'フロア名取得
                    bufTemp = KeyFloor
                    Dim kai As Integer
                    If Integer.TryParse(bufTemp, kai) = True Then
                        If GetFloorNumber(kai, KeyFloor, floorNumber) = False Then
                            Convertlog.ConvLog.AddItem(String.Format(" 警告 : フロアが不明です。{0}行目", row + 1))
                        End If
                    Else
                        Convertlog.ConvLog.AddItem(String.Format(" 警告 : フロアが不明です。{0}行目", row + 1))
                    End If


                    If Wall_Dictionary.ContainsKey("Grid_Start_X") Then
                        If sheet(row, Wall_Dictionary("Grid_Start_X")).Value Is Nothing = False Then
                            gridStartX = sheet(row, Wall_Dictionary("Grid_Start_X")).Value.ToString()
                        Else
                            gridStartX = ""
                        End If
                    Else
                        gridStartX = ""
                    End If

                    If Wall_Dictionary.ContainsKey("Grid_End_X") Then
                        If sheet(row, Wall_Dictionary("Grid_End_X")).Value Is Nothing = False Then
                            gridEndX = sheet(row, Wall_Dictionary("Grid_End_X")).Value.ToString()
                        Else
                            gridEndX = ""
                        End If
                    Else
                        gridEndX = ""
                    End If

                    If Wall_Dictionary.ContainsKey("Grid_Start_Y") Then
                        If sheet(row, Wall_Dictionary("Grid_Start_Y")).Value Is Nothing = False Then
                            gridStartY = sheet(row, Wall_Dictionary("Grid_Start_Y")).Value.ToString()
                        Else
                            gridStartY = ""
                        End If
                    Else
                        gridStartY = ""
                    End If

                    If Wall_Dictionary.ContainsKey("Grid_End_Y") Then
                        If sheet(row, Wall_Dictionary("Grid_End_Y")).Value Is Nothing = False Then
                            gridEndY = sheet(row, Wall_Dictionary("Grid_End_Y")).Value.ToString()
                        Else
                            gridEndY = ""
                        End If
                    Else
                        gridEndY = ""
                    End If

                    ' Walls use the same five-part floor and grid key as girders, looked up in
                    ' SS3Datas_Wall_Grid.
                    If (SS3Datas_Wall_Grid.ContainsKey(String.Format("{0}-{1}-{2}-{3}-{4}", KeyFloor, gridStartX, gridEndX, gridStartY, gridEndY))) Then
                        KeyID = SS3Datas_Wall_Grid(String.Format("{0}-{1}-{2}-{3}-{4}", KeyFloor, gridStartX, gridEndX, gridStartY, gridEndY))
                    End If

                    Call UpdateWall(sheet, elementCount, st, KeyFloor, KeyID, row, idCol, floorNumber,
                                         gridStartX, gridEndX, gridStartY, gridEndY)

                End If

                If f2 > 2 Then
                    f2 = 0
                    Exit While
                End If
                row += 1

            End While

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        result = True

        Return (result)

    End Function

    ''' <summary>壁データの更新</summary>
    ''' <param name="sheet"></param>
    ''' <param name="elementCount"></param>
    ''' <param name="st"></param>
    ''' <param name="Floor"></param>
    ''' <param name="id"></param>
    ''' <param name="row"></param>
    ''' <param name="idIndex"></param>
    ''' <param name="floorNumber"></param>
    ''' <remarks></remarks>
    Private Sub UpdateWall(ByRef sheet As C1.C1Excel.XLSheet, ByRef elementCount As Integer, ByRef st As DateTime,
                                ByVal Floor As String, ByVal id As String, ByVal row As Integer, ByVal idIndex As Integer, ByVal floorNumber As Integer,
                                ByVal grid_start_X As String, ByVal grid_end_X As String, ByVal grid_start_Y As String, ByVal grid_end_Y As String)

        ' For each row whose floor and ID are in SS3Datas_Wall, writes the grid-derived ID and 壁厚さ
        ' at three decimals.
        If (SS3Datas_Wall.ContainsKey(Floor)) AndAlso
            SS3Datas_Wall(Floor).ContainsKey(id) Then

            elementCount = elementCount + 1
            'guage
            DecGuage(String.Format("壁データ更新中 {0}/{1}...", elementCount, Guage.Maximum), elementCount, st)

            Call ChangeCellValue_Id(sheet, SS3Datas_Wall_Grid, row, idIndex, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, False)

            Call ChangeCellValue(sheet, row, "壁厚さ", SS3Datas_Wall(Floor)(id).ATU.ToString("F3"), Wall_Dictionary, Floor, grid_start_X + "-" + grid_end_X, grid_start_Y + "-" + grid_end_Y, False)

        End If


    End Sub

#End Region

#End Region

#Region "断面形状シート更新"

    ''' <summary>断面形状シートの更新</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateProfileSheet(ByRef c1XLBook1 As C1.C1Excel.C1XLBook) As Boolean

        ' Appends every profile first met during this run, that is every entry in
        ' NewProfileName_Dictionary, to the list headed 新規断面形状 starting at column 10, below any
        ' entries already there. Returns True when there is nothing to add or the sheet is
        ' missing. Returns False only when an exception is caught, and that exception is not shown
        ' to the user.
        Dim result As Boolean = True

        Dim sheet As C1.C1Excel.XLSheet = Nothing

        Dim row As Integer

        Try

            ' Returning before GetXLSheet means the 断面形状 sheet is not fetched again when there are
            ' no new profiles.
            If NewProfileName_Dictionary.Count = 0 Then Return (True)

            sheet = GetXLSheet(c1XLBook1, "断面形状")
            Dim TitalStyle As New XLStyle(c1XLBook1)
            TitalStyle.SetBorderStyle(XLLineStyleEnum.Thin)

            Dim UpdateStyle As New XLStyle(c1XLBook1)
            UpdateStyle.BackColor = Color.LightGray
            UpdateStyle.SetBorderStyle(XLLineStyleEnum.Thin)

            If (sheet Is Nothing) Then
                Convertlog.ConvLog.AddItem(" 警告 : 断面形状シートが見つかりませんでした。")
                Return (True)
            End If

            '新規追加された断面形状を出力
            Dim col As Integer = 10
            ' Row 0 holds the block title and row 1 the two column titles. This is the same area
            ' that ReadProfileSheet reads from row 2 downward in columns 10 and 11.
            row = 0

            sheet(row, col).Value = "新規断面形状"
            row += 1
            sheet(row, col).Value = "インデックス"
            sheet(row, col + 1).Value = "名前"

            sheet(row, col).Style = TitalStyle
            sheet(row, col + 1).Style = TitalStyle
            ' The second Style assignment replaces the first, so the column titles end up with
            ' UpdateStyle: light gray with thin borders.
            sheet(row, col).Style = UpdateStyle
            sheet(row, col + 1).Style = UpdateStyle

            ' Existing entries, such as those appended by an earlier save, are skipped by walking
            ' down until column 10's Text is Nothing or "". New entries go after them.
            row += 1
            '以降、データが無くなるまで追加

            Do Until sheet(row, col).Text Is Nothing OrElse sheet(row, col).Text = ""

                row += 1

            Loop

            ' Each new profile writes its index and name into columns 10 and 11 with a thin border
            ' and logs one addition line, in the dictionary's enumeration order.
            For Each key As String In NewProfileName_Dictionary.Keys
                sheet(row, col).Value = NewProfileName_Dictionary(key)
                sheet(row, col + 1).Value = key

                sheet(row, col).Style = TitalStyle
                sheet(row, col + 1).Style = TitalStyle

                Convertlog.ConvLog.AddItem(String.Format(" 断面形状の追加 :       断面形状【{0}】を追加しました。 (インデックス = {1})", key, NewProfileName_Dictionary(key)))

                row += 1
            Next

        Catch ex As Exception
            result = False

        End Try

        Return (result)

    End Function

#End Region


#Region "Common functions"

    ''' <summary>シートの取得</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <param name="sheetName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetXLSheet(ByVal c1XLBook1 As C1.C1Excel.C1XLBook, ByVal sheetName As String) As C1.C1Excel.XLSheet

        ' Searches the book's sheets by exact name and returns the first match, after calling Load
        ' on it with ExcelPath. Each fetch of the same sheet calls Load again, as happens to 断面形状
        ' from both ReadProfileSheet and UpdateProfileSheet. Returns Nothing when no sheet
        ' matches.
        Dim result As C1.C1Excel.XLSheet = Nothing

        Dim sheet As C1.C1Excel.XLSheet

        For Each sheet In c1XLBook1.Sheets
            If sheet.Name = sheetName Then
                result = sheet

                result.Load(ExcelPath, False)

                Exit For
            End If
        Next

        Return (result)

    End Function

    ''' <summary>柱・梁・断面形状以外のシートを読み込む</summary>
    ''' <param name="c1XLBook1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function LoadAnotherXLSheet(ByVal c1XLBook1 As C1.C1Excel.C1XLBook) As C1.C1Excel.XLSheet

        Dim result As C1.C1Excel.XLSheet = Nothing

        Dim sheet As C1.C1Excel.XLSheet

        ' Every sheet except 柱, 梁 and 断面形状 has Load called with ExcelPath, including sheets already
        ' fetched through GetXLSheet. The return value is the last sheet loaded, or Nothing when
        ' the book holds only those sheets; ReadExcelFile does not use it.
        For Each sheet In c1XLBook1.Sheets
            If sheet.Name = "柱" Then
                Continue For
            End If

            If sheet.Name = "梁" Then
                Continue For
            End If

            If sheet.Name = "断面形状" Then
                Continue For
            End If
            result = sheet

            result.Load(ExcelPath, False)

        Next

        Return (result)

    End Function

    ''' <summary>value値のセルの名称をname行がrow行の列名から取得し、当てはまればその値を変更する。</summary>
    ''' <param name="sheet">更新する対象のシート</param>
    ''' <param name="row"></param>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Shared Sub ChangeCellValue(ByRef sheet As C1.C1Excel.XLSheet, _
                                ByVal row As Integer, ByVal name As String, _
                                ByVal value As String, ByVal Dictionary As Dictionary(Of String, Integer),
                                ByVal floor As String, ByVal gridX As String, ByVal gridY As String, Optional ByVal NoGrid As Boolean = False)

        ' Writes value into the cell at row and at the dictionary's column for name, and logs the
        ' change. Nothing happens when the name has no column or the cell already matches. Two
        ' empties match, equal text matches, and two numbers that parse to the same Double match;
        ' a cell holding 600 and value "600.000" differ as text but both parse to 600, so nothing
        ' is written.
        Dim Key As Integer

        Dim isSameValue As Boolean = False

        If (Dictionary.ContainsKey(name)) Then

            Key = Dictionary(name)

            '空文字対策（ 値がない、もしくは空文字 & 値がない、もしくは空文字 ）なら空文字同士なので無視
            If ((sheet(row, Key).Value Is Nothing OrElse
                sheet(row, Key).Value.ToString() = "") And
                (value Is Nothing OrElse
                value = "")) = False Then

                ' Reached when at least one side is non-empty. Equal text stops here.
                If (sheet(row, Key).Value IsNot Nothing AndAlso
                        sheet(row, Key).Value.ToString() = value) = False Then

                    ' isSameValue set to True means the cell will be rewritten. Either side being
                    ' Nothing always leads to a rewrite.
                    If (sheet(row, Key).Value Is Nothing) Or (value Is Nothing) Then
                        isSameValue = True

                    Else
                        Dim value1 As Double
                        Dim value2 As Double

                        '数値の場合で値の違いがない場合は（型の違いによる）誤差を考慮して更新しない
                        If (Double.TryParse(sheet(row, Key).Value.ToString(), value1) = True) And
                              (Double.TryParse(value, value2) = True) Then

                            If (value1 <> value2) Then
                                isSameValue = True
                            End If
                        Else
                            ' If either side is not a number, the texts already differ, so the
                            ' cell is rewritten. This includes value "" over a filled cell: "25"
                            ' against "" fails the parse and clears the cell.
                            isSameValue = True
                        End If

                    End If

                    If (isSameValue) Then

                        ' NoGrid picks the log format; with False, the X and Y axes are added to
                        ' the line.
                        If (NoGrid) Then
                            Convertlog.ConvLog.AddItem(String.Format(" 値の更新 :       【{0}】の【{1}】の値を【{2}】から【{3}】に変更しました。 ({4}行目, フロア={5})",
                                               sheet.Name, _
                                               name, _
                                               sheet(row, Key).Text, _
                                               value, _
                                               row + 1, _
                                               floor
                                              ))
                        Else
                            Convertlog.ConvLog.AddItem(String.Format(" 値の更新 :       【{0}】の【{1}】の値を【{2}】から【{3}】に変更しました。 ({4}行目, フロア={5}, X軸 = {6}, Y軸 = {7})",
                                               sheet.Name, _
                                               name, _
                                               sheet(row, Key).Text, _
                                               value, _
                                               row + 1, _
                                               floor, gridX, gridY
                                              ))
                        End If
                        ' The new value is stored as the string itself, so a numeric cell that
                        ' changes is left holding text such as "650.000".
                        sheet(row, Key).Value = value
                    End If

                End If

            End If


        End If


    End Sub


    ''' <summary>グリッドから求めた符号でID列の値を変更する。</summary>
    ''' <param name="sheet">更新する対象のシート</param>
    ''' <param name="SS3Datas_Grid"></param>
    ''' <param name="row"></param>
    ''' <param name="idIndex"></param>
    ''' <remarks></remarks>
    Private Shared Sub ChangeCellValue_Id(ByRef sheet As C1.C1Excel.XLSheet,
                                          ByVal SS3Datas_Grid As Dictionary(Of String, String),
                                          ByVal row As Integer, ByVal idIndex As Integer,
                                          ByVal floor As String, ByVal gridX As String, ByVal gridY As String, Optional ByVal NoGrid As Boolean = False)

        ' Rebuilds the three-part key from floor, gridX and gridY. Column callers pass single grid
        ' names; girder and wall callers pass start-end pairs, which turns it into the five-part
        ' key. Nothing happens when the key is unknown, when both sides are empty, or when the
        ' cell already holds the mapped ID as text. The comparison is by text only, with no
        ' numeric tolerance.
        If (SS3Datas_Grid.ContainsKey(String.Format("{0}-{1}-{2}", floor, gridX, gridY)) = True) Then

            '空文字対策（ 値がない、もしくは空文字 & 値がない、もしくは空文字 ）なら空文字同士なので無視
            If ((sheet(row, idIndex).Value Is Nothing OrElse
                sheet(row, idIndex).Value.ToString() = "") And
                (SS3Datas_Grid(String.Format("{0}-{1}-{2}", floor, gridX, gridY)) Is Nothing OrElse
                SS3Datas_Grid(String.Format("{0}-{1}-{2}", floor, gridX, gridY)) = "")) = False Then

                If (sheet(row, idIndex).Value Is Nothing = False) AndAlso
                        sheet(row, idIndex).Value.ToString() = SS3Datas_Grid(String.Format("{0}-{1}-{2}", floor, gridX, gridY)) Then

                Else
                    Convertlog.ConvLog.AddItem(String.Format(" 符号の更新 :     【{0}】の符号を【{1}】から【{2}】に変更しました。 ({3}行目, フロア={4}, X軸 = {5}, Y軸 = {6})",
                                                       sheet.Name, _
                                                       sheet(row, idIndex).Text, _
                                                       SS3Datas_Grid(String.Format("{0}-{1}-{2}", floor, gridX, gridY)), _
                                                       row + 1, _
                                                       floor,
                                                       gridX, gridY))
                    sheet(row, idIndex).Value = SS3Datas_Grid(String.Format("{0}-{1}-{2}", floor, gridX, gridY))
                End If

            End If

        End If

    End Sub

    ''' <summary> 
    ''' Dictionaryへの項目追加
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="name"></param>
    ''' <param name="col"></param>
    ''' <param name="Dictionary"></param>
    ''' <remarks></remarks>
    Private Shared Sub AddDictionary(ByVal str As String, ByVal name As String, ByVal col As Integer, ByRef Dictionary As Dictionary(Of String, Integer))
        ' Adds col under name only when str is exactly name and name has no column yet. Callers
        ' can therefore offer one title to many names; only the matching one is stored, and the
        ' first column wins.
        If (str = name) AndAlso Dictionary.ContainsKey(str) = False Then
            Dictionary.Add(str, col)
        End If

    End Sub

    ''' <summary>名称からフロア名称、フロア番号を返却する</summary>
    ''' <param name="fl"></param>
    ''' <param name="floor"></param>
    ''' <param name="floorNumber"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFloorNumber(ByVal fl As Integer, ByRef floor As String, ByRef floorNumber As Integer) As Boolean

        'フロア名取得

        If ExcelData.FloorName_Dictionary.ContainsKey(fl) Then
            ' Makes two lookups: the integer floor index to a floor name, then that name to
            ' floorNumber. floor is replaced as soon as the first lookup succeeds, even if the
            ' second fails, and True comes back only when both succeed. An index missing from
            ' FloorName_Dictionary leaves floor as the caller's text and returns False.
            floor = ExcelData.FloorName_Dictionary(fl)

            If ExcelData.Floor_Dictionary_Kai.ContainsKey(floor) Then
                floorNumber = ExcelData.Floor_Dictionary_Kai(floor)
                Return (True)
            End If
        End If

        Return (False)

    End Function

#End Region

    ''' <summary>ゲージの表示更新</summary>
    ''' <param name="text"></param>
    ''' <param name="value"></param>
    ''' <param name="st"></param>
    ''' <remarks></remarks>
    Private Sub DecGuage(ByVal text As String, ByVal value As Integer, ByRef st As DateTime)

        ' Updates the label and bar on every call, but calls DoEvents at most once per three
        ' seconds measured from st. st is ByRef, so the caller's timestamp moves forward. For
        ' example, with st at 0 s, a call at 2 s only repaints, while a call at 4 s also pumps
        ' messages and resets st to 4 s.
        GuageLbl2.Text = text
        GuageLbl2.Refresh()

        ' A value outside Minimum..Maximum is skipped rather than assigned, because
        ' ProgressBar.Value throws on out-of-range values. This can happen when a row is counted
        ' by both the RC and the S updater and the count runs past the predicted row total.
        If value >= Guage.Minimum And value <= Guage.Maximum Then
            Guage.Value = value
        End If
        Guage.Refresh()
        If DateTime.Compare(Now, DateAdd(DateInterval.Second, 3, st)) > 0 Then
            Application.DoEvents()
            st = Now
        End If

    End Sub

End Class
End Namespace
