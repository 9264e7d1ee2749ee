' Shows a dialog with two centred buttons: one opens the download page in the browser and closes,
' the other just closes.
Imports System.Diagnostics
Namespace UpdateMSExcel
Public Class ShowURL

    ''' <summary>
    ''' Pixel gap between the two buttons, used both for centring them and for placing btEnd.
    ''' </summary>
    Const spc As Integer = 5

    Public Sub New()

        ' この呼び出しは Windows フォーム デザイナに必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
        Call Me.Init()
    End Sub

    Private Sub Init()
        Me.Icon = My.Resources.SC
        Me.Text = Program.apn
        Dim one As Integer
        Dim tow As Integer
        Dim thw As Integer
        one = Me.ClientSize.Width
        tow = Me.btOpen.Width
        thw = Me.btEnd.Width
        ' Left edge that centres both buttons and the gap; with client width 300 and buttons 75
        ' wide, 150 - 155/2 = 72.5, which CType rounds to even, giving 72.
        thw = CType((one / 2) - ((tow + spc + thw) / 2), Integer)
        Me.btOpen.Location = New Point(thw, Me.btOpen.Location.Y)
        Me.btEnd.Location = New Point(Me.btOpen.Right + spc, Me.btOpen.Location.Y)
    End Sub

    Private Sub btOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOpen.Click
        Dim pathname As String = "http://www.vendor.example/contents/download/scnp/scnpupdate.html"
        Try
            Process.Start(pathname)
        Catch ex As System.ComponentModel.Win32Exception
            ' Mono on Linux does not hand a URL to the desktop's opener by itself.
            Process.Start("xdg-open", pathname)
        End Try
        Me.Close()
    End Sub

    Private Sub btEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEnd.Click
        Me.Close()

    End Sub

End Class
End Namespace
