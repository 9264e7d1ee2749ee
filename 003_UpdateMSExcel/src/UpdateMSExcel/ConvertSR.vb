' Runs one sheet update as three modal dialogs in a fixed order: materials, then member creation,
' then Excel conversion. The run stops at the first dialog that does not return OK. The shared log
' is reset and stamped with a start time first. On success, a completion line with the elapsed
' time is added and the user is offered the log. Any exception shows the failure prompt and
' returns False.
Namespace UpdateMSExcel
Public Class ConvertSR

    Public Shared Function Convert_new() As Boolean
        'シートの更新
        Dim RET As System.Windows.Forms.DialogResult
        Dim t As ConvertExcelForm
        Dim ConvertBuzai As Boolean
        Dim ErrorStop As Boolean
        Dim t2 As GetMaterialsForm
        Dim t3 As MakeBuzaiForm
        Dim sTime As DateTime, eTime As DateTime
        Dim betw As Long
        Dim ctime As String
        Dim ApplicationName As String
        ' The result stays False unless every step completes.
        Convert_new = False
        RET = System.Windows.Forms.DialogResult.Abort
        sTime = Now
        eTime = Now
        ApplicationName = Commons.ProductName
        Try
            '********************************************************
            ' 管理ファイルの読み込み
            '********************************************************
            Convertlog.ConvLog.Initialize()

            sTime = Now
            Convertlog.ConvLog.AddItem("***** " & ApplicationName & " 変換開始 (" & CStr(sTime) & ") *****")
            t2 = New GetMaterialsForm
            RET = t2.ShowDialog()
            t2.Dispose()
            t2 = Nothing
            ' Cancelling here returns False without offering the log.
            If RET <> System.Windows.Forms.DialogResult.OK Then
                Exit Function
            End If
            t3 = New MakeBuzaiForm
            RET = t3.ShowDialog()
            t3.Dispose()
            t3 = Nothing
            If RET <> System.Windows.Forms.DialogResult.OK Then
                Exit Function
            End If

            ConvertBuzai = False
            '********************************************************
            ' シートファイルの変換（1度に1シート変換する）
            '********************************************************
            t = New ConvertExcelForm
            RET = t.ShowDialog()
            t.Dispose()
            t = Nothing
            If RET <> System.Windows.Forms.DialogResult.OK Then
                Exit Function
            End If
            ErrorStop = False

            ' 処理が終わったらログを表示する
            If ErrorStop Then
                Call Convertlog.DisplayLog(False)
                Convert_new = False
                Exit Function
            End If
            eTime = Now
            ' Elapsed time is counted in whole seconds.
            betw = DateDiff(DateInterval.Second, sTime, eTime)

            ' For example, 125 seconds gives 125\60 = 2 minutes and 125 Mod 60 = 5, padded to
            ' "05", which yields "2分05秒".
            ctime = BasicTool.MyStrConvNarrow(Format((betw \ 60), "")) & "分" & BasicTool.MyStrConvNarrow(Microsoft.VisualBasic.Right("00" & Format((betw Mod 60), ""), 2)) & "秒"
            Convertlog.ConvLog.AddItem("***** " & ApplicationName & " 変換完了 (" & CStr(eTime) & ")(所要時間:" & ctime & ") *****")
            Call Convertlog.DisplayLog(True)
            Convert_new = True
        Catch
            Call Convertlog.DisplayLog(False)
            Convert_new = False
        End Try
    End Function

End Class
End Namespace
