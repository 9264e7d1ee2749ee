' Provides Shared, stateless conversions between millimetres and feet and between degrees and
' radians, each a single multiply or divide by a fixed factor.
Namespace App.Resources
Public Class UnitConverter




    ''' <summary>mm（ミリ）をft（フィート）に変換</summary>
    ''' <param name="mm">mm単位の値</param>
    ''' <returns>ft単位の値</returns>
    Public Shared Function MillimetersToFeet(ByVal mm As Double) As Double
        'Ex.)MillimetersToFeet(304.8) => 1
        Dim ft As Double = 0
        ' 304.8 is the exact number of millimetres in one international foot, e.g. 609.6 mm /
        ' 304.8 gives 2.
        ft = mm / 304.8
        Return ft

    End Function
    ''' <summary>ft（フィート）をmm（ミリ）に変換</summary>
    ''' <param name="ft">ft単位の値</param>
    ''' <returns>mm単位の値</returns>

    Public Shared Function FeetToMillimeters(ByVal ft As Double) As Double
        'Ex.)FeetToMillimeters(1) => 304.8
        Dim mm As Double = 0
        mm = ft * 304.8
        Return mm

    End Function
    ''' <summary>度（deg）=>ラジアン（rad）に変換</summary>
    ''' <param name="Degree">deg単位の値</param>
    ''' <returns>rad単位の値</returns>

    Public Shared Function DegreesToRadians(ByVal Degree As Double) As Double
        'Ex.)DegreesToRadians(180) => 3.14159265358979
        Dim Radian As Double = 0
        ' Math.PI / 180 is the number of radians per degree, e.g. 90 degrees gives about 1.5708.
        Radian = Degree * (Math.PI / 180)
        Return Radian

    End Function
    ''' <summary>ラジアン（rad）=>度（deg）に変換</summary>
    ''' <param name="Radian">rad単位の値</param>
    ''' <returns>deg単位の値</returns>
    Public Shared Function RadiansToDegrees(ByVal Radian As Double) As Double
        'Ex.)RadiansToDegrees(3.14159265358979) => 180
        Dim Degree As Double = 0
        ' Multiplies before dividing by Math.PI, e.g. 0.5 rad gives about 28.648 degrees.
        Degree = Radian * 180 / Math.PI
        Return Degree
    End Function

End Class
End Namespace
