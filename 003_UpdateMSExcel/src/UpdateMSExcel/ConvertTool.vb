' Static unit helpers. Lengths are converted using 304.8, the number of millimetres in a foot, so
' 304.8 mm becomes 1.0. Angles are converted using π/180, so 180 degrees becomes π.
Namespace UpdateMSExcel
Public Class ConvertTool

    'ミリメートルを変換
    Public Shared Function mm2inch(ByVal mm As Double) As Double
        mm2inch = mm / 304.8
    End Function

    'ミリメートルへ変換
    Public Shared Function inch2mm(ByVal inch As Double) As Double
        inch2mm = inch * 304.8
    End Function

    '角度をラジアンに変換
    Public Shared Function Ang2Rad(ByVal Rot As Double) As Double
        Ang2Rad = Rot * (Math.PI / 180.0#)
    End Function

    'ラジアンを角度に変換
    Public Shared Function Rad2Ang(ByVal Rot As Double) As Double
        Rad2Ang = Rot * 180.0# / Math.PI
    End Function
End Class
End Namespace
