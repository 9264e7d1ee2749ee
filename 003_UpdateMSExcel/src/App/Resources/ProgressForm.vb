' A progress form that cancels any attempt to close it while its Tag holds a non-empty value. The
' constructor attaches Activated and Load handlers after InitializeComponent. It also offers a
' step-size helper that picks a progress bar maximum from a number, and a shared lookup that maps
' short codes to longer text read from StringTable.
Namespace App.Resources
Partial Public Class ProgressForm

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Activated, AddressOf ProgressForm_Activated
        AddHandler Me.Load, AddressOf ProgressForm_Load
    End Sub

    Private Sub ProgressForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is cancelled until Tag is cleared, so code that sets Tag keeps the form open
        ' until it resets it.
        If Me.Tag <> "" Then
            e.Cancel = True
            Return
        End If
    End Sub

    ''' <summary>
    ''' Steps the maximum by range: up to 36 gives 24, above 36 up to 48 gives 24.5, and above 48
    ''' gives 25. For example, s = 40 returns 24.5. A NaN input matches no branch and returns 0.
    ''' </summary>
    Private Function DetProgBarMax(ByVal s As Single) As Single
        Dim progMax As Single = 0.0
        If s <= 36 Then
            progMax = 24
        ElseIf 36 < s And s <= 48 Then
            progMax = 24.5
        ElseIf 48 < s Then
            progMax = 25
        End If
        Return progMax
    End Function

    ''' <summary>
    ''' Compares s against each decoded code in order, and the first match selects the returned
    ''' text.
    ''' </summary>
    Public Shared Function LookupText(ByVal s As String) As String
        Dim t As String = ""
        Select Case s
            Case StringTable.DecodeAt44Len2()
                t = StringTable.ReadStringAt16068Length10()
            Case StringTable.DecodeAt56Len2()
                t = StringTable.ReadStringAt15920Length10()
            Case StringTable.DecodeAt36Len2()
                t = StringTable.ReadStringAt15856Length10()
            Case StringTable.DecodeAt60Len2()
                t = StringTable.ReadStringAt15596Length10()
            Case StringTable.DecodeAt98Len2()
                t = StringTable.ReadStringAt15546Length12()
            Case StringTable.DecodeAt110Len2()
                t = StringTable.ReadStringAt15408Length12()
            Case StringTable.DecodeAt122Len2()
                t = StringTable.ReadStringAt15208Length14()
            Case StringTable.DecodeAt8086Len2()
                t = StringTable.ReadStringAt14874Length14()
            Case StringTable.DecodeAt150Len2()
                t = StringTable.ReadStringAt14848Length10()
            Case StringTable.DecodeAt152Len2()
                t = StringTable.ReadStringAt14780Length10()
            Case StringTable.DecodeAt4Len2()
                t = StringTable.ReadStringAt14654Length10()
            Case StringTable.DecodeAt20Len2()
                t = StringTable.ReadStringAt14576Length10()
            Case StringTable.DecodeAt132Len2()
                t = StringTable.ReadStringAt14494Length12()
            Case StringTable.DecodeAt370Len2()
                t = StringTable.ReadStringAt14412Length12()
            Case StringTable.DecodeAt156Len2()
                t = StringTable.ReadStringAt14316Length12()
            Case StringTable.DecodeAt158Len2()
                t = StringTable.ReadStringAt12070Length12()
            Case StringTable.DecodeAt26Len2()
                t = StringTable.ReadStringAt11182Length8()
            Case StringTable.DecodeAt610Len2()
                t = StringTable.ReadStringAt11116Length8()
            Case StringTable.DecodeAt2142Len2()
                t = StringTable.ReadStringAt10980Length8()
            Case Else   ' Incorrect Entry
                ' Unmatched input returns the same text as the first case, so callers cannot tell
                ' an unknown code from that one.
                t = StringTable.ReadStringAt16068Length10()
        End Select
        Return t
    End Function

End Class
End Namespace
