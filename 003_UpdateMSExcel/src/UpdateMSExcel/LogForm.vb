' Shows the conversion log taken from Convertlog.ConvLog in a text box and lets the user save it
' to a text file or close the window. Load fills the box and puts "Init" in Tag. The first
' Activated clears Tag, and only after that will Button2 close the form. Two boolean flags stop
' each button's handler from running again while it is already running. When CloseCancelFlag is
' True, FormClosing refuses every close.
Namespace UpdateMSExcel
Public Class LogForm
    '
    Private Sub LogForm_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        If Me.Tag = "Init" Then
            Me.Tag = ""
            Me.BringToFront()
        End If
    End Sub
    '
    Private CloseCancelFlag As Boolean = False
    ''' <summary>
    ''' Runs for every close path, both Button2's call to Close and the window's own close button.
    ''' </summary>
    Private Sub LogForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If CloseCancelFlag = True Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    '
    Private Sub LogForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Tag = "Init"
        Me.Text = Commons.ProductName + "<変換ログ>"

        '
        DrawLogText()

        CloseCancelFlag = False

    End Sub

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        '連続起動抑止
        If ExecSwitch1 = True Then Exit Sub
        ' The flag is set before Try, so Finally always clears it; an exception from the dialog,
        ' the delete or the write therefore cannot leave the button permanently ignored.
        ExecSwitch1 = True
        Try

        'ファイル名指定ダイアログ
        Dim OutFPATH As String
        If SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            OutFPATH = SaveDlg.FileName
            If OutFPATH <> "" Then
                ' An existing file is sent to the Recycle Bin rather than overwritten, so the
                ' previous log stays recoverable. FileIO's DeleteFile is called directly, since
                ' Mono's My.Computer.FileSystem.DeleteFile looks for a folder of that name.
                If My.Computer.FileSystem.FileExists(OutFPATH) Then
                    Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(OutFPATH, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                End If

                '出力
                '
                Dim Lines() As String = Tbox.Lines
                ' FreeFile gives an unused file number. OpenMode.Output creates or truncates the
                ' file, and PrintLine writes each line followed by a line break. Finally closes
                ' the number even if a write throws. An empty text box gives UBound -1, so nothing
                ' is written and the file ends up empty.
                Dim fn As Integer = FreeFile()
                FileSystem.FileOpen(fn, OutFPATH, OpenMode.Output)
                Try
                Dim i As Long = 0
                For i = 0 To UBound(Lines)
                    PrintLine(fn, Lines(i))
                Next i

                '
                Finally
                    FileClose(fn)
                End Try
            End If
        End If
        '
        Finally
        ExecSwitch1 = False
        End Try

    End Sub

    Private Sub Button2_Click(sender As Object, e As System.EventArgs) Handles Button2.Click
        If ExecSwitch2 Then Exit Sub
        ExecSwitch2 = True

        ' While Tag still holds "Init", Activated has not yet run, so a click before the form is
        ' first activated does nothing.
        If Me.Tag <> "Init" And CloseCancelFlag = False Then Me.Close()

        ExecSwitch2 = False
    End Sub

    '
    '以下、ユーティリティ
    '
    '中間ログ表示
    Private Sub DrawLogText()

        Tbox.Clear()
        Tbox.ClearUndo()

        '
        Dim i As Integer
        ' Log items are indexed from 1 to LogNum, with a CRLF appended to each; a LogNum of 0
        ' leaves the box empty.
        For i = 1 To Convertlog.ConvLog.LogNum
            Tbox.AppendText(Convertlog.ConvLog.LogItem(i) + vbCrLf)
        Next i
    End Sub

    '
    '
    '
    Dim ExecSwitch1 As Boolean          '処理中チェック
    Dim ExecSwitch2 As Boolean          '処理中チェック
End Class
End Namespace
