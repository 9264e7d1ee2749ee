' Collects the program's named constants: its name and prefixes, data file names, strings
' beginning with a dollar sign, settings keys, geometric defaults and tolerances, and bit masks
' written as sums of powers of two. Module members are shared and can be used without
' qualification, so code tests flag words against these masks by name. SettingsName and
' ActiveVersion are variables rather than constants.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Namespace App.Resources
Module ProjectConstants

	'Main汎用用変数------------------------------------------

	'Program name
	Public Const AppKey As String = "SIRCAD"
    Public Const ShortPrefix As String = "sir"

	'ファイル名
	Public Const LzhDataFile As String = "DATA.LZH"
	Public Const CabDataFile As String = "DATA.CAB"
	Public Const TitleDataFile As String = "DATA.TTL"


	Public Const Poly3DSection As String = "$Poly3D$"
	Public Const Poly3D2Section As String = "$Poly3D2"

	Public Const DetailSection As String = "$Detail$"
	Public Const DetailLinkSection As String = "$DetailLink$"
	Public Const Detail2ColSection As String = "$Detail2_Col"
	Public Const Detail2GirSection As String = "$Detail2_Gir"
	Public Const DetailKisoSection As String = "$Detail_Kiso$"
	Public Const DetailKuiSection As String = "$Detail_Kui$"
    Public Const MateConcFile As String = "$MateFileConc"
    Public Const MateBarFile As String = "$MateFileBar"
    Public Const MateSteelFile As String = "$MateFileSteel"

    Public Const SettingsKey As String = "SIRCAD Setting"
    Public Const AltSettingsKey As String = "SSC Setting"


	'SystemCommon変数
    Public Const DefaultExtent As Double = 2000
    ''' <summary>
    ''' LinearTolerance (1e-5) is ten times AngularTolerance (1e-6).
    ''' </summary>
    Public Const LinearTolerance As Double = 0.00001
    Public Const AngularTolerance As Double = 0.000001
    ''' <summary>
    ''' Unlike the constants around it, this is a writable field; it holds Nothing until code
    ''' assigns it.
    ''' </summary>
    Public SettingsName As String


	'------------------------------------------------------------------------------------
	'  変数2の内容
	'------------------------------------------------------------------------------------
	Public Const Var2Flag128 As Long = 1 * 2 ^ 7
	Public Const Var2Flag64 As Long = 1 * 2 ^ 6
	Public Const Var2Flag32 As Long = 1 * 2 ^ 5
	Public Const Var2Flag256 As Long = 1 * 2 ^ 8
    Public Const Var2Flag256B As Long = 1 * 2 ^ 8

	'------------------------------------------------------------------------------------
	'  変数3の内容
	'------------------------------------------------------------------------------------
    Public Const Var3Flag64 As Integer = 1 * 2 ^ 6
    ''' <summary>
    ''' Two bits combined: 64 + 32 = 96. (x And Var3Flag96) &lt;&gt; 0 matches either bit, while (x
    ''' And Var3Flag96) = Var3Flag96 requires both.
    ''' </summary>
    Public Const Var3Flag96 As Integer = 1 * 2 ^ 6 + 1 * 2 ^ 5

	'------------------------------------------------------------------------------------
	'  変数68の内容
	'------------------------------------------------------------------------------------
    Public Const Var68Flag32 As Long = 1 * 2 ^ 5
    Public Const Var68Flag64 As Integer = 1 * 2 ^ 6

	'------------------------------------------------------------------------------------
	'  変数227の内容
	'------------------------------------------------------------------------------------
    Public Const Var227Flag8 As Long = 1 * 2 ^ 3
    Public Const Var227Flag64 As Long = 1 * 2 ^ 6

    ''' <summary>
    ''' Several names in this group share a value: 128, 96 and 256 each appear more than once.
    ''' Var227Flag12 = 4 + 8 overlaps Var227Flag8, and Var227Flag6 = 2 + 4 overlaps Var227Flag12, so
    ''' one set bit can match more than one mask under And.
    ''' </summary>
    Public Const Var227Flag256 As Long = 1 * 2 ^ 8
    Public Const Var227Flag128 As Long = 1 * 2 ^ 7
    Public Const Var227Flag96 As Long = 1 * 2 ^ 6 + 1 * 2 ^ 5
    Public Const Var227Flag128B As Long = 1 * 2 ^ 7
    Public Const Var227Flag32 As Long = 1 * 2 ^ 5
    Public Const Var227Flag96B As Long = 1 * 2 ^ 6 + 1 * 2 ^ 5
    Public Const Var227Flag12 As Long = 1 * 2 ^ 2 + 1 * 2 ^ 3
    Public Const Var227Flag6 As Long = 1 * 2 ^ 1 + 1 * 2 ^ 2

    Public Const Var227Flag96C As Long = 1 * 2 ^ 6 + 1 * 2 ^ 5
    Public Const Var227Flag256B As Long = 1 * 2 ^ 8
    Public Const Var227Flag256C As Long = 1 * 2 ^ 8

    Public Const AuxFlag01 As Long = 1 * 2 ^ 7 + 1 * 2 ^ 5
    Public Const AuxFlag02 As Long = 1 * 2 ^ 7
    Public Const AuxFlag03 As Long = 1 * 2 ^ 8
    Public Const AuxFlag05 As Long = 1 * 2 ^ 7
    Public Const AuxFlag04 As Long = 1 * 2 ^ 7
    Public Const AuxFlag06 As Long = 1 * 2 ^ 7 + 1 * 2 ^ 5
    Public Const AuxFlag07 As Long = 1 * 2 ^ 3
    Public Const AuxFlag08 As Long = 1 * 2 ^ 7
    Public Const AuxFlag09 As Long = 1 * 2 ^ 6
    Public Const AuxFlag10 As Long = 1 * 2 ^ 6 + 1 * 2 ^ 5
    Public Const AuxFlag11 As Long = 1 * 2 ^ 6
    Public Const AuxFlag12 As Long = 1 * 2 ^ 6 + 1 * 2 ^ 5
    Public Const AuxFlag13 As Long = 1 * 2 ^ 6 + 1 * 2 ^ 5
    Public Const AuxFlag14 As Long = 1 * 2 ^ 6
    ''' <summary>
    ''' Four bits: 4096 + 1024 + 512 + 64 = 5696. AuxFlag17 below likewise sums to 2048 + 1024 + 256
    ''' + 64 = 3392.
    ''' </summary>
    Public Const AuxFlag15 As Long = 1 * 2 ^ 12 + 1 * 2 ^ 10 + 1 * 2 ^ 9 + 1 * 2 ^ 6
    Public Const AuxFlag16 As Long = 1 * 2 ^ 6
    Public Const AuxFlag17 As Long = 1 * 2 ^ 11 + 1 * 2 ^ 10 + 1 * 2 ^ 8 + 1 * 2 ^ 6

    '======================== Main汎用変数======================================

    Friend ActiveVersion As Integer = 1
End Module

End Namespace
