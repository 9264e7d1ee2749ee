' Collects conversion messages in a growable string array and, when a run ends, offers to show
' them. Entries are stored from index 1 to LogNum, and the array grows or shrinks in blocks of
' LogAddNum. DisplayLog reads the shared ConvLog and asks the user only when it holds at least one
' entry.
Imports System.Windows.Forms

Namespace UpdateMSExcel
Public Class Convertlog
    Public Structure ConvertLogStructure
        'メッセージ格納用構造体
        Private Const LogAddNum As Integer = 5000 'ログ追加数
        Private LogMax As Integer
        Public LogNum As Integer
        Public LogItem() As String

        Public Sub Initialize()
            LogNum = 0
            LogMax = LogAddNum
            ' ReDim with 5000 gives indices 0 to 5000; index 0 is never written.
            ReDim LogItem(LogMax)
        End Sub

        Public Sub AddItem(ByVal LogText As String)
            LogNum += 1
            ' For example, the 5001st message raises LogMax to 10000 and keeps the existing
            ' entries.
            If LogNum > LogMax Then
                LogMax = LogMax + LogAddNum
                ReDim Preserve LogItem(LogMax)
            End If
            LogItem(LogNum) = LogText
        End Sub

        Public Sub DeleteLastItem()
            If LogNum <= 0 Then Exit Sub
            LogNum -= 1
            If LogNum = 0 Then
                LogNum = 0
                LogMax = LogAddNum
                ReDim LogItem(LogMax)
            Else
                ' Capacity drops one block only when the count falls more than a block below it,
                ' so LogMax 10000 with LogNum 4999 shrinks to 5000.
                If LogNum < (LogMax - LogAddNum) Then
                    LogMax = LogMax - LogAddNum
                    ReDim Preserve LogItem(LogMax)
                End If
                ' Blanks the slot that was just removed, when it is still inside the array.
                If (LogNum + 1) < LogMax Then
                    LogItem(LogNum + 1) = ""
                End If
            End If
        End Sub
    End Structure

    Public Shared ConvLog As ConvertLogStructure

    Public Shared Sub DisplayLog(ByVal ConvFlag As Boolean)
        Dim title As String = ""
        Dim rtn As MsgBoxResult
        Dim t As LogForm

        title = Commons.ProductName
        ' When the log is empty, nothing is shown.
        If ConvLog.LogNum > 0 Then
            Dim mtext As String = ""
            If ConvFlag Then
                mtext = "変換が終了しました。" & vbCrLf & "変換ログを表示しますか？"
            Else
                mtext = "変換に失敗しました！！！" & vbCrLf & "変換できた所までのログを表示しますか？"
            End If
            rtn = MsgBox(mtext, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, title)
            If rtn = MsgBoxResult.Yes Then
                t = New LogForm
                t.ShowDialog()
                t.Dispose()
            End If
        End If
    End Sub
End Class
End Namespace
