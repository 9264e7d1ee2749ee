Imports UpdateMSExcel

''' <summary>The log that ConvertSR offers at the end: LogForm shows it and saves it.</summary>
Public Class LogTests
    <Fact>
    Public Sub SaveWritesTheLogOverAnExistingFile()
        ' A fresh name in the temp folder keeps repeated or parallel runs from sharing one file.
        Dim target As String = Path.Combine(Path.GetTempPath(), "UpdateMSExcel-log-" & Guid.NewGuid().ToString("N") & ".txt")
        ' Starting with other text proves that Save replaces an existing file rather than failing
        ' on it or appending to it.
        File.WriteAllText(target, "old log")
        Convertlog.ConvLog.Initialize()
        Convertlog.ConvLog.AddItem("line one")
        Convertlog.ConvLog.AddItem("line two")
        Using dialogs As New Dialogs(
            Sub(f, text)
                If f.GetType().Name = "MessageBoxForm" Then
                    Dialogs.Click(f, If(text.Contains("ログ"), "Yes", "OK"))
                ElseIf TypeOf f Is LogForm Then
                    ' Its buttons work once the form has been activated, as a user sees it.
                    Dim ready As New Timer With {.Interval = 50}
                    AddHandler ready.Tick, Sub()
                                               ' The timer ticks every 50 ms until Tag is blank,
                                               ' and Dispose then stops it, so each button is
                                               ' clicked just once.
                                               If CStr(f.Tag) <> "" Then Return
                                               ready.Dispose()
                                               Dialogs.Click(f, "Button1")
                                               Dialogs.Click(f, "Button2")
                                           End Sub
                    ready.Start()
                ElseIf text = "Save As" Then
                    ' The editable combo box is the file-name field, and typing the target there
                    ' picks the file to overwrite.
                    Dialogs.Find(Of ComboBox)(f, Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = target
                    f.BeginInvoke(Sub() Dialogs.Click(f, "Save"))
                End If
            End Sub)
            Convertlog.DisplayLog(True)
        End Using
        ' The two items come back in order, followed by one empty line.
        Assert.Equal({"line one", "line two", ""}, File.ReadAllLines(target))
    End Sub
End Class
