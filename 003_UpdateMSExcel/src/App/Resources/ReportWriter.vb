' Keeps report lines in a growable one-based string buffer shared through the Lines field. Once
' any lines exist, it asks whether to open a summary dialog.
Option Strict Off

Namespace App.Resources
Public Class ReportWriter

    ''' <summary>
    ''' Items is used from index 1 to Count and index 0 stays unused; the array grows and shrinks in
    ''' steps of BlockSize.
    ''' </summary>
    Public Structure LineBuffer
        Private Const BlockSize As Integer = 5000
        Public Count As Integer
        Public Items() As String
        Private Capacity As Integer

        Public Sub Reset()
            Count = 0
            Capacity = BlockSize
            ReDim Items(Capacity)
        End Sub

        Public Sub Add(ByVal text As String)
            Count += 1
            ' For example, after Reset the 5001st Add makes Count 5001, which exceeds Capacity
            ' 5000, so the array is extended to index 10000 with the existing lines kept.
            If Count > Capacity Then
                Capacity += BlockSize
                ReDim Preserve Items(Capacity)
            End If
            Items(Count) = text
        End Sub

        Public Sub RemoveLast()
            If Count > 0 Then
                Count -= 1
                If Count = 0 Then
                    Count = 0
                    Capacity = BlockSize
                    ReDim Items(Capacity)
                Else
                    ' Shrinks by one block only when Count falls more than a whole block below
                    ' Capacity, e.g. Count 4999 with Capacity 10000.
                    If Count < Capacity - BlockSize Then
                        Capacity -= BlockSize
                        ReDim Preserve Items(Capacity)
                    End If
                    If Count + 1 < Capacity Then
                        Items(Count + 1) = ""
                    End If
                End If
            End If
        End Sub
    End Structure

    Public Shared Lines As LineBuffer

    Public Shared Sub ConfirmAndShowReport(ByVal succeeded As Boolean)
        Dim title As String = ""
        title = AppSettings.AppTitle
        If Lines.Count > 0 Then
            Dim message As String = ""
            If succeeded Then
                message = StringTable.ReadSegment18988()
            Else
                message = StringTable.ReadSegment18528()
            End If

            If MsgBox(message, vbQuestion + vbYesNo, title) = vbYes Then

                Dim dialog As New SummaryDialog
                dialog.ShowDialog()
                dialog.Dispose()
            End If
        End If
    End Sub
End Class
End Namespace
