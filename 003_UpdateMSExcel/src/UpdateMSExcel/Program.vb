' Starts the application behind a license check. Main finds the folder of the running assembly and
' lets SCNPIn register the program and request a license. It opens MainForm only when one of the
' queried options is licensed, and finally calls SCNPOut, which releases the license unless a code
' file sits beside the assembly. When SCNPIn returns False, Main returns at once and SCNPOut is
' not called.
Imports System
Imports Microsoft.VisualBasic
Imports System.Reflection
Imports System.IO
Imports ClientDll

Namespace UpdateMSExcel
Public Class Program
    Public Shared apn As String = "SSC-モデル編集 for ARCHICAD21"
    Public Shared ID As Integer = 27000

    <STAThread()> _
    Public Shared Sub Main()

        Dim onewk2 As String
        Dim LicenseFlag As Boolean = False
        Dim Sansyou As String = System.Reflection.Assembly.GetExecutingAssembly.Location.ToString
        onewk2 = Sansyou.Substring(0, Sansyou.LastIndexOf("\") + 1)
        ' GetDirectoryName leaves no trailing backslash, so SCNPOut adds one before building its
        ' file pattern.
        onewk2 = Path.GetDirectoryName(Sansyou)

        If Not Program.SCNPIn(onewk2, LicenseFlag) Then
            Exit Sub
        End If
        If LicenseFlag Then
            Application.Run(New MainForm)
        Else
            MessageBox.Show("オプションを所有していません。" + vbLf + "プログラムを終了します。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        SCNPOut(onewk2)
    End Sub

    Private Overloads Shared Function SCNPIn(ByVal appPath As String, ByRef OptionFlag As Boolean) As Boolean
        Dim retCode As Integer
        Dim bRtn As Boolean
        Dim query() As Integer = New Integer(1) {0, 1}
        Dim solarCeil() As String = New String(1) {"", "エクセルファイル更新(SS3)"}
        Dim solarName As String = "ArchiCAD.exe"
        Dim ad As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        retCode = ScnpHaspCode.ScnpHaspCodeSetAppInfo(ID, apn, ad.FileMajorPart, ad.FileMinorPart, ad.FilePrivatePart, False, appPath, Commons.ProductName, solarName, True)
        If retCode = -1 Then
            ' Index 0 of query and solarCeil is skipped, so only option 1 is named here and later
            ' checked.
            For i As Integer = 1 To query.GetUpperBound(0)
                ScnpHaspCode.ScnpHaspCodeSetOptionName(query(i), solarCeil(i), 0)
            Next
            ' With ScnpFlag set, a return code of -101 after the first request triggers exactly
            ' one more request.
            If ScnpHaspCode.ScnpFlag Then
                bRtn = ScnpHaspCode.ScnpHaspCodeGetLicense(False)
                If SCNP.GetLicenseRetCode = -101 Then
                    bRtn = ScnpHaspCode.ScnpHaspCodeGetLicense(False)
                End If
            Else
                bRtn = ScnpHaspCode.ScnpHaspCodeGetLicense(False)
            End If
            If bRtn = True Then
                For i As Integer = 1 To query.GetUpperBound(0)
                    If ScnpHaspCode.ScnpHaspCodeCheckOption(query(i), False) Then
                        OptionFlag = True
                    End If
                Next
                Return True
            Else
                ' A failed request shows a message only for return code -52; other failures return
                ' False without one.
                If SCNP.GetLicenseRetCode = -52 Then
                    MessageBox.Show("ライブアップデート終了後、再度実行してください", apn)
                End If
            End If
        ElseIf retCode = 2 Then
            Dim showurlDlg As New ShowURL
            showurlDlg.ShowDialog()
        End If
        Return False
    End Function

    Private Shared Sub SCNPOut(ByVal appPath As String)
        Dim l As Long = ID
        Dim w As String = appPath
        If Right(w, 1) <> "\" Then w = w & "\"
        ' Dir returns the first match of, for example, <folder>\27000.code*, or an empty string;
        ' with no match w stays the folder itself, FileExists reports False and the license is
        ' released.
        w = w & Dir(w & CStr(l) & ".code*")
        If Not My.Computer.FileSystem.FileExists(w) Then
            Call ScnpHaspCode.ScnpHaspCodeGetLicense(True)
            Call SCNP.scnpReleaceLIcense(False)
        End If
    End Sub
End Class
End Namespace
