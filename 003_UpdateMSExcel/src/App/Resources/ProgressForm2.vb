' Runs the steps of a workbook update from a progress form. The form refuses to close while its
' Tag is non-empty. Shared helpers check a set of sheet addresses and build summaries from them.
' They also reload a binary model into ProjectState.PolyModel. Two helpers run the external tool
' at ProgressDialog.ExcelToolPath, wait for it to finish and then read its output through
' BinaryModelReader.
Namespace App.Resources
Partial Public Class ProgressForm2

    Public Sub New()
        InitializeComponent()
        ' The handlers are attached after InitializeComponent, so the form's controls already
        ' exist when Load and Activated fire.
        AddHandler Me.Load, AddressOf ProgressForm2_Load
        AddHandler Me.Activated, AddressOf ProgressForm2_Activated
    End Sub

    Private Sub ProgressForm2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any close attempt is cancelled while Tag holds a value, whether it comes from the user
        ' or from code.
        If Me.Tag <> "" Then
            e.Cancel = True
        End If
    End Sub

#Region "UpdateExcel"

    ''' <summary>
    ''' Returns True only when every address check passes, the five summaries are built and the
    ''' three project-level checks also pass. The cursor is restored on every path that does not
    ''' throw.
    ''' </summary>
    Private Shared Function SheetAddressValuationAreaValid() As Boolean
        Dim myCursor As Cursor
        Dim valid As Boolean = False
        myCursor = Cursor.Current
        Dim result As Boolean = False

        ' AndAlso stops at the first check that returns 0. For example, if CheckWorkbook returns
        ' 0, none of the later address checks run, no summary is built and the warning is shown.
        If WorkbookCheck.CheckAddress() <> 0 _
            AndAlso WorkbookCheck.CheckWorkbook() <> 0 _
            AndAlso WorkbookCheck.CheckAddress(0, ProjectState.PhysicalCont, ProjectState.BlockPhysLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(2, ProjectState.PhysicalCont, ProjectState.SectionPhysLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(1, ProjectState.BlockValCont, ProjectState.BlockValLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(0, ProjectState.EnvrnmntCont, ProjectState.EnvrnmntLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(1, ProjectState.SplCont, ProjectState.SplLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(0, ProjectState.CietyCont, ProjectState.CietyLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(1, ProjectState.CultPropCont, ProjectState.CultPropLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(2, ProjectState.SecurityCont, ProjectState.SecurityLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(3, ProjectState.TouristCont, ProjectState.TouristLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(4, ProjectState.GovtCont, ProjectState.GovtLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(5, ProjectState.EduCont, ProjectState.EduLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(6, ProjectState.MoveCont, ProjectState.MoveLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(7, ProjectState.SportCont, ProjectState.SportLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(0, ProjectState.OBCont, ProjectState.OBLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(1, ProjectState.SperCont, ProjectState.SperLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(2, ProjectState.InfraCont, ProjectState.InfraLoc) <> 0 _
            AndAlso WorkbookCheck.CheckAddress(3, ProjectState.CemeteryCont, ProjectState.CemeteryLoc) <> 0 Then
            ' The summaries are built before the project, facility and site checks. If one of
            ' those checks fails, the summaries already exist but the function still returns
            ' False.
            WorkbookCheck.BuildSummaryOne()
            WorkbookCheck.BuildSummaryTwo()
            WorkbookCheck.BuildSummaryThree()
            WorkbookCheck.BuildSummaryFour()
            WorkbookCheck.BuildSummaryFive()
            If WorkbookCheck.CheckAddress(ProjectState.ProjectCont, ProjectState.ProjectLoc) <> 0 _
                AndAlso WorkbookCheck.CheckAddress(ProjectState.AddFacCont, ProjectState.AddFacLoc) <> 0 _
                AndAlso WorkbookCheck.CheckAddress(ProjectState.SiteCont, ProjectState.SiteLoc) <> 0 Then
                valid = True
            End If
        End If
        If valid = False Then
            MsgBox(StringTable.DecodeAt5904Len34(), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "")
        End If
        result = valid
        Cursor.Current = myCursor
        Return result
    End Function

    Private Shared Function UpdateValAreaGIS() As Boolean
        Dim myCursor As Cursor
        Dim valid As Boolean = False
        myCursor = Cursor.Current
        Dim result As Boolean = False

        ' A new Budget replaces whatever model was there before, so the loads below fill a fresh,
        ' reset object rather than adding to old data.
        ProjectState.PolyModel = New Catalog.Budget
        ProjectState.PolyModel.Reset()
        ' The loaders run in this fixed sequence. None of their return values is examined.
        BinaryModelReader.LoadTileBlocks()
        BinaryModelReader.LoadHeightBlocks()
        BinaryModelReader.LoadSectorBlocks()
        BinaryModelReader.LoadSurfaceBlocks()
        BinaryModelReader.LoadRouteRecords()
        BinaryModelReader.LoadTileAndOverlayData()
        BinaryModelReader.LoadSectorIndex()
        BinaryModelReader.LoadTileAndHeightData()
        BinaryModelReader.ReadPrimaryTable()
        BinaryModelReader.ReadSecondaryTable()
        BinaryModelReader.ReadPairedTables()
        BinaryModelReader.ReadTertiaryTable()
        BinaryModelReader.LoadQuadGrid()
        BinaryModelReader.LoadExtendedGrid()
        BinaryModelReader.ReadQuaternaryTable()
        BinaryModelReader.LoadPrimaryGrid()
        BinaryModelReader.LoadSecondaryGrid()
        BinaryModelReader.LoadVolumeGrid()
        ' The result is set to True unconditionally, so it signals only that no load threw an
        ' exception.
        valid = True
        result = valid
        Cursor.Current = myCursor
        Return result
    End Function

    Private Shared Function updateValuationData() As Boolean
        Dim prgrs As System.Diagnostics.Process
        Dim ans As Boolean
        Dim firstArg, secondArg, thirdArg, fourthArg As String
        Dim validData As Boolean = False

        ' Each of the four arguments starts with the same default value. It is replaced by the
        ' alternative value only when its matching GlobalFlags option is True.
        firstArg = StringTable.DecodeAt32Len2()
        secondArg = StringTable.DecodeAt32Len2()
        thirdArg = StringTable.DecodeAt32Len2()
        fourthArg = StringTable.DecodeAt32Len2()
        If GlobalFlags.FirstOption = True Then
            firstArg = StringTable.DecodeAt44Len2()
        End If
        If GlobalFlags.SecondOption = True Then
            secondArg = StringTable.DecodeAt44Len2()
        End If
        If GlobalFlags.ThirdOption = True Then
            thirdArg = StringTable.DecodeAt44Len2()
        End If
        If GlobalFlags.FourthOption = True Then
            fourthArg = StringTable.DecodeAt44Len2()
        End If
        Dim toolPath As String = ProgressDialog.ExcelToolPath
        ' The command line is a fixed prefix, then SettingTextOne, then the four arguments, each
        ' preceded by the same separator.
        prgrs = System.Diagnostics.Process.Start(toolPath, StringTable.DecodeAt5554Len8() & ProjectState.SettingTextOne & StringTable.DecodeAt292Len2() & firstArg & StringTable.DecodeAt292Len2() & secondArg & StringTable.DecodeAt292Len2() & thirdArg & StringTable.DecodeAt292Len2() & fourthArg)
        ' The form waits until the tool exits, so the output read below is complete. The exit code
        ' is not inspected.
        prgrs.WaitForExit()
        prgrs.Close()
        prgrs.Dispose()

        ans = False
        ' The result depends only on whether BinaryModelReader can read the tool's output.
        ans = BinaryModelReader.ReadModelOutput()
        validData = ans
        Return validData
    End Function

    Private Shared Function updateStatusData() As Boolean
        Dim toolPath As String = ProgressDialog.ExcelToolPath
        Dim prgrs As System.Diagnostics.Process
        Dim ans, validData As Boolean

        ' This call follows the same pattern as updateValuationData but uses a different prefix.
        ' It passes AppState.Status and AppState.Level instead of the four option arguments.
        prgrs = System.Diagnostics.Process.Start(toolPath, StringTable.DecodeAt5484Len8() & ProjectState.SettingTextOne & StringTable.DecodeAt292Len2() & AppState.Status & StringTable.DecodeAt292Len2() & AppState.Level)
        prgrs.WaitForExit()
        prgrs.Close()
        prgrs.Dispose()

        ans = False
        ans = BinaryModelReader.ReadStatusOutput()
        ' The string table is collected only after the status output has been read successfully.
        ' On failure it is left untouched.
        If ans Then
            BinaryModelReader.CollectStringTable()
        End If
        validData = ans
        Return validData
    End Function

#End Region 'UpdateExcel
End Class
End Namespace
