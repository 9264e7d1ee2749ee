' Updates a workbook in place from a modal progress form. On first activation the form checks that
' the workbook path can be written and loads it with C1XLBook. It then reads two lookup sheets
' into Cache, walks further sheets row by row through row-update routines, and saves the book back
' to the same path. Sheets are found by exact name and columns by exact heading text, and the
' heading-to-column maps are stored in Cache dictionaries that SetCellValue and the row routines
' are given. Each scan ends after a run of blank cells rather than at a fixed size, and problems
' go either to ReportWriter.Lines or to a message box. The form's Tag holds the run state: it lets
' the work run only once in Form1_Activated and controls whether Form1_FormClosing lets the form
' close.
Imports System.IO
Imports C1.C1Excel

Namespace App.Resources
Partial Public Class ImportForm

    ''' <summary>
    ''' Runs the whole import on the first activation only. Form1_Load leaves the start marker in
    ''' Tag, and the first thing done here is to swap it for a busy marker. Later Activated events,
    ''' which DoEvents calls and message boxes can raise during the run, then skip the body instead
    ''' of starting a second run.
    ''' </summary>
    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Only the marker written by Form1_Load passes this test. The busy marker and the empty
        ' string set at the end both skip the body.
        If Me.Tag.ToString() = StringTable.DecodeAt15434Len8() Then
            ' BringToFront and Refresh get the form painted before the long synchronous work below
            ' holds the UI thread.
            Me.BringToFront()

            Me.Refresh()

            ' Tag must change before UpdateRawData reaches its first DoEvents call. While Tag
            ' holds this busy value, Form1_FormClosing keeps cancelling every close request.
            Me.Tag = StringTable.DecodeAt6952Len8()

            Me.Text = AppSettings.AppTitle

            ' Clears progress and label text left over from the form's set-up, so the run starts
            ' from an empty gauge.
            ProgressGauge.Minimum = 0
            ProgressGauge.Value = 0
            ProgressGauge.Maximum = 0
            StatusLabel.Text = ""
            DetailLabel.Text = ""

            ' DialogResult starts as OK and drops to Abort only when UpdateRawData returns False.
            ' A run that skipped its updates because the maintenance sheet was missing therefore
            ' still ends as OK.
            Me.DialogResult = DialogResult.OK
            If UpdateRawData() = False Then
                Me.DialogResult = DialogResult.Abort
            End If

            Me.DetailLabel.Text = ""
            Me.StatusLabel.Text = ""

            ' Emptying Tag is what lets the Close call below get past Form1_FormClosing. If Close
            ' came before this line, the close would be cancelled and the form would stay open.
            Me.Tag = ""

            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Cancels every close attempt, whether from the user or from code, until Form1_Activated has
    ''' set Tag to the empty string at the end of the run. The user therefore cannot close the form
    ''' while the workbook is half processed.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.Tag IsNot "" Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Prepares the form before it is shown. It sets the start marker that Form1_Activated waits
    ''' for, blanks the labels and empties the gauge. It also presets DialogResult to Abort, so
    ''' Abort is the result unless the run in Form1_Activated sets OK.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Tag = StringTable.DecodeAt15434Len8()

        StatusLabel.Text = ""
        ProgressGauge.Minimum = 0
        ProgressGauge.Value = 0
        ProgressGauge.Maximum = 0

        ProgressGauge.Style = ProgressBarStyle.Blocks

        Me.DetailLabel.Text = ""

        ' The detail label stays hidden until a sheet routine has something to show in it.
        Me.DetailLabel.Visible = False

        Me.DialogResult = DialogResult.Abort
    End Sub

    ''' <summary>
    ''' Loads the workbook, runs the sheet updates in a fixed order, and saves the book back to the
    ''' same path. False comes from a failed write probe or a load, update or save error. A missing maintenance sheet skips the
    ''' updates and the save, but the result is still True.
    ''' </summary>
    Private Function UpdateRawData() As Boolean
        ' RetVal is set True only at the very end, after the book has been disposed, so every
        ' early Return reports False.
        Dim RetVal As Boolean = False

        ' The book is created outside the Try, so both the write-probe failure path and the outer
        ' Catch can dispose of it.
        Dim Xbook As New C1XLBook
        Try

            ' Opening the file for writing and closing it at once checks, before any work is done,
            ' that the file can be written. A file locked by another program or not writable
            ' throws here, and the user hears of it now instead of when Save fails after all the
            ' processing.
            Try
                Dim fs As FileStream = File.OpenWrite(AppSettings.Comment)

                fs.Close()
                fs.Dispose()
            Catch Ex As Exception
                ' This failure path disposes of the book itself and returns False, so neither the
                ' outer Catch nor the final RetVal = True runs.
                MessageBox.Show(StringTable.ReadStringAt13306Length94(), StringTable.DecodeAt8952Len6(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Xbook.Dispose()
                RetVal = False
                Return RetVal
            End Try

            'Read Excel File
            StatusLabel.Visible = True
            ' Each status change is followed by Refresh and DoEvents because the whole import runs
            ' on the UI thread. Without them the labels would not repaint until the run ended.
            StatusLabel.Text = StringTable.ReadSegment14466()
            StatusLabel.Refresh()
            Application.DoEvents()

            ' The book is loaded with False as the second argument. GetSheet and GetOtherSheet
            ' then call Load on each sheet they pick before its cells are used.
            Xbook.Load(AppSettings.Comment, False)

            StatusLabel.Text = StringTable.ReadSegment17190()
            StatusLabel.Refresh()
            Application.DoEvents()

            ' UpdateMaintenance returns False only when its sheet is absent. In that case none of
            ' the later routines run and the file is not saved, yet this method still returns
            ' True. The later calls run in this fixed order, and their own return values are not
            ' checked: each reports its own problems to ReportWriter.Lines or a message box.
            If UpdateMaintenance(Xbook) = True Then
                UpdateItemDescMaster(Xbook)

                DetailLabel.Visible = True
                DetailLabel.Text = StringTable.ReadSegment14164()
                DetailLabel.Refresh()
                Application.DoEvents()

                ' The master sheet is processed after both lookup sheets have been read into
                ' Cache.
                UpdateMaster(Xbook)

                DetailLabel.Visible = True
                DetailLabel.Text = StringTable.ReadStringAt13798Length20()
                DetailLabel.Refresh()
                Application.DoEvents()

                UpdateReorderGroups(Xbook)
                UpdateMEEdits(Xbook)
                ' GetOtherSheet calls Load on every sheet except the two already loaded for
                ' UpdateMaster and UpdateReorderGroups, before Save writes the book back.
                GetOtherSheet(Xbook)

                DetailLabel.Text = StringTable.ReadSegment13592()
                DetailLabel.Refresh()
                Application.DoEvents()

                'Save Excel File
                Xbook.Save(AppSettings.Comment)

            End If

            ' The book is disposed both here on the success path and in the Catch, since it is not
            ' held in a Using block.
            Xbook.Dispose()

        Catch ex As Exception
            ' This Catch receives any exception from Load, from Save, or from a sheet routine that
            ' its own handler did not catch. The message is shown, the book disposed, and False
            ' returned, so Form1_Activated sets Abort.
            Xbook.Dispose()
            MessageBox.Show(ex.Message)
            RetVal = False
            Return RetVal
        End Try
        RetVal = True
        Return RetVal
    End Function

    ''' <summary>
    ''' Reads the maintenance sheet into Cache. From row index 2 downward, column 1 holds a code and
    ''' column 2 a description. Each row whose code parses as an Integer and that has a description
    ''' cell is passed to Cache.AddMaintenanceItem. The method returns False only when the sheet is
    ''' absent, which makes UpdateRawData skip every later step; an exception during the scan is
    ''' shown and True is still returned.
    ''' </summary>
    Private Function UpdateMaintenance(ByRef xbook As C1XLBook) As Boolean
        Dim StartSKUCol As Integer
        Dim MaxBlank As Integer
        Dim ItemCount As Integer
        Dim intval As Integer
        Dim ItemCode As String
        Dim RetVal As Boolean = False
        Dim row As Integer
        Dim xlsht As XLSheet = Nothing
        Dim ItemDescription As String = ""
        ItemCode = ""

        Try
            ' GetSheet also loads the sheet's cells. Nothing means no sheet bears exactly this
            ' name.
            xlsht = GetSheet(xbook, StringTable.ReadSegment888())
            If xlsht Is Nothing Then
                ReportWriter.Lines.Add(StringTable.ReadSegment13176())
                Return RetVal
            End If

            ' Column 1 is the code column and the description sits one column to its right. The
            ' scan starts at row index 2, below the headings.
            StartSKUCol = 1
            row = 2
            MaxBlank = 0
            ItemCount = 1

            ' The loop has no fixed end; it stops once MaxBlank exceeds 2. A non-empty code resets
            ' the count, so three blank code cells in a row end the scan. For example, codes in
            ' rows 2 to 5, blanks in rows 6 and 7, a code in row 8 and blanks in rows 9 to 11 read
            ' all five codes and stop at row 11.
            Do
                If xlsht(row, StartSKUCol).Text Is Nothing Then
                    MaxBlank += 1
                Else
                    ItemDescription = xlsht(row, StartSKUCol).Text.ToString()
                    If ItemDescription = "" Then
                        MaxBlank += 1
                    Else
                        ' The code text is saved before ItemDescription is reused for the column 2
                        ' text. MaxBlank is reset even when the description is missing or the code
                        ' is not numeric, so such rows still count as filled.
                        ItemCode = ItemDescription
                        MaxBlank = 0

                        If xlsht(row, StartSKUCol + 1).Text IsNot Nothing Then
                            ItemDescription = xlsht(row, StartSKUCol + 1).Text.ToString()

                            ' A code that is not numeric is skipped without a report line, and
                            ' only rows actually added advance ItemCount.
                            If Integer.TryParse(ItemCode, intval) Then
                                Cache.AddMaintenanceItem(ItemDescription, intval)
                                ItemCount += 1
                            End If
                        End If
                    End If
                End If
                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

        Catch ex As Exception
            ' An exception, including one thrown by Cache.AddMaintenanceItem, ends the scan early
            ' and is only shown. True is still returned below, so the rest of the update chain
            ' runs.
            MessageBox.Show(ex.Message)
        End Try

        RetVal = True
        Return RetVal
    End Function

    ''' <summary>
    ''' Fills Cache.ItemDescMaster from two code/description column pairs on one sheet: columns 1
    ''' and 2 first, then columns 10 and 11. Each pair is scanned from row index 2 until three blank
    ''' code cells in a row. Each Integer code is added with its description text as the first
    ''' argument and the code as the second. The second pair also pushes Cache.ItemDesMinus
    ''' downward. A missing sheet is reported and returns False, and UpdateRawData carries on
    ''' regardless.
    ''' </summary>
    Private Function UpdateItemDescMaster(ByRef xbook As C1XLBook) As Boolean
        Dim StartSKUCol As Integer
        Dim MaxBlank As Integer
        Dim intval As Integer
        Dim ItemCode As String
        Dim RetVal As Boolean = False
        Dim row As Integer
        Dim xlsht As XLSheet = Nothing
        Dim ItemType As String = ""
        ItemCode = ""

        Try
            xlsht = GetSheet(xbook, StringTable.ReadStringAt7502Length8())
            If xlsht Is Nothing Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt12562Length50())
                Return RetVal
            End If

            StartSKUCol = 1
            row = 2
            MaxBlank = 0

            Do
                ' Blank handling is the same as in UpdateMaintenance: a missing or empty code cell
                ' counts toward the three-blank stop, and any other text resets the count.
                If xlsht(row, StartSKUCol).Text Is Nothing Then
                    MaxBlank += 1
                Else
                    ItemType = xlsht(row, StartSKUCol).Text.ToString()
                    If ItemType = "" Then
                        MaxBlank += 1
                    Else
                        ItemCode = ItemType
                        MaxBlank = 0

                        If xlsht(row, StartSKUCol + 1).Text IsNot Nothing Then
                            ItemType = xlsht(row, StartSKUCol + 1).Text.ToString()

                            ' Only numeric codes with a description cell are added; anything else
                            ' is skipped without a report line.
                            If Integer.TryParse(ItemCode, intval) Then
                                Cache.ItemDescMaster.Add(ItemType, intval)
                            End If
                        End If
                    End If
                End If
                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

            ' MaxBlank was reset to 0 when the first loop exited, so the second column pair gets
            ' its own fresh allowance of three blank cells.
            StartSKUCol = 10
            row = 2

            Do
                If xlsht(row, StartSKUCol).Text Is Nothing Then
                    MaxBlank += 1
                Else
                    ItemType = xlsht(row, StartSKUCol).Text.ToString()
                    If ItemType = "" Then
                        MaxBlank += 1
                    Else
                        ItemCode = ItemType
                        MaxBlank = 0

                        If xlsht(row, StartSKUCol + 1).Text IsNot Nothing Then
                            ItemType = xlsht(row, StartSKUCol + 1).Text.ToString()

                            If Integer.TryParse(ItemCode, intval) Then
                                Cache.ItemDescMaster.Add(ItemType, intval)
                                ' ItemDesMinus drops by at least one for every row added here, and
                                ' it follows any code lower than that. Starting from -5, a code of
                                ' 7 gives Min(-6, 7) = -6, while a code of -20 gives -20. It can
                                ' only decrease.
                                Cache.ItemDesMinus = Math.Min(Cache.ItemDesMinus - 1, intval)
                            End If
                        End If
                    End If
                End If
                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

        Catch ex As Exception
            ' An exception stops both scans where they are. Entries already added stay in
            ' Cache.ItemDescMaster.
            MessageBox.Show(ex.Message)
        End Try

        RetVal = True
        Return RetVal
    End Function

    ''' <summary>
    ''' Processes the master sheet in three passes. First it scans header row index 1 from left to
    ''' right. It records the positions of known headings in Cache.MasterColumns, and from the row
    ''' two below it records sub-headings that can also register value and total columns. Second, it
    ''' counts data rows to size the gauge. Third, from row index 4, it resolves each row's item
    ''' code to a section, reads the pack and supplier cells, swaps in a cached description when one
    ''' exists, and hands the row to UpdateMasterRow and UpdateMasterRowTotals.
    ''' </summary>
    Private Function UpdateMaster(ByRef xbook As C1XLBook) As Boolean
        Dim SectionIndex As Integer
        Dim col As Integer
        Dim MaxRows As Integer
        Dim MaxBlank As Integer
        Dim itemCodeINT As Integer
        Dim ItemCode As String
        Dim ItemCodeCol As Integer
        Dim ItemPack As String
        Dim SupplierCode As String
        Dim ItemDescription As String
        Dim ItemDescCol As Integer
        Dim row As Integer
        Dim xlsht As XLSheet
        Dim lastdate As DateTime
        Dim Aword As String
        Dim RetVal As Boolean = False

        xlsht = Nothing
        Aword = ""
        lastdate = Now()

        Try
            ' GetSheet returns Nothing when no sheet has this exact name, and the method then
            ' reports it and returns False.
            xlsht = GetSheet(xbook, StringTable.ReadStringAt10Length2())
            If xlsht Is Nothing Then
                ReportWriter.Lines.Add(StringTable.ReadSegment11864())
                Return RetVal
            End If

            'Find Rawdata Column
            ItemDescCol = -1
            ' -1 marks a required column as not found. Both the description and code columns must
            ' be found before any data row is read.
            ItemCodeCol = -1
            col = 1
            row = 1
            MaxBlank = 0

            ' In the header scan, a cell with no value counts as blank, and so does an empty-text
            ' cell with a white background. An empty cell with any other fill neither counts nor
            ' resets the count, so a shaded gap does not end the scan. Any text resets the count,
            ' so five blank header cells in a row (MaxBlank > 4) end the scan.
            Do
                If xlsht(row, col).Value Is Nothing Then
                    MaxBlank += 1
                Else
                    Aword = xlsht(row, col).Value.ToString()

                    If Aword = "" Then
                        If xlsht(row, col).Style.BackColor = Color.White Then
                            MaxBlank += 1
                        End If
                    Else
                        MaxBlank = 0

                        ' Headings are matched by exact text. The description and code columns are
                        ' also kept in local variables for the row loops; the other recognised
                        ' headings are only stored in Cache.MasterColumns. AddColumn keeps the
                        ' first position stored under a heading, so a position already in the
                        ' dictionary is not replaced.
                        If Aword = StringTable.ReadStringAt2718Length4() Then
                            ItemDescCol = col
                            AddColumn(Aword, StringTable.ReadStringAt2718Length4(), col, Cache.MasterColumns)
                        ElseIf Aword = StringTable.ReadStringAt2252Length18() Then
                            ItemCodeCol = col
                            AddColumn(Aword, StringTable.ReadStringAt2252Length18(), col, Cache.MasterColumns)
                        ElseIf Aword = StringTable.ReadSegment11136() Then
                            AddColumn(Aword, StringTable.ReadSegment11136(), col, Cache.MasterColumns)
                        ElseIf Aword = StringTable.ReadStringAt10836Length20() Then
                            AddColumn(Aword, StringTable.ReadStringAt10836Length20(), col, Cache.MasterColumns)
                        ElseIf Aword = StringTable.ReadSegment13296() Then
                            AddColumn(Aword, StringTable.ReadSegment13296(), col, Cache.MasterColumns)
                        ElseIf Aword = StringTable.ReadSegment806() Then
                            AddColumn(Aword, StringTable.ReadSegment806(), col, Cache.MasterColumns)
                        End If

                        ' Sub-heading check two rows below the header. When that cell matches the
                        ' ReadStringAt9886Length28 text and the cell to its right has a value, the
                        ' right-hand text is registered against the current column col, not col +
                        ' 1. The same text is offered to AddMasterValueColumns and
                        ' AddMasterTotalColumns, which store it only if it is one of their listed
                        ' names.
                        If xlsht(row + 2, col).Value IsNot Nothing Then
                            Aword = xlsht(row + 2, col).Value.ToString()
                            If Aword = StringTable.ReadStringAt9886Length28() AndAlso xlsht(row + 2, col + 1).Value IsNot Nothing Then
                                Aword = xlsht(row + 2, col + 1).Value.ToString()
                                If Aword = StringTable.ReadStringAt9578Length24() Then
                                    AddColumn(Aword, StringTable.ReadStringAt9578Length24(), col, Cache.MasterColumns)
                                ElseIf Aword = StringTable.ReadStringAt9326Length24() Then
                                    AddColumn(Aword, StringTable.ReadStringAt9326Length24(), col, Cache.MasterColumns)
                                End If
                                AddMasterValueColumns(Aword, col)
                                AddMasterTotalColumns(Aword, col)
                            End If
                        End If
                    End If
                End If
                ' Five blank header cells in a row end the header scan; after it, col is no longer
                ' used.
                If MaxBlank > 4 Then
                    MaxBlank = 0
                    Exit Do
                End If
                col += 1
            Loop

            ' Without both key columns no row can be identified, so the method reports the missing
            ' one and stops. When both are absent, this first check returns before the second, so
            ' only one report line is written.
            If ItemDescCol < 0 Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt9088Length42())
                Return RetVal
            End If
            If ItemCodeCol < 0 Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt2240Length56())
                Return RetVal
            End If

            ' Counting pass. row is still the header row index 1, so counting starts there.
            ' MaxBlank is not reset inside this loop, so the loop ends at the third row that lacks
            ' either key cell, whether or not those rows are next to each other.
            MaxRows = 0

            Do
                If (xlsht(row, ItemDescCol).Value Is Nothing) _
                Or (xlsht(row, ItemCodeCol).Value Is Nothing) Then
                    MaxBlank += 1
                Else
                    MaxRows += 1
                End If

                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

            'Set Guage
            ProgressGauge.Minimum = 0
            ProgressGauge.Value = 0
            ' The gauge maximum is the number of rows counted. MaxRows is then zeroed and passed
            ' with each row to the row routines.
            ProgressGauge.Maximum = MaxRows
            ProgressGauge.Style = ProgressBarStyle.Blocks
            MaxRows = 0

            DetailLabel.Visible = True
            ' The detail label is shown before the row loop because the row loop itself does not
            ' touch the label.
            DetailLabel.Text = StringTable.ReadSegment14164()
            DetailLabel.Refresh()

            ' lastdate is taken fresh just before the row loop and handed to each row call.
            lastdate = Now

            'READ Rawdata
            row = 4
            ' Data rows start at index 4, below the header row (index 1) and the sub-heading row
            ' (index 3). As in the counting pass, the third row missing a key cell ends the loop.
            MaxBlank = 0
            Do
                If (xlsht(row, ItemDescCol).Value Is Nothing) _
                Or (xlsht(row, ItemCodeCol).Value Is Nothing) Then
                    MaxBlank += 1
                Else

                    ' Description and code are read as text. The description may be overridden
                    ' further down from the cache.
                    ItemDescription = xlsht(row, ItemDescCol).Value.ToString()
                    ItemCode = xlsht(row, ItemCodeCol).Value.ToString()

                    ' GetSection may replace ItemCode with the code string held in
                    ' Cache.SectionCodes, and it sets SectionIndex. A non-numeric code or an
                    ' unknown section adds a report line naming row + 1, the one-based row number,
                    ' since the sheet indexer counts from zero. The row is still passed to the
                    ' update calls below.
                    If Integer.TryParse(ItemCode, itemCodeINT) Then
                        If Not GetSection(itemCodeINT, ItemCode, SectionIndex) Then
                            ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt876Length40(), row + 1))
                        End If
                    Else
                        ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt876Length40(), row + 1))
                    End If

                    ' Pack and supplier come from sub-heading columns found in the header scan.
                    ' When the column was never found or the cell is empty, an empty string is
                    ' used, and that empty string still takes part in the description key.
                    If Cache.MasterColumns.ContainsKey(StringTable.ReadStringAt9578Length24()) AndAlso xlsht(row, Cache.MasterColumns(StringTable.ReadStringAt9578Length24())).Value IsNot Nothing Then
                        ItemPack = xlsht(row, Cache.MasterColumns(StringTable.ReadStringAt9578Length24())).Value.ToString()
                    Else
                        ItemPack = ""
                    End If

                    If Cache.MasterColumns.ContainsKey(StringTable.ReadStringAt9326Length24()) AndAlso xlsht(row, Cache.MasterColumns(StringTable.ReadStringAt9326Length24())).Value IsNot Nothing Then
                        SupplierCode = xlsht(row, Cache.MasterColumns(StringTable.ReadStringAt9326Length24())).Value.ToString()
                    Else
                        SupplierCode = ""
                    End If

                    ' The key is built from code, pack and supplier with the same format string
                    ' that SetDescriptionCell uses. A hit replaces the text read from the sheet; a
                    ' miss keeps it.
                    If Cache.ItemDescMasterItems.ContainsKey(String.Format(StringTable.DecodeAt8028Len22(), ItemCode, ItemPack, SupplierCode)) Then
                        ItemDescription = Cache.ItemDescMasterItems(String.Format(StringTable.DecodeAt8028Len22(), ItemCode, ItemPack, SupplierCode))
                    End If

                    'Update the Masters
                    UpdateMasterRow(xlsht, MaxRows, lastdate, ItemCode, ItemDescription, row, ItemDescCol, SectionIndex, ItemPack, SupplierCode)
                    ' Both routines receive the same row inputs, and UpdateMasterRow runs first.
                    UpdateMasterRowTotals(xlsht, MaxRows, lastdate, ItemCode, ItemDescription, row, ItemDescCol, SectionIndex, ItemPack, SupplierCode)
                End If
                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

        Catch ex As Exception
            ' An exception on any row ends the whole sheet. The message is shown, and True is
            ' still returned, so later sheets are processed.
            MessageBox.Show(ex.Message)
        End Try
        RetVal = True
        Return RetVal
    End Function

    ''' <summary>
    ''' Offers one sub-heading to Cache.MasterValueColumns under each listed name. AddColumn stores
    ''' it only where the name equals ColName and is not yet a key, so each call adds at most one
    ''' entry, and this list acts as the set of accepted value-column names. To accept another value
    ''' column, add one more line here.
    ''' </summary>
    Private Sub AddMasterValueColumns(ByVal ColName As String, ByVal col As Integer)
        AddColumn(ColName, StringTable.ReadStringAt7312Length34(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt6904Length48(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt5428Length56(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt3658Length62(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt5036Length70(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt3926Length40(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt15222Length48(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt3236Length40(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt2746Length48(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt2356Length40(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt1830Length48(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt8446Length40(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt930Length48(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt392Length48(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt18926Length62(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt18386Length28(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt18136Length40(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt17784Length40(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt9834Length50(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt16928Length58(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt16208Length34(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt15930Length42(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt15472Length34(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt8958Length42(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt14790Length46(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt14506Length46(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt14258Length50(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt13620Length58(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment12942(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment11996(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment11422(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment11012(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment10640(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment9720(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment9278(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment8902(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment8506(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment18754(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment7834(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment7248(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment6594(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment6146(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment5824(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment5228(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment4370(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment3734(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment3432(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment2994(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment5948(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment2302(), col, Cache.MasterValueColumns)
        AddColumn(ColName, StringTable.ReadSegment1670(), col, Cache.MasterValueColumns)
    End Sub

    ''' <summary>
    ''' Same whitelist mechanism as AddMasterValueColumns, but for Cache.MasterTotalColumns. A
    ''' sub-heading that appears in both lists is registered in both dictionaries against the same
    ''' column.
    ''' </summary>
    Private Sub AddMasterTotalColumns(ByVal ColName As String, ByVal col As Integer)
        AddColumn(ColName, StringTable.ReadStringAt1158Length18(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt980Length18(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt830Length26(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt500Length26(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt278Length12(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt164Length12(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt18912Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt18740Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt18632Length12(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt18594Length12(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt18416Length12(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt18338Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt18176Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt18084Length12(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt17974Length20(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt17754Length20(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt17444Length28(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt11062Length28(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt17008Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt16832Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt16676Length16(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt16448Length16(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt7820Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt16118Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt15972Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt16872Length16(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt15578Length16(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt15458Length14(), col, Cache.MasterTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt1056Length4(), col, Cache.MasterTotalColumns)
    End Sub

    ''' <summary>
    ''' Maps a period name, by exact text, to the matching Period1 to Period12 field of the
    ''' section's MasterData.Values. A name outside the twelve returns the empty string. Index is
    ''' used directly on ProjectState.SectionArray, so it must be a valid section index.
    ''' </summary>
    Private Function GetMasterValue(ByVal Index As Integer, ByVal Period As String) As String
        Dim RetVal As String = ""
        If Period = StringTable.DecodeAt14916Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period1
        ElseIf Period = StringTable.DecodeAt2720Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period2
        ElseIf Period = StringTable.DecodeAt14920Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period3
        ElseIf Period = StringTable.DecodeAt14888Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period4
        ElseIf Period = StringTable.DecodeAt14868Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period5
        ElseIf Period = StringTable.DecodeAt14858Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period6
        ElseIf Period = StringTable.DecodeAt14836Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period7
        ElseIf Period = StringTable.DecodeAt7612Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period8
        ElseIf Period = StringTable.DecodeAt14712Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period9
        ElseIf Period = StringTable.DecodeAt14664Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period10
        ElseIf Period = StringTable.DecodeAt14642Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period11
        ElseIf Period = StringTable.DecodeAt14598Len6() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.Values.Period12
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Calls GetItemColComparer first. When Period contains one of its keys, that comparer string
    ''' is returned in place of any stored total, and Suffix is not used. Only when no key matches
    ''' is the period mapped to MasterData.Totals.Period1 to Period12, with the empty string when
    ''' nothing matches.
    ''' </summary>
    Private Function GetMasterTotal(ByVal Index As Integer, ByVal Period As String) As String
        Dim RetVal As String = ""
        Dim Suffix As String = ""
        RetVal = GetItemColComparer(Period, Suffix)
        If RetVal = "" Then
            If Period = StringTable.DecodeAt14916Len4() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period1
            ElseIf Period = StringTable.DecodeAt2720Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period2
            ElseIf Period = StringTable.DecodeAt14920Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period3
            ElseIf Period = StringTable.DecodeAt14888Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period4
            ElseIf Period = StringTable.DecodeAt14868Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period5
            ElseIf Period = StringTable.DecodeAt14858Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period6
            ElseIf Period = StringTable.DecodeAt14836Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period7
            ElseIf Period = StringTable.DecodeAt7612Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period8
            ElseIf Period = StringTable.DecodeAt14712Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period9
            ElseIf Period = StringTable.DecodeAt14664Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period10
            ElseIf Period = StringTable.DecodeAt14642Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period11
            ElseIf Period = StringTable.DecodeAt14598Len6() Then
                RetVal = ProjectState.SectionArray(Index).MasterData.Totals.Period12
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Same twelve-way mapping onto MasterData.AltTotals, but it tests a different set of
    ''' StringTable entries from GetMasterValue and GetMasterTotal, and it does not consult
    ''' GetItemColComparer.
    ''' </summary>
    Private Function GetMasterAltTotal(ByVal Index As Integer, ByVal Period As String) As String
        Dim RetVal As String = ""
        If Period = StringTable.DecodeAt786Len2() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period1
        ElseIf Period = StringTable.DecodeAt2722Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period2
        ElseIf Period = StringTable.DecodeAt14490Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period3
        ElseIf Period = StringTable.DecodeAt14462Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period4
        ElseIf Period = StringTable.DecodeAt14434Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period5
        ElseIf Period = StringTable.DecodeAt6676Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period6
        ElseIf Period = StringTable.DecodeAt12078Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period7
        ElseIf Period = StringTable.DecodeAt784Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period8
        ElseIf Period = StringTable.DecodeAt4186Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period9
        ElseIf Period = StringTable.DecodeAt338Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period10
        ElseIf Period = StringTable.DecodeAt11612Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period11
        ElseIf Period = StringTable.DecodeAt14030Len4() Then
            RetVal = ProjectState.SectionArray(Index).MasterData.AltTotals.Period12
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Applies the same three passes as UpdateMaster to the sheet named by ReadStringAt2300Length2,
    ''' storing positions in Cache.GroupColumns. In addition it recognises second pack and second
    ''' supplier sub-headings and builds a five-part description key for Cache.GroupDescriptions.
    ''' Each row goes to UpdateGroupRow and UpdateGroupRowTotals. Value and total columns go to
    ''' Cache.GroupValueColumns and Cache.GroupTotalColumns.
    ''' </summary>
    Private Function UpdateReorderGroups(ByRef xbook As C1XLBook) As Boolean
        Dim SectionIndex As Integer
        Dim col As Integer
        Dim MaxRows As Integer
        Dim MaxBlank As Integer
        Dim itemCodeINT As Integer
        Dim ItemCode As String
        Dim ItemCodeCol As Integer
        Dim ItemPack2 As String
        Dim SupplierCode2 As String
        Dim ItemPack As String
        Dim SupplierCode As String
        Dim ItemDescription As String
        Dim ItemDescCol As Integer
        Dim row As Integer
        Dim xlsht As XLSheet
        Dim lastdate As DateTime
        Dim Aword As String
        Dim RetVal As Boolean = False

        xlsht = Nothing
        Aword = ""
        lastdate = Now()

        Try
            xlsht = GetSheet(xbook, StringTable.ReadStringAt2300Length2())
            If xlsht Is Nothing Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt13888Length44())
                Return RetVal
            End If

            'Find Rawdata Column
            ItemDescCol = -1
            ItemCodeCol = -1
            col = 1
            row = 1
            MaxBlank = 0

            ' Header scan with the same blank rules as UpdateMaster: a white empty cell or a cell
            ' with no value counts as blank, a shaded empty cell is neutral, and five blanks in a
            ' row end the scan.
            Do
                If xlsht(row, col).Value Is Nothing Then
                    MaxBlank += 1
                Else
                    Aword = xlsht(row, col).Value.ToString()

                    If Aword = "" Then
                        If xlsht(row, col).Style.BackColor = Color.White Then
                            MaxBlank += 1
                        End If
                    Else
                        MaxBlank = 0

                        ' The first two headings and one further heading are the same as on the
                        ' master sheet; the other three recognised headings differ.
                        If Aword = StringTable.ReadStringAt2718Length4() Then
                            ItemDescCol = col
                            AddColumn(Aword, StringTable.ReadStringAt2718Length4(), col, Cache.GroupColumns)
                        ElseIf Aword = StringTable.ReadStringAt2252Length18() Then
                            ItemCodeCol = col
                            AddColumn(Aword, StringTable.ReadStringAt2252Length18(), col, Cache.GroupColumns)
                        ElseIf Aword = StringTable.ReadStringAt13422Length36() Then
                            AddColumn(Aword, StringTable.ReadStringAt13422Length36(), col, Cache.GroupColumns)
                        ElseIf Aword = StringTable.ReadStringAt10836Length20() Then
                            AddColumn(Aword, StringTable.ReadStringAt10836Length20(), col, Cache.GroupColumns)
                        ElseIf Aword = StringTable.ReadStringAt13012Length2() Then
                            AddColumn(Aword, StringTable.ReadStringAt13012Length2(), col, Cache.GroupColumns)
                        ElseIf Aword = StringTable.ReadStringAt13006Length6() Then
                            AddColumn(Aword, StringTable.ReadStringAt13006Length6(), col, Cache.GroupColumns)
                        End If

                        ' The sub-heading row two below the header accepts four names here: the
                        ' two pack and supplier names of the master sheet plus a second pack and a
                        ' second supplier. Each is registered against the current column.
                        If xlsht(row + 2, col).Value IsNot Nothing Then
                            Aword = xlsht(row + 2, col).Value.ToString()
                            If Aword = StringTable.ReadStringAt9886Length28() AndAlso xlsht(row + 2, col + 1).Value IsNot Nothing Then
                                Aword = xlsht(row + 2, col + 1).Value.ToString()
                                If Aword = StringTable.ReadStringAt9578Length24() Then
                                    AddColumn(Aword, StringTable.ReadStringAt9578Length24(), col, Cache.GroupColumns)
                                ElseIf Aword = StringTable.ReadStringAt9326Length24() Then
                                    AddColumn(Aword, StringTable.ReadStringAt9326Length24(), col, Cache.GroupColumns)
                                ElseIf Aword = StringTable.ReadStringAt12792Length20() Then
                                    AddColumn(Aword, StringTable.ReadStringAt12792Length20(), col, Cache.GroupColumns)
                                ElseIf Aword = StringTable.ReadStringAt12694Length20() Then
                                    AddColumn(Aword, StringTable.ReadStringAt12694Length20(), col, Cache.GroupColumns)
                                End If
                                AddGroupValueColumns(Aword, col)
                                AddGroupTotalColumns(Aword, col)
                            End If
                        End If
                    End If
                End If
                If MaxBlank > 4 Then
                    MaxBlank = 0
                    Exit Do
                End If
                col += 1
            Loop

            ' A missing description or code column stops the sheet with a single report line,
            ' exactly as on the master sheet.
            If ItemDescCol < 0 Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt9088Length42())
                Return RetVal
            End If
            If ItemCodeCol < 0 Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt2240Length56())
                Return RetVal
            End If

            ' Counting starts at row index 1, and the third row missing a key cell anywhere in the
            ' sheet ends the count. It only sizes the gauge.
            MaxRows = 0

            Do
                If (xlsht(row, ItemDescCol).Value Is Nothing) _
                Or (xlsht(row, ItemCodeCol).Value Is Nothing) Then
                    MaxBlank += 1
                Else
                    MaxRows += 1
                End If

                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

            'Set Guage
            ProgressGauge.Minimum = 0
            ProgressGauge.Value = 0
            ProgressGauge.Maximum = MaxRows
            ProgressGauge.Style = ProgressBarStyle.Blocks
            MaxRows = 0

            DetailLabel.Visible = True
            ' This detail text is the same one UpdateRawData shows just before calling this
            ' method.
            DetailLabel.Text = StringTable.ReadStringAt13798Length20()
            DetailLabel.Refresh()

            lastdate = Now

            'READ Rawdata
            row = 4
            MaxBlank = 0
            ' Data rows from index 4 onward. Rows missing a key cell are skipped, and the third
            ' such row ends the sheet.
            Do
                If (xlsht(row, ItemDescCol).Value Is Nothing) _
                Or (xlsht(row, ItemCodeCol).Value Is Nothing) Then
                    MaxBlank += 1
                Else

                    ItemDescription = xlsht(row, ItemDescCol).Value.ToString()
                    ItemCode = xlsht(row, ItemCodeCol).Value.ToString()

                    ' A failed numeric parse or section lookup is reported with the one-based row
                    ' number, and the row is still updated.
                    If Integer.TryParse(ItemCode, itemCodeINT) Then
                        If Not GetSection(itemCodeINT, ItemCode, SectionIndex) Then
                            ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt876Length40(), row + 1))
                        End If
                    Else
                        ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt876Length40(), row + 1))
                    End If

                    ' Each of the four sub-heading cells falls back to the empty string when its
                    ' column was not found or the cell is blank.
                    If Cache.GroupColumns.ContainsKey(StringTable.ReadStringAt9578Length24()) AndAlso xlsht(row, Cache.GroupColumns(StringTable.ReadStringAt9578Length24())).Value IsNot Nothing Then
                        ItemPack = xlsht(row, Cache.GroupColumns(StringTable.ReadStringAt9578Length24())).Value.ToString()
                    Else
                        ItemPack = ""
                    End If

                    If Cache.GroupColumns.ContainsKey(StringTable.ReadStringAt12792Length20()) AndAlso xlsht(row, Cache.GroupColumns(StringTable.ReadStringAt12792Length20())).Value IsNot Nothing Then
                        ItemPack2 = xlsht(row, Cache.GroupColumns(StringTable.ReadStringAt12792Length20())).Value.ToString()
                    Else
                        ItemPack2 = ""
                    End If

                    If Cache.GroupColumns.ContainsKey(StringTable.ReadStringAt9326Length24()) AndAlso xlsht(row, Cache.GroupColumns(StringTable.ReadStringAt9326Length24())).Value IsNot Nothing Then
                        SupplierCode = xlsht(row, Cache.GroupColumns(StringTable.ReadStringAt9326Length24())).Value.ToString()
                    Else
                        SupplierCode = ""
                    End If

                    If Cache.GroupColumns.ContainsKey(StringTable.ReadStringAt12694Length20()) AndAlso xlsht(row, Cache.GroupColumns(StringTable.ReadStringAt12694Length20())).Value IsNot Nothing Then
                        SupplierCode2 = xlsht(row, Cache.GroupColumns(StringTable.ReadStringAt12694Length20())).Value.ToString()
                    Else
                        SupplierCode2 = ""
                    End If

                    ' The key has five parts, so a row picks up a cached description only when
                    ' code, both packs and both suppliers all match the cached entry. Absent
                    ' columns contribute empty strings to the key.
                    If Cache.GroupDescriptions.ContainsKey(String.Format(StringTable.DecodeAt12424Len38(), ItemCode, ItemPack, ItemPack2, SupplierCode, SupplierCode2)) Then
                        ItemDescription = Cache.GroupDescriptions(String.Format(StringTable.DecodeAt12424Len38(), ItemCode, ItemPack, ItemPack2, SupplierCode, SupplierCode2))
                    End If

                    ' Both group routines get the same twelve arguments, including the four pack
                    ' and supplier values.
                    UpdateGroupRow(xlsht, MaxRows, lastdate, ItemCode, ItemDescription, row, ItemDescCol, SectionIndex, ItemPack, ItemPack2, SupplierCode, SupplierCode2)
                    UpdateGroupRowTotals(xlsht, MaxRows, lastdate, ItemCode, ItemDescription, row, ItemDescCol, SectionIndex, ItemPack, ItemPack2, SupplierCode, SupplierCode2)
                End If
                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

        Catch ex As Exception
            ' An exception ends the sheet early; the method still returns True.
            MessageBox.Show(ex.Message)
        End Try
        RetVal = True
        Return RetVal
    End Function

    ''' <summary>
    ''' Whitelist of sub-heading names accepted as group value columns. Only a name equal to
    ''' ColName, and not yet present, is stored in Cache.GroupValueColumns.
    ''' </summary>
    Private Sub AddGroupValueColumns(ByVal ColName As String, ByVal col As Integer)
        AddColumn(ColName, StringTable.ReadStringAt7312Length34(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt11202Length36(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt13458Length52(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt10308Length60(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt9488Length66(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt8746Length74(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt8360Length48(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt7968Length56(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt4322Length48(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt6808Length56(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt6188Length48(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt5746Length56(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt5106Length54(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt4070Length62(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt9964Length62(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt2430Length54(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt2030Length62(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt1192Length30(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt2898Length44(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt462Length38(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt176Length38(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt18662Length54(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt18270Length62(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt17580Length68(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt17070Length76(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt16154Length50(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt15660Length58(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt15128Length50(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt14722Length58(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt14362Length50(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt13830Length58(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt13240Length56(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt12612Length64(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt11238Length64(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt10780Length56(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt9770Length64(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt9182Length32(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt8834Length46(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt8548Length40(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt8308Length40(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt7920Length48(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt7420Length56(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt6746Length62(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt6050Length70(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt5492Length44(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt4698Length52(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt3966Length44(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt9130Length52(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt3190Length44(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt3576Length52(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt2190Length50(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt1574Length58(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt6378Length58(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt18860Length50(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt18428Length58(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt4132Length26(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt17648Length40(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt17276Length34(), col, Cache.GroupValueColumns)
        AddColumn(ColName, StringTable.ReadStringAt17022Length34(), col, Cache.GroupValueColumns)
    End Sub

    ''' <summary>
    ''' Whitelist of group total column names for Cache.GroupTotalColumns. The last entry is the
    ''' same StringTable entry that AddMasterTotalColumns ends with.
    ''' </summary>
    Private Sub AddGroupTotalColumns(ByVal ColName As String, ByVal col As Integer)
        AddColumn(ColName, StringTable.ReadStringAt988Length8(), col, Cache.GroupTotalColumns)
        AddColumn(ColName, StringTable.DecodeAt152Len2(), col, Cache.GroupTotalColumns)
        AddColumn(ColName, StringTable.DecodeAt158Len2(), col, Cache.GroupTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt16432Length4(), col, Cache.GroupTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt15588Length4(), col, Cache.GroupTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt206Length2(), col, Cache.GroupTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt508Length16(), col, Cache.GroupTotalColumns)
        AddColumn(ColName, StringTable.ReadStringAt1056Length4(), col, Cache.GroupTotalColumns)
    End Sub

    ''' <summary>
    ''' Kind selects the data set: 1 reads GroupData.AltValues and 0 reads GroupData.Values, each by
    ''' the same twelve period names GetMasterValue uses. Any other Kind, or an unmatched period,
    ''' returns the empty string.
    ''' </summary>
    Private Function GetGroupValue(ByVal Index As Integer, ByVal Period As String, ByVal Kind As Integer) As String
        Dim RetVal As String = ""
        If Kind = 1 Then
            If Period = StringTable.DecodeAt14916Len4() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period1
            ElseIf Period = StringTable.DecodeAt2720Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period2
            ElseIf Period = StringTable.DecodeAt14920Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period3
            ElseIf Period = StringTable.DecodeAt14888Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period4
            ElseIf Period = StringTable.DecodeAt14868Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period5
            ElseIf Period = StringTable.DecodeAt14858Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period6
            ElseIf Period = StringTable.DecodeAt14836Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period7
            ElseIf Period = StringTable.DecodeAt7612Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period8
            ElseIf Period = StringTable.DecodeAt14712Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period9
            ElseIf Period = StringTable.DecodeAt14664Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period10
            ElseIf Period = StringTable.DecodeAt14642Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period11
            ElseIf Period = StringTable.DecodeAt14598Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.AltValues.Period12
            End If
        ElseIf Kind = 0 Then
            If Period = StringTable.DecodeAt14916Len4() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period1
            ElseIf Period = StringTable.DecodeAt2720Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period2
            ElseIf Period = StringTable.DecodeAt14920Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period3
            ElseIf Period = StringTable.DecodeAt14888Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period4
            ElseIf Period = StringTable.DecodeAt14868Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period5
            ElseIf Period = StringTable.DecodeAt14858Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period6
            ElseIf Period = StringTable.DecodeAt14836Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period7
            ElseIf Period = StringTable.DecodeAt7612Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period8
            ElseIf Period = StringTable.DecodeAt14712Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period9
            ElseIf Period = StringTable.DecodeAt14664Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period10
            ElseIf Period = StringTable.DecodeAt14642Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period11
            ElseIf Period = StringTable.DecodeAt14598Len6() Then
                RetVal = ProjectState.SectionArray(Index).GroupData.Values.Period12
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Works like GetMasterTotal: a comparer string from GetItemColComparer takes precedence over
    ''' stored totals. Otherwise Kind picks AltTotals (1) or Totals (0), and any other Kind gives
    ''' the empty string.
    ''' </summary>
    Private Function GetGroupTotal(ByVal Index As Integer, ByVal Period As String, ByVal Kind As Integer) As String
        Dim Suffix As String = ""
        Dim RetVal As String = GetItemColComparer(Period, Suffix)
        If RetVal = "" Then
            If Kind = 1 Then
                If Period = StringTable.DecodeAt14916Len4() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period1
                ElseIf Period = StringTable.DecodeAt2720Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period2
                ElseIf Period = StringTable.DecodeAt14920Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period3
                ElseIf Period = StringTable.DecodeAt14888Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period4
                ElseIf Period = StringTable.DecodeAt14868Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period5
                ElseIf Period = StringTable.DecodeAt14858Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period6
                ElseIf Period = StringTable.DecodeAt14836Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period7
                ElseIf Period = StringTable.DecodeAt7612Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period8
                ElseIf Period = StringTable.DecodeAt14712Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period9
                ElseIf Period = StringTable.DecodeAt14664Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period10
                ElseIf Period = StringTable.DecodeAt14642Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period11
                ElseIf Period = StringTable.DecodeAt14598Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.AltTotals.Period12
                End If
            ElseIf Kind = 0 Then
                If Period = StringTable.DecodeAt14916Len4() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period1
                ElseIf Period = StringTable.DecodeAt2720Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period2
                ElseIf Period = StringTable.DecodeAt14920Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period3
                ElseIf Period = StringTable.DecodeAt14888Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period4
                ElseIf Period = StringTable.DecodeAt14868Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period5
                ElseIf Period = StringTable.DecodeAt14858Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period6
                ElseIf Period = StringTable.DecodeAt14836Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period7
                ElseIf Period = StringTable.DecodeAt7612Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period8
                ElseIf Period = StringTable.DecodeAt14712Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period9
                ElseIf Period = StringTable.DecodeAt14664Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period10
                ElseIf Period = StringTable.DecodeAt14642Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period11
                ElseIf Period = StringTable.DecodeAt14598Len6() Then
                    RetVal = ProjectState.SectionArray(Index).GroupData.Totals.Period12
                End If
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Tells whether the row's cell under ColName may be treated as holding Value. It returns False
    ''' when the column is unknown or the cell holds different text. It returns True when the cell
    ''' matches exactly, holds empty text, or has no value at all. For Value "A", a cell "A" gives
    ''' True, "B" gives False and an empty cell gives True.
    ''' </summary>
    Private Function IsCellValue(ByRef xlsht As XLSheet, ByVal row As Integer, ByVal ColName As String, ByVal Value As String, ByVal Columns As Dictionary(Of String, Integer)) As Boolean
        If Columns.ContainsKey(ColName) Then
            Dim col As Integer = Columns(ColName)
            If xlsht(row, col).Value IsNot Nothing Then
                ' Empty text is accepted as a match before the comparison, so blank cells never
                ' cause a False.
                If xlsht(row, col).Value.ToString() = "" Then
                    Return True
                End If
                If xlsht(row, col).Value Is Nothing OrElse xlsht(row, col).Value.ToString() <> Value Then
                    Return False
                End If
            End If
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Translates a code into a column name from StringTable by exact comparison, tested from top
    ''' to bottom. One code is mapped explicitly to the empty string, which a caller cannot tell
    ''' apart from an unknown code.
    ''' </summary>
    Private Function GetColumnName(ByVal Code As String) As String
        Dim RetVal As String = ""
        If Code = StringTable.DecodeAt44Len2() Then
            RetVal = StringTable.ReadStringAt16068Length10()
        ElseIf Code = StringTable.DecodeAt56Len2() Then
            RetVal = StringTable.ReadStringAt15920Length10()
        ElseIf Code = StringTable.DecodeAt36Len2() Then
            RetVal = StringTable.ReadStringAt15856Length10()
        ElseIf Code = StringTable.DecodeAt60Len2() Then
            RetVal = StringTable.ReadStringAt15596Length10()
        ElseIf Code = StringTable.DecodeAt98Len2() Then
            RetVal = StringTable.ReadStringAt15546Length12()
        ElseIf Code = StringTable.DecodeAt110Len2() Then
            RetVal = StringTable.ReadStringAt15408Length12()
        ElseIf Code = StringTable.DecodeAt122Len2() Then
            RetVal = StringTable.ReadStringAt15208Length14()
        ElseIf Code = StringTable.DecodeAt8086Len2() Then
            RetVal = StringTable.ReadStringAt14874Length14()
        ElseIf Code = StringTable.DecodeAt150Len2() Then
            RetVal = StringTable.ReadStringAt14848Length10()
        ElseIf Code = StringTable.DecodeAt152Len2() Then
            RetVal = StringTable.ReadStringAt14780Length10()
        ElseIf Code = StringTable.DecodeAt4Len2() Then
            RetVal = StringTable.ReadStringAt14654Length10()
        ElseIf Code = StringTable.DecodeAt20Len2() Then
            RetVal = StringTable.ReadStringAt14576Length10()
        ElseIf Code = StringTable.DecodeAt132Len2() Then
            RetVal = StringTable.ReadStringAt14494Length12()
        ElseIf Code = StringTable.DecodeAt370Len2() Then
            RetVal = StringTable.ReadStringAt14412Length12()
        ElseIf Code = StringTable.DecodeAt156Len2() Then
            RetVal = StringTable.ReadStringAt14316Length12()
        ElseIf Code = StringTable.DecodeAt158Len2() Then
            RetVal = StringTable.ReadStringAt12070Length12()
        ElseIf Code = StringTable.DecodeAt134Len2() Then
            RetVal = StringTable.ReadStringAt15420Length14()
        ElseIf Code = StringTable.DecodeAt3728Len2() Then
            RetVal = StringTable.ReadStringAt13768Length10()
        ElseIf Code = StringTable.DecodeAt130Len2() Then
            RetVal = StringTable.ReadStringAt13570Length10()
        ElseIf Code = StringTable.DecodeAt618Len2() Then
            RetVal = StringTable.ReadStringAt13412Length10()
        ElseIf Code = StringTable.DecodeAt228Len2() Then
            RetVal = StringTable.ReadStringAt13228Length12()
        ElseIf Code = StringTable.DecodeAt1002Len2() Then
            RetVal = StringTable.ReadStringAt13018Length12()
        ElseIf Code = StringTable.DecodeAt386Len2() Then
            RetVal = StringTable.ReadStringAt14348Length14()
        ElseIf Code = StringTable.DecodeAt266Len2() Then
            RetVal = ""
        ElseIf Code = StringTable.DecodeAt12714Len2() Then
            RetVal = StringTable.ReadStringAt8734Length12()
        ElseIf Code = StringTable.DecodeAt14Len2() Then
            RetVal = StringTable.ReadStringAt12476Length12()
        ElseIf Code = StringTable.DecodeAt0Len2() Then
            RetVal = StringTable.ReadStringAt12068Length18()
        ElseIf Code = StringTable.DecodeAt16Len2() Then
            RetVal = StringTable.ReadStringAt5866Length14()
        ElseIf Code = StringTable.DecodeAt216Len2() Then
            RetVal = StringTable.ReadStringAt11726Length14()
        ElseIf Code = StringTable.ReadStringAt3494Length2() Then
            RetVal = StringTable.ReadStringAt11610Length8()
        ElseIf Code = StringTable.ReadStringAt544Length2() Then
            RetVal = StringTable.ReadStringAt5716Length14()
        ElseIf Code = StringTable.DecodeAt26Len2() Then
            RetVal = StringTable.ReadStringAt11182Length8()
        ElseIf Code = StringTable.DecodeAt610Len2() Then
            RetVal = StringTable.ReadStringAt11116Length8()
        ElseIf Code = StringTable.DecodeAt2142Len2() Then
            RetVal = StringTable.ReadStringAt10980Length8()
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Searches ColName for substrings in a fixed order and returns the comparer string paired with
    ''' the first one found, setting Suffix to that substring. The order matters: when ColName
    ''' contains more than one key, the earlier branch wins. With no match it returns the empty
    ''' string while Suffix keeps the default set on entry, so callers test the return value, not
    ''' Suffix.
    ''' </summary>
    Private Function GetItemColComparer(ByVal ColName As String, ByRef Suffix As String) As String
        Dim RetVal As String = ""
        ' Suffix is set before any test so that it holds a defined value even when no branch
        ' matches.
        Suffix = StringTable.DecodeAt20Len2()

        If ColName.Contains(StringTable.DecodeAt10924Len6()) Then
            RetVal = StringTable.DecodeAt10860Len10()
            Suffix = StringTable.DecodeAt10924Len6()
        ElseIf ColName.Contains(StringTable.DecodeAt10776Len4()) Then
            RetVal = StringTable.DecodeAt10754Len10()
            Suffix = StringTable.DecodeAt10776Len4()
        ElseIf ColName.Contains(StringTable.DecodeAt10504Len4()) Then
            RetVal = StringTable.DecodeAt10484Len8()
            Suffix = StringTable.DecodeAt10504Len4()
        ElseIf ColName.Contains(StringTable.DecodeAt10286Len4()) Then
            RetVal = StringTable.DecodeAt10286Len6()
            Suffix = StringTable.DecodeAt10286Len4()
        ElseIf ColName.Contains(StringTable.DecodeAt158Len2()) Then
            ' Some branches return the same comparer string as an earlier one, under a different
            ' substring, so two keys can lead to the same result with different suffixes.
            RetVal = StringTable.DecodeAt10860Len10()
            Suffix = StringTable.DecodeAt158Len2()
        ElseIf ColName.Contains(StringTable.DecodeAt130Len2()) Then
            RetVal = StringTable.DecodeAt10754Len10()
            Suffix = StringTable.DecodeAt130Len2()
        ElseIf ColName.Contains(StringTable.DecodeAt0Len2()) Then
            RetVal = StringTable.DecodeAt10026Len6()
            Suffix = StringTable.DecodeAt0Len2()
        ElseIf ColName.Contains(StringTable.DecodeAt216Len2()) Then
            RetVal = StringTable.DecodeAt10484Len8()
            Suffix = StringTable.DecodeAt216Len2()
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' A reduced form of the UpdateMaster passes for the sheet named by ReadStringAt9040Length2. It
    ''' records only the description, code and one further heading in Cache.EditColumns. It reads no
    ''' sub-heading row and looks up no pack, supplier or cached description. Each row goes to
    ''' UpdateEditRow, and the method returns False only when the sheet or a key column is missing.
    ''' </summary>
    Private Function UpdateEditSheet(ByRef xbook As C1XLBook) As Boolean
        Dim SectionIndex As Integer
        Dim col As Integer
        Dim MaxRows As Integer
        Dim MaxBlank As Integer
        Dim itemCodeINT As Integer
        Dim ItemCode As String
        Dim ItemCodeCol As Integer
        Dim ItemDescription As String
        Dim ItemDescCol As Integer
        Dim row As Integer
        Dim xlsht As XLSheet
        Dim lastdate As DateTime
        Dim Aword As String
        Dim RetVal As Boolean = False

        xlsht = Nothing
        Aword = ""
        lastdate = Now()

        Try
            xlsht = GetSheet(xbook, StringTable.ReadStringAt9040Length2())
            If xlsht Is Nothing Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt9676Length44())
                Return RetVal
            End If

            'Find Rawdata Column
            ItemDescCol = -1
            ItemCodeCol = -1
            col = 1
            row = 1
            MaxBlank = 0

            ' The header scan keeps the same blank rules as the other sheets, but it stops at the
            ' header row and checks no sub-heading two rows below.
            Do
                If xlsht(row, col).Value Is Nothing Then
                    MaxBlank += 1
                Else
                    Aword = xlsht(row, col).Value.ToString()

                    If Aword = "" Then
                        If xlsht(row, col).Style.BackColor = Color.White Then
                            MaxBlank += 1
                        End If
                    Else
                        MaxBlank = 0

                        If Aword = StringTable.ReadStringAt2718Length4() Then
                            ItemDescCol = col
                            AddColumn(Aword, StringTable.ReadStringAt2718Length4(), col, Cache.EditColumns)
                        ElseIf Aword = StringTable.ReadStringAt2252Length18() Then
                            ItemCodeCol = col
                            AddColumn(Aword, StringTable.ReadStringAt2252Length18(), col, Cache.EditColumns)
                        ElseIf Aword = StringTable.ReadStringAt13946Length10() Then
                            AddColumn(Aword, StringTable.ReadStringAt13946Length10(), col, Cache.EditColumns)
                        End If
                    End If
                End If
                If MaxBlank > 4 Then
                    MaxBlank = 0
                    Exit Do
                End If
                col += 1
            Loop

            If ItemDescCol < 0 Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt9088Length42())
                Return RetVal
            End If
            If ItemCodeCol < 0 Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt2240Length56())
                Return RetVal
            End If

            MaxRows = 0

            ' Counting starts at row index 1 and ends at the third row lacking a key cell; the
            ' count sets the gauge maximum.
            Do
                If (xlsht(row, ItemDescCol).Value Is Nothing) _
                Or (xlsht(row, ItemCodeCol).Value Is Nothing) Then
                    MaxBlank += 1
                Else
                    MaxRows += 1
                End If

                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

            'Set Guage
            ProgressGauge.Minimum = 0
            ProgressGauge.Value = 0
            ProgressGauge.Maximum = MaxRows
            ProgressGauge.Style = ProgressBarStyle.Blocks
            MaxRows = 0

            DetailLabel.Visible = True
            DetailLabel.Text = StringTable.ReadStringAt9240Length20()
            DetailLabel.Refresh()

            lastdate = Now

            'READ Rawdata
            row = 4
            MaxBlank = 0
            ' Rows from index 4 onward, keeping the description text read from the sheet, since
            ' this sheet has no description cache.
            Do
                If (xlsht(row, ItemDescCol).Value Is Nothing) _
                Or (xlsht(row, ItemCodeCol).Value Is Nothing) Then
                    MaxBlank += 1
                Else

                    ItemDescription = xlsht(row, ItemDescCol).Value.ToString()
                    ItemCode = xlsht(row, ItemCodeCol).Value.ToString()

                    If Integer.TryParse(ItemCode, itemCodeINT) Then
                        If Not GetSection(itemCodeINT, ItemCode, SectionIndex) Then
                            ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt876Length40(), row + 1))
                        End If
                    Else
                        ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt876Length40(), row + 1))
                    End If

                    ' UpdateEditRow receives only the code, description, position and section
                    ' index; no pack or supplier arguments exist for this sheet.
                    UpdateEditRow(xlsht, MaxRows, lastdate, ItemCode, ItemDescription, row, ItemDescCol, SectionIndex)
                End If
                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        RetVal = True
        Return RetVal
    End Function

    ''' <summary>
    ''' A variant of UpdateReorderGroups for the sheet named by ReadStringAt5208Length2, writing
    ''' positions to Cache.ItemColumns. It records the same four pack and supplier sub-headings but
    ''' registers no value or total columns. It takes descriptions from Cache.ItemDescriptions using
    ''' the five-part key and calls only UpdateItemRow for each row.
    ''' </summary>
    Private Function UpdateReorderItems(ByRef xbook As C1XLBook) As Boolean
        Dim SectionIndex As Integer
        Dim col As Integer
        Dim MaxRows As Integer
        Dim MaxBlank As Integer
        Dim itemCodeINT As Integer
        Dim ItemCode As String
        Dim ItemCodeCol As Integer
        Dim ItemPack2 As String
        Dim SupplierCode2 As String
        Dim ItemPack As String
        Dim SupplierCode As String
        Dim ItemDescription As String
        Dim ItemDescCol As Integer
        Dim row As Integer
        Dim xlsht As XLSheet
        Dim lastdate As DateTime
        Dim Aword As String
        Dim RetVal As Boolean = False

        xlsht = Nothing
        Aword = ""
        lastdate = Now()

        Try
            xlsht = GetSheet(xbook, StringTable.ReadStringAt5208Length2())
            If xlsht Is Nothing Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt13692Length44())
                Return RetVal
            End If

            'Find Rawdata Column
            ItemDescCol = -1
            ItemCodeCol = -1
            col = 1
            row = 1
            MaxBlank = 0

            ' Header scan with the same blank rules as the master sheet. The sub-heading test
            ' below maps pack and supplier names to the current column, without calling any value
            ' or total whitelist.
            Do
                If xlsht(row, col).Value Is Nothing Then
                    MaxBlank += 1
                Else
                    Aword = xlsht(row, col).Value.ToString()

                    If Aword = "" Then
                        If xlsht(row, col).Style.BackColor = Color.White Then
                            MaxBlank += 1
                        End If
                    Else
                        MaxBlank = 0

                        If Aword = StringTable.ReadStringAt2718Length4() Then
                            ItemDescCol = col
                            AddColumn(Aword, StringTable.ReadStringAt2718Length4(), col, Cache.ItemColumns)
                        ElseIf Aword = StringTable.ReadStringAt2252Length18() Then
                            ItemCodeCol = col
                            AddColumn(Aword, StringTable.ReadStringAt2252Length18(), col, Cache.ItemColumns)
                        ElseIf Aword = StringTable.ReadStringAt5208Length6() Then
                            AddColumn(Aword, StringTable.ReadStringAt5208Length6(), col, Cache.ItemColumns)
                        End If

                        If xlsht(row + 2, col).Value IsNot Nothing Then
                            Aword = xlsht(row + 2, col).Value.ToString()
                            If Aword = StringTable.ReadStringAt9886Length28() AndAlso xlsht(row + 2, col + 1).Value IsNot Nothing Then
                                Aword = xlsht(row + 2, col + 1).Value.ToString()
                                If Aword = StringTable.ReadStringAt9578Length24() Then
                                    AddColumn(Aword, StringTable.ReadStringAt9578Length24(), col, Cache.ItemColumns)
                                ElseIf Aword = StringTable.ReadStringAt9326Length24() Then
                                    AddColumn(Aword, StringTable.ReadStringAt9326Length24(), col, Cache.ItemColumns)
                                ElseIf Aword = StringTable.ReadStringAt12792Length20() Then
                                    AddColumn(Aword, StringTable.ReadStringAt12792Length20(), col, Cache.ItemColumns)
                                ElseIf Aword = StringTable.ReadStringAt12694Length20() Then
                                    AddColumn(Aword, StringTable.ReadStringAt12694Length20(), col, Cache.ItemColumns)
                                End If
                            End If
                        End If
                    End If
                End If
                If MaxBlank > 4 Then
                    MaxBlank = 0
                    Exit Do
                End If
                col += 1
            Loop

            If ItemDescCol < 0 Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt9088Length42())
                Return RetVal
            End If
            If ItemCodeCol < 0 Then
                ReportWriter.Lines.Add(StringTable.ReadStringAt2240Length56())
                Return RetVal
            End If

            MaxRows = 0

            ' Counting pass from row index 1 to size the gauge; the third row lacking either key
            ' cell ends it.
            Do
                If (xlsht(row, ItemDescCol).Value Is Nothing) _
                Or (xlsht(row, ItemCodeCol).Value Is Nothing) Then
                    MaxBlank += 1
                Else
                    MaxRows += 1
                End If

                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

            'Set Guage
            ProgressGauge.Minimum = 0
            ProgressGauge.Value = 0
            ProgressGauge.Maximum = MaxRows
            ProgressGauge.Style = ProgressBarStyle.Blocks
            MaxRows = 0

            DetailLabel.Visible = True
            DetailLabel.Text = StringTable.ReadStringAt16098Length20()
            DetailLabel.Refresh()

            lastdate = Now

            'READ Rawdata
            row = 4
            MaxBlank = 0
            ' Data rows from index 4, resolved exactly as in UpdateReorderGroups, but the
            ' description cache consulted is Cache.ItemDescriptions.
            Do
                If (xlsht(row, ItemDescCol).Value Is Nothing) _
                Or (xlsht(row, ItemCodeCol).Value Is Nothing) Then
                    MaxBlank += 1
                Else

                    ItemDescription = xlsht(row, ItemDescCol).Value.ToString()
                    ItemCode = xlsht(row, ItemCodeCol).Value.ToString()

                    If Integer.TryParse(ItemCode, itemCodeINT) Then
                        If Not GetSection(itemCodeINT, ItemCode, SectionIndex) Then
                            ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt876Length40(), row + 1))
                        End If
                    Else
                        ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt876Length40(), row + 1))
                    End If

                    If Cache.ItemColumns.ContainsKey(StringTable.ReadStringAt9578Length24()) AndAlso xlsht(row, Cache.ItemColumns(StringTable.ReadStringAt9578Length24())).Value IsNot Nothing Then
                        ItemPack = xlsht(row, Cache.ItemColumns(StringTable.ReadStringAt9578Length24())).Value.ToString()
                    Else
                        ItemPack = ""
                    End If

                    If Cache.ItemColumns.ContainsKey(StringTable.ReadStringAt12792Length20()) AndAlso xlsht(row, Cache.ItemColumns(StringTable.ReadStringAt12792Length20())).Value IsNot Nothing Then
                        ItemPack2 = xlsht(row, Cache.ItemColumns(StringTable.ReadStringAt12792Length20())).Value.ToString()
                    Else
                        ItemPack2 = ""
                    End If

                    If Cache.ItemColumns.ContainsKey(StringTable.ReadStringAt9326Length24()) AndAlso xlsht(row, Cache.ItemColumns(StringTable.ReadStringAt9326Length24())).Value IsNot Nothing Then
                        SupplierCode = xlsht(row, Cache.ItemColumns(StringTable.ReadStringAt9326Length24())).Value.ToString()
                    Else
                        SupplierCode = ""
                    End If

                    If Cache.ItemColumns.ContainsKey(StringTable.ReadStringAt12694Length20()) AndAlso xlsht(row, Cache.ItemColumns(StringTable.ReadStringAt12694Length20())).Value IsNot Nothing Then
                        SupplierCode2 = xlsht(row, Cache.ItemColumns(StringTable.ReadStringAt12694Length20())).Value.ToString()
                    Else
                        SupplierCode2 = ""
                    End If

                    ' Uses the same five-part key format as UpdateReorderGroups, so an entry must
                    ' match code, both packs and both suppliers.
                    If Cache.ItemDescriptions.ContainsKey(String.Format(StringTable.DecodeAt12424Len38(), ItemCode, ItemPack, ItemPack2, SupplierCode, SupplierCode2)) Then
                        ItemDescription = Cache.ItemDescriptions(String.Format(StringTable.DecodeAt12424Len38(), ItemCode, ItemPack, ItemPack2, SupplierCode, SupplierCode2))
                    End If

                    UpdateItemRow(xlsht, MaxRows, lastdate, ItemCode, ItemDescription, row, ItemDescCol, SectionIndex, ItemPack, ItemPack2, SupplierCode, SupplierCode2)
                End If
                If MaxBlank > 2 Then
                    MaxBlank = 0
                    Exit Do
                End If
                row += 1
            Loop

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        RetVal = True
        Return RetVal
    End Function

    ''' <summary>
    ''' Returns the first sheet whose Name equals SheetName, after calling Load on it with the
    ''' workbook path. Returns Nothing when no sheet matches, and each caller treats Nothing as a
    ''' failure and reports it.
    ''' </summary>
    Private Shared Function GetSheet(ByVal xbook As C1XLBook, ByVal SheetName As String) As XLSheet

        Dim RetVal As XLSheet = Nothing

        ' Exit For stops at the first match, so only one sheet is loaded even when several share a
        ' name.
        For Each xlsht As XLSheet In xbook.Sheets
            If xlsht.Name = SheetName Then
                RetVal = xlsht
                RetVal.Load(AppSettings.Comment, False)
                Exit For
            End If
        Next

        Return RetVal
    End Function

    ''' <summary>
    ''' Calls Load on every sheet except the two named by ReadStringAt10Length2 and
    ''' ReadStringAt2300Length2, which GetSheet loaded during UpdateMaster and UpdateReorderGroups.
    ''' Returns the last sheet loaded, or Nothing when the book holds only those two.
    ''' </summary>
    Private Shared Function GetOtherSheet(ByVal xbook As C1XLBook) As XLSheet

        Dim RetVal As XLSheet = Nothing
        Dim xlsht As XLSheet

        For Each xlsht In xbook.Sheets
            ' The empty Then branch skips the first excluded name, and Continue For skips the
            ' second; every other sheet falls through to Load.
            If xlsht.Name = StringTable.ReadStringAt10Length2() Then
            Else
                If xlsht.Name = StringTable.ReadStringAt2300Length2() Then
                    Continue For
                End If
                RetVal = xlsht
                RetVal.Load(AppSettings.Comment, False)
            End If
        Next

        Return RetVal
    End Function

    ''' <summary>
    ''' Writes NewValue into the row's cell under ColName and logs the change, but only for a real
    ''' change. An unknown column, both sides empty, identical text, or two texts that parse to the
    ''' same number leave the cell and the report untouched. For example, "2.50" in the sheet
    ''' against a new "2.5" parses to 2.5 both times and is left alone, while "2.5" against "abc" is
    ''' written and logged.
    ''' </summary>
    Private Shared Sub SetCellValue(ByRef xlsht As XLSheet, ByVal row As Integer, ByVal ColName As String, ByVal NewValue As String, ByVal Columns As Dictionary(Of String, Integer), ByVal ItemCode As String, ByVal ItemPack As String, ByVal SupplierCode As String, Optional ByVal ShortLog As Boolean = False)
        Dim col As Integer
        Dim Changed As Boolean = False

        If Columns.ContainsKey(ColName) Then
            col = Columns(ColName)

            ' Nothing and the empty string are treated alike, so clearing an already blank cell
            ' neither writes nor logs.
            If (xlsht(row, col).Value Is Nothing OrElse xlsht(row, col).Value.ToString() = "") _
            And (NewValue Is Nothing OrElse NewValue = "") Then
                Exit Sub
            End If

            If xlsht(row, col).Value Is Nothing OrElse xlsht(row, col).Value.ToString() <> NewValue Then
                ' When either side is Nothing, the change counts without any number parsing. This
                ' covers a blank cell getting a value and a Nothing NewValue replacing existing
                ' text.
                If xlsht(row, col).Value Is Nothing Or NewValue Is Nothing Then
                    Changed = True
                Else
                    Dim OldNumber As Double
                    Dim NewNumber As Double
                    ' Both parses run because And does not short-circuit. If either text is not a
                    ' number, the differing texts count as a change.
                    If Double.TryParse(xlsht(row, col).Value.ToString(), OldNumber) And Double.TryParse(NewValue, NewNumber) Then
                        If OldNumber <> NewNumber Then
                            Changed = True
                        End If
                    Else
                        Changed = True
                    End If
                End If

                If Changed Then
                    ' ShortLog picks the report format without pack and supplier. The old text is
                    ' read from the cell's Text before the next line overwrites it, and row + 1
                    ' gives the one-based row number.
                    If ShortLog Then
                        ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt6464Length130(), xlsht.Name, ColName, xlsht(row, col).Text, NewValue, row + 1, ItemCode))
                    Else
                        ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt4866Length170(), xlsht.Name, ColName, xlsht(row, col).Text, NewValue, row + 1, ItemCode, ItemPack, SupplierCode))
                    End If
                    ' The value is stored as a string, even when it is numeric.
                    xlsht(row, col).Value = NewValue
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the description cell at (row, col) with the Descriptions entry for the code, pack
    ''' and supplier key, built with the same key format as the lookup in UpdateMaster. Nothing
    ''' happens when there is no entry, when cell and entry are both empty, or when the texts are
    ''' equal. Unlike SetCellValue, the comparison is plain text with no numeric equivalence, and
    ''' the report line always includes pack and supplier.
    ''' </summary>
    Private Shared Sub SetDescriptionCell(ByRef xlsht As XLSheet, ByVal Descriptions As Dictionary(Of String, String), ByVal row As Integer, ByVal col As Integer, ByVal ItemCode As String, ByVal ItemPack As String, ByVal SupplierCode As String, Optional ByVal ShortLog As Boolean = False)
        If Descriptions.ContainsKey(String.Format(StringTable.DecodeAt8028Len22(), ItemCode, ItemPack, SupplierCode)) Then

            If (xlsht(row, col).Value Is Nothing OrElse xlsht(row, col).Value.ToString() = "") _
            And (Descriptions(String.Format(StringTable.DecodeAt8028Len22(), ItemCode, ItemPack, SupplierCode)) Is Nothing OrElse Descriptions(String.Format(StringTable.DecodeAt8028Len22(), ItemCode, ItemPack, SupplierCode)) = "") Then
                Exit Sub
            End If

            ' Any difference in text, including spacing or case, counts as a change and is both
            ' logged and written.
            If xlsht(row, col).Value Is Nothing OrElse xlsht(row, col).Value.ToString() <> Descriptions(String.Format(StringTable.DecodeAt8028Len22(), ItemCode, ItemPack, SupplierCode)) Then
                ReportWriter.Lines.Add(String.Format(StringTable.ReadStringAt3032Length158(), xlsht.Name, xlsht(row, col).Text, Descriptions(String.Format(StringTable.DecodeAt8028Len22(), ItemCode, ItemPack, SupplierCode)), row + 1, ItemCode, ItemPack, SupplierCode))
                xlsht(row, col).Value = Descriptions(String.Format(StringTable.DecodeAt8028Len22(), ItemCode, ItemPack, SupplierCode))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers a column only when the header text equals the expected name and that name is not
    ''' yet a key. The first column with a given heading wins and later duplicates are ignored. A
    ''' call whose names differ does nothing, which lets callers offer one header to many names.
    ''' </summary>
    Private Shared Sub AddColumn(ByVal Header As String, ByVal ColName As String, ByVal col As Integer, ByRef Columns As Dictionary(Of String, Integer))
        If Header = ColName AndAlso Not Columns.ContainsKey(Header) Then
            Columns.Add(Header, col)
        End If
    End Sub

    ''' <summary>
    ''' Two-step lookup: the numeric code selects a code string in Cache.SectionCodes, and that
    ''' string selects an index in Cache.SectionIndexes. ItemCode is overwritten as soon as the
    ''' first lookup succeeds, even if the second then fails and the method returns False.
    ''' SectionIndex is written only on success.
    ''' </summary>
    Private Shared Function GetSection(ByVal Code As Integer, ByRef ItemCode As String, ByRef SectionIndex As Integer) As Boolean
        If Cache.SectionCodes.ContainsKey(Code) Then
            ItemCode = Cache.SectionCodes(Code)
            If Cache.SectionIndexes.ContainsKey(ItemCode) Then
                SectionIndex = Cache.SectionIndexes(ItemCode)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Shows GuageText and moves the gauge, then yields to the message loop at most once every
    ''' three seconds. The range test keeps out-of-range values away from ProgressBar.Value, which
    ''' would throw; such a value leaves the gauge where it was. lastdate is passed ByRef so the
    ''' caller's timestamp moves forward each time DoEvents runs. A call 2 s after lastdate only
    ''' repaints; one 4 s after runs DoEvents and resets lastdate to now.
    ''' </summary>
    Private Sub DoGuage2(ByVal GuageText As String, ByVal GuageValue As Integer, ByRef lastdate As DateTime)
        DetailLabel.Text = GuageText
        DetailLabel.Refresh()

        If GuageValue >= ProgressGauge.Minimum And GuageValue <= ProgressGauge.Maximum Then
            ProgressGauge.Value = GuageValue
        End If
        ProgressGauge.Refresh()

        ' Throttling DoEvents keeps long row loops fast while still letting the window respond now
        ' and then. The Tag guard in Form1_Activated stops those calls from starting a second run.
        If Now > DateAdd(DateInterval.Second, 3, lastdate) Then
            Application.DoEvents()
            lastdate = Now
        End If
    End Sub

End Class
End Namespace
