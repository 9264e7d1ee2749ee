Imports UpdateMSExcel

Public Class ProgramTests
    <Fact>
    Public Sub MainRefusesTheLicenceAndNeverOpensMainForm()
        Using dialogs As New Dialogs(Sub(f, text) If TypeOf f Is ShowURL Then Dialogs.Click(f, "btEnd"))
            Program.Main()
            ' After btEnd is clicked, Seen holds only the ShowURL form, with Program.apn as its
            ' text.
            Assert.Equal({"ShowURL: " & Program.apn}, dialogs.Seen)
        End Using
    End Sub
End Class
