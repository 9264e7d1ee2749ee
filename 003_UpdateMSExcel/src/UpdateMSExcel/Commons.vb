' Shared, process-wide settings that other classes read and write without creating an instance:
' conversion flags, a log-file structure, Revit origin offsets and the Excel path.
Namespace UpdateMSExcel
Public Class Commons
    Public Shared ConvFugoFlag As Boolean
    Public Shared BuzaiFlag As String
    Public Shared ConvFugo As SIRCADReadFile.ReadLogFileStructure
    Public Shared ConvBeam As Boolean
    Public Shared ConvBrace As Boolean
    Public Shared ConvSlab As Boolean
    Friend Shared ProductName As String = "エクセルファイルの更新(SS3)"
    Friend Shared SystemName As String = "エクセルファイルの更新(SS3)"
    ''' <summary>
    ''' The origin offsets start at zero until some other code assigns them.
    ''' </summary>
    Public Shared RevitOriginX As Double = 0
    Public Shared RevitOriginY As Double = 0
    Public Shared RevitOriginZ As Double = 0
    Public Shared ExcelPath As String = ""
End Class
End Namespace
