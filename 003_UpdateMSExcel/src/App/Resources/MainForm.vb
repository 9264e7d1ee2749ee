' Hosts a progress window (two labels around a progress bar) and the routines that load stored
' counts and register joint profiles into shared caches. HandleFormClosing uses the form's Tag as
' a lock against closing. LoadValues reads saved counters when AppState.CurrentLine is 3, sets
' AppSettings.ConfirmOnExit from Licensing2.B, then runs UpdateModels. ResolveSlot and LoadSlot
' each take one entry of ProjectState.JointArray, find its grid position, load a profile into the
' shared ProjectState.btf, and file it in Cache.jx under a group key and the entry name. Because
' btf is shared, each call replaces the profile the previous call worked on.
Namespace App.Resources
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

#Region " VARIABLES "

#Region " FORM OPEN AND CLOSE VARIABLES "
    ''' <summary>
    ''' A tenth of a millimetre expressed in feet.
    ''' </summary>
    Dim _coarseStep As Double = UnitConverter.MillimetersToFeet(0.1)
    Dim _fineStep As Double = UnitConverter.FeetToMillimeters(0.000001)
    Dim _pendingRecordCount As Integer
#End Region

#Region " SIZING PARAMETERS "
    Dim _batchStartIndex As Integer
    Dim _batchEndIndex As Integer
    Dim _retryAttempts As Integer
    Dim _lastErrorCode As Integer
    Dim _totalItemCount As Integer
    ''' <summary>
    ''' Fixed at 50 by LoadValues rather than read from settings.
    ''' </summary>
    Dim _maxProgressValue As Integer
    ''' <summary>
    ''' These counters, with the ninth through sixteenth below, are filled from saved settings only
    ''' when AppState.CurrentLine is 3; otherwise they keep their previous values (zero on a new
    ''' form).
    ''' </summary>
    Dim _rowCountFirst As Integer
    Dim _rowCountSecond As Integer
    Dim _rowCountThird As Integer
    Dim _rowCountFourth As Integer
    Dim _rowCountFifth As Integer
    Dim _rowCountSixth As Integer
    Dim _rowCountSeventh As Integer
    Dim _rowCountEighth As Integer
    Dim _pendingTransferCount As Integer
    Dim _skippedCount As Integer
    Dim _ninthRowCount As Integer
    Dim _tenthRowCount As Integer
    Dim _eleventhRowCount As Integer
    Dim _twelfthRowCount As Integer
    Dim _thirteenthRowCount As Integer
    Dim _fourteenthRowCount As Integer
    Dim _fifteenthRowCount As Integer
    Dim _sixteenthRowCount As Integer
    Dim _completedStepCount As Integer
    Dim _failedStepCount As Integer
    Dim _currentStepIndex As Integer
    Dim _selectedRowIndex As Integer
    Dim _visibleRowCount As Integer
#End Region

    Dim _isBusy As Boolean

    Dim _cellSlots() As Slot
    Dim _cachedSegments() As Slot

#End Region

#Region " CONTROL PROPERTIES "
    Friend WithEvents GuageLbl As System.Windows.Forms.Label
    Friend WithEvents Guage As System.Windows.Forms.ProgressBar
    Friend WithEvents GuageLbl2 As System.Windows.Forms.Label
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base class release its resources even if disposing the container
        ' throws.
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub HandleFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Tag works as a lock. While it holds any non-empty text, every close request is
        ' cancelled, whatever its source; clearing Tag lets the form close again.
        If Me.Tag IsNot Nothing AndAlso Me.Tag.ToString() <> "" Then
            e.Cancel = True
            Exit Sub
        End If

    End Sub

    Private Function LoadValues() As Boolean

        Dim blnReturn As Boolean = False

        ' Each GetSetting call reads one stored value under the application name DataSource.qp,
        ' falling back to the given default when the key is absent. CInt throws on non-numeric
        ' text, and these reads sit outside the Try below, so such an error reaches the caller
        ' rather than the message box.
        If AppState.CurrentLine = 3 Then
            _totalItemCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt6010Len20(), StringTable.DecodeAt5726Len4()))
            _maxProgressValue = 50
            _rowCountFirst = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt5802Len22(), StringTable.DecodeAt5726Len4()))
            _rowCountSecond = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt5562Len22(), StringTable.DecodeAt8086Len4()))
            _rowCountThird = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt5186Len22(), StringTable.DecodeAt5726Len4()))
            _rowCountFourth = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt4764Len22(), StringTable.DecodeAt5726Len4()))
            _rowCountFifth = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt4300Len22(), StringTable.DecodeAt8086Len4()))
            _rowCountSixth = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt4024Len22(), StringTable.DecodeAt5726Len4()))
            _rowCountSeventh = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt3774Len22(), StringTable.DecodeAt5726Len4()))
            _rowCountEighth = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt3630Len22(), StringTable.DecodeAt5726Len4()))
            _ninthRowCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt3414Len18(), StringTable.DecodeAt3382Len4()))
            _tenthRowCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt3362Len18(), StringTable.DecodeAt2988Len6()))
            _eleventhRowCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt11978Len18(), StringTable.DecodeAt3382Len4()))
            _twelfthRowCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt2728Len18(), StringTable.DecodeAt3382Len4()))
            _thirteenthRowCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt2506Len18(), StringTable.DecodeAt8646Len4()))
            _fourteenthRowCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt2396Len18(), StringTable.DecodeAt1514Len4()))
            _fifteenthRowCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt14692Len18(), StringTable.DecodeAt3382Len4()))
            _sixteenthRowCount = CInt(GetSetting(DataSource.qp, StringTable.DecodeAt6350Len28(), StringTable.DecodeAt1812Len18(), StringTable.DecodeAt3382Len4()))
        End If

        ' Reset first so the flag reflects only this call's Licensing2.B result.
        AppSettings.ConfirmOnExit = False
        If Licensing2.B() Then
            AppSettings.ConfirmOnExit = True
        End If

        ' Any exception from UpdateModels is reported in a message box and the function returns
        ' False; otherwise it returns whatever UpdateModels returns.
        Try
            blnReturn = UpdateModels()
        Catch ex As Exception
            Dim strMsg As String = ex.Message
            MessageBox.Show(StringTable.DecodeAt1634Len24(), StringTable.DecodeAt8952Len6())
        End Try

        Return blnReturn

    End Function

    ''' <summary>
    ''' Every path returns True. With checkPresence set, a position that fails IndexHelper.bpx still
    ''' loads the grid cells and profile into ProjectState but stops before anything is cached.
    ''' </summary>
    Private Function ResolveSlot(ByRef jointIndex As Integer, ByVal checkPresence As Boolean) As Boolean

        Dim packedIndex, rowIndex, columnIndex, levelIndex As Integer
        Dim result As Boolean = False
        Dim groupKey As String = ""
        Dim entryName As String
        Dim found As Boolean
        Dim i As Integer
        Dim entries As Dictionary(Of String, Records.Profile)

        packedIndex = ProjectState.JointArray(jointIndex).biw
        Dim recordKind As String = ProjectState.JointArray(jointIndex).biy
        Dim profileIndex As Integer = ProjectState.JointArray(jointIndex).biz
        entryName = ProjectState.JointArray(jointIndex).bjc
        ' The three indices start at zero and are handed to IndexHelper.bpy with the packed index;
        ' the grid lookups below read whatever they hold after that call.
        rowIndex = 0
        columnIndex = 0
        levelIndex = 0

        IndexHelper.bpy(packedIndex, rowIndex, columnIndex, levelIndex)
        ' One record kind reads the two-dimensional bwl grid and the btx profiles; every other
        ' kind reads both three-dimensional PolyCellGrid arrays and the btv profiles.
        If recordKind = StringTable.DecodeAt18486Len12() Then
            ProjectState.bvo = ProjectState.bwl(rowIndex, columnIndex)
            ProjectState.btf = ProjectState.btx(profileIndex)
        Else
            ProjectState.bvm = ProjectState.PolyCellGrid(rowIndex, columnIndex, levelIndex)
            ProjectState.bvn = ProjectState.PolyCellGridAlt(rowIndex, columnIndex, levelIndex)
            ProjectState.btf = ProjectState.btv(profileIndex)
        End If

        If checkPresence Then
            found = False
            If IndexHelper.bpx(rowIndex, columnIndex, levelIndex, ProjectState.bzf) Then
                found = True
            End If
            If Not found Then
                result = True
                Return result
            End If
        End If

        groupKey = ProjectState.DetailModel.adl(levelIndex)
        Cache.kk(groupKey, levelIndex)

        ' Alias9 takes a fixed prefix plus bpd from the first byg entry whose bpb equals this
        ' joint; with no match, Alias9 keeps whatever the profile already held. The scan starts at
        ' 1, so byg(0) is never checked.
        For i = 1 To UBound(ProjectState.byg, 1)
            If ProjectState.byg(i).bpb = jointIndex Then
                ProjectState.btf.Alias9 = StringTable.DecodeAt18376Len4() & CStr(ProjectState.byg(i).bpd)
                Exit For
            End If
        Next

        ProjectState.btf.Alias10 = MapSymbol(ProjectState.JointArray(jointIndex).bjq)
        ProjectState.btf.Alias11 = ResolveLabel(ProjectState.JointArray(jointIndex).bjr, ProjectState.btf.Region)

        ' Within a group, the first profile stored for an entry name is kept and later ones with
        ' the same name are ignored.
        If Cache.jx.ContainsKey(groupKey) Then
            If Not Cache.jx(groupKey).ContainsKey(entryName) Then
                Cache.jx(groupKey).Add(entryName, ProjectState.btf)
            End If
        Else
            entries = New Dictionary(Of String, Records.Profile)
            entries.Add(entryName, ProjectState.btf)
            Cache.jx.Add(groupKey, entries)
        End If

        ' The second cache maps a key built from the group key and the row and column values from
        ' DetailModel to the entry name. As with jx, the first name stored for a key wins.
        If Not Cache.kg.ContainsKey(String.Format(StringTable.DecodeAt8028Len22(), groupKey, ProjectState.DetailModel.adj(rowIndex), ProjectState.DetailModel.adk(columnIndex))) Then
            Cache.kg.Add(String.Format(StringTable.DecodeAt8028Len22(), groupKey, ProjectState.DetailModel.adj(rowIndex), ProjectState.DetailModel.adk(columnIndex)), entryName)
        End If

        result = True
        Return result

    End Function

    ''' <summary>
    ''' Here the joint's biw value is a running position across all poly groups, not a packed index.
    ''' Every path returns True; a position that fails IndexHelper.bpx is skipped without caching.
    ''' </summary>
    Private Function LoadSlot(ByRef jointIndex As Integer) As Boolean

        Dim runningTotal As Integer
        Dim targetIndex As Integer
        Dim entryName As String
        Dim i, rangeStart, polyIndex, localIndex As Integer
        Dim found As Boolean
        Dim result As Boolean = False
        Dim groupKey As String = ""
        Dim entries As Dictionary(Of String, Records.Profile)

        targetIndex = ProjectState.JointArray(jointIndex).biw
        Dim profileIndex As Integer = ProjectState.JointArray(jointIndex).biz
        entryName = ProjectState.JointArray(jointIndex).bjc
        polyIndex = 0
        localIndex = 0
        rangeStart = 0
        runningTotal = 0

        ' Each PolyIndexList(i) is a count, and the loop finds which group's range contains the
        ' target. Example with counts 3, 0, 2 and target 5: i=1 covers 1..3, i=2 covers only 3,
        ' and i=3 covers 4..5, giving polyIndex 3 and localIndex 5-4+1 = 2. A zero count can only
        ' match a target of 0, and only when all earlier counts are also zero. With no match, both
        ' indices stay 0.
        For i = 1 To UBound(ProjectState.PolyIndexList, 1)
            If ProjectState.PolyIndexList(i) > 0 Then
                rangeStart = runningTotal + 1
            Else
                rangeStart = runningTotal
            End If
            runningTotal = runningTotal + ProjectState.PolyIndexList(i)
            If rangeStart <= targetIndex And targetIndex <= runningTotal Then
                polyIndex = i
                localIndex = targetIndex - rangeStart + 1
                Exit For
            End If
        Next

        ProjectState.bvp = ProjectState.bwo(polyIndex, localIndex)
        ProjectState.btf = ProjectState.bub(profileIndex)

        found = False
        ' Unlike ResolveSlot, the position check always runs here. It uses the slot's own axc and
        ' axd together with the poly index.
        If IndexHelper.bpx(ProjectState.bvp.axc, ProjectState.bvp.axd, polyIndex, ProjectState.bzf) Then
            found = True
        End If

        If Not found Then
            result = True
        Else
            ' The group key comes from the poly index, which plays the role of the level in
            ' ResolveSlot.
            groupKey = ProjectState.DetailModel.adl(polyIndex)
            For i = 1 To UBound(ProjectState.byg, 1)
                If ProjectState.byg(i).bpb = jointIndex Then
                    ProjectState.btf.Alias9 = StringTable.DecodeAt18376Len4() & CStr(ProjectState.byg(i).bpd)
                    Exit For
                End If
            Next

            ' Only the jx cache is filled here; no entry is added to Cache.kg.
            If Cache.jx.ContainsKey(groupKey) Then
                If Not Cache.jx(groupKey).ContainsKey(entryName) Then
                    Cache.jx(groupKey).Add(entryName, ProjectState.btf)
                End If
            Else
                entries = New Dictionary(Of String, Records.Profile)
                entries.Add(entryName, ProjectState.btf)
                Cache.jx.Add(groupKey, entries)
            End If

            result = True
        End If

        Return result

    End Function

End Class
End Namespace
