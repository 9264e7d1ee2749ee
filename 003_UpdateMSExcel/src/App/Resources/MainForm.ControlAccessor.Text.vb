' Gives MainForm a nested helper, ControlAccessor, whose shared functions all forward to the
' Visual Basic runtime's Operators.CompareString. It also has one routine that releases a form's
' _components field before the form itself. Each caller picks the comparison mode per call through
' the third Boolean argument, so results do not depend on the project's Option Compare setting.
' The release routine takes the form as Object plus a flag, and it reads the form's _components
' field only when that flag is True. The file ends with five value-type records that hold fields
' only and have no methods.
Imports Microsoft.VisualBasic.CompilerServices

Namespace App.Resources
Partial Public Class MainForm
    Inherits Form

    Partial Friend Class ControlAccessor

        ''' <summary>
        ''' Returns -1 when s sorts before t, 0 when they are equal and 1 when s sorts after t. With
        ''' u True the comparison uses the current culture and ignores case, kana type and width, so
        ''' CompareText01("abc", "ABC", True) gives 0. With u False it compares code units in order,
        ''' so the same pair gives 1, because "a" is 97 and "A" is 65.
        ''' </summary>
        Friend Shared Function CompareText01(s As String, t As String, u As Boolean) As Integer
            ' A Nothing argument is treated as an empty string rather than throwing.
            ' CompareText01(Nothing, "", False) is 0 and CompareText01(Nothing, "x", False) is -1.
            Return Operators.CompareString(s, t, u)
        End Function 'CompareText01

        ''' <summary>
        ''' Has the same body as CompareText01, so for identical arguments it returns identical
        ''' results; the same holds for every numbered variant below.
        ''' </summary>
        Friend Shared Function CompareText02(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText03(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText04(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function


        ''' <summary>
        ''' Releases a MainForm in two steps. When t is True and _components is set, that field goes
        ''' to ReleaseObject first; then ReleaseObject receives the form with the same flag. s must
        ''' be a MainForm whenever t is True: the cast throws InvalidCastException for any other
        ''' type, and a Nothing s fails on the field access.
        ''' </summary>
        Friend Shared Sub ReleaseForm(s As Object, t As Boolean)
            ' AndAlso evaluates the cast only when t is True. With t False, s can be any object
            ' and passes straight to the final call.
            If t AndAlso DirectCast(s, MainForm)._components IsNot Nothing Then
                ' Runs first, so the component container is passed to ReleaseObject before the
                ' form itself. A Nothing _components is skipped rather than passed on.
                ReleaseObject(DirectCast(s, MainForm)._components)
            End If
            ' Reached on every path, whatever t is and whether or not _components was set, and it
            ' forwards t unchanged.
            ReleaseObject(s, t)

        End Sub 'ReleaseForm

        ''' <summary>
        ''' With u True the result follows the thread's current culture, so the same two strings can
        ''' order differently under different regional settings. Pass u False when an ordering must
        ''' be the same everywhere.
        ''' </summary>
        Friend Shared Function CompareText05(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText06(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText07(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText08(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText09(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText10(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText11(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText12(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText13(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText14(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        ''' <summary>
        ''' The result is always -1, 0 or 1 rather than a distance between the strings, so callers
        ''' should test only its sign or compare it with zero.
        ''' </summary>
        Friend Shared Function CompareText15(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText16(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText17(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText18(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText19(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText20(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText21(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText22(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText23(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText24(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText25(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText26(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText27(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText28(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText29(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText30(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        ''' <summary>
        ''' The strings need not be the same length. With u False a string that is a prefix of the
        ''' other sorts first, so "ab" against "abc" gives -1.
        ''' </summary>
        Friend Shared Function CompareText31(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText32(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText33(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText34(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText35(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText36(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText37(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText38(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText39(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText40(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText41(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText42(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText43(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText44(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText45(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText46(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText47(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText48(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText49(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        ''' <summary>
        ''' Width is ignored when u is True, so a full-width letter and its ordinary form compare as
        ''' 0. With u False they differ by code unit and give a nonzero result.
        ''' </summary>
        Friend Shared Function CompareText50(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText51(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText52(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText53(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText54(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText55(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText56(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText57(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText58(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText59(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText60(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText61(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText62(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText63(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText64(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText65(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText66(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText67(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText68(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText69(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText70(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText71(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText72(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        Friend Shared Function CompareText73(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function

        ''' <summary>
        ''' Like every other CompareText function, it is Shared and keeps no state, so callers need
        ''' no ControlAccessor instance.
        ''' </summary>
        Friend Shared Function CompareText74(s As String, t As String, u As Boolean) As Integer
            Return Operators.CompareString(s, t, u)
        End Function


    End Class

    ''' <summary>
    ''' Holds two Integer positions, an Integer Zoom and six Double bounds and scales. As a
    ''' Structure, each assignment or by-value pass copies all nine fields, so changing a copy
    ''' leaves the original untouched. A new Slot starts with every field at zero.
    ''' </summary>
    Private Structure Slot
        Public Left As Integer
        Public Top As Integer
        Public Zoom As Integer
        Public MinX As Double
        Public MinY As Double
        Public MaxX As Double
        Public MaxY As Double
        Public ScaleX As Double
        Public ScaleY As Double
    End Structure

    ''' <summary>
    ''' Private to MainForm, so only MainForm and its nested types can use it. It pairs a Double
    ''' value with two Integer fields, all zero by default.
    ''' </summary>
    Private Structure Sample
        Public Value As Double
        Public Index As Integer
        Public Frame As Integer
    End Structure

    ''' <summary>
    ''' Friend, so any code in the assembly can use it. A default Cell has every Double at 0 and
    ''' IsVisible False.
    ''' </summary>
    Friend Structure Cell
        Friend Angle As Double
        Friend OffsetX As Double
        Friend OffsetY As Double
        Friend ScaleX As Double
        Friend ScaleY As Double
        Friend Rotation As Double
        Friend IsVisible As Boolean
    End Structure

    ''' <summary>
    ''' Holds fourteen fields: ten Double, two Single, one Boolean and one String. Copying a Cell2
    ''' copies the Label reference rather than the text; strings are immutable, so neither copy can
    ''' change the other's Label text.
    ''' </summary>
    Friend Structure Cell2
        Friend Minimum As Double
        Friend Maximum As Double
        ''' <summary>
        ''' The brackets let the keywords Step and End serve as field names.
        ''' </summary>
        Friend [Step] As Double
        Friend Origin As Double
        ''' <summary>
        ''' Tension and Weight are Single while their neighbours are Double. Mixed arithmetic widens
        ''' the Single to Double, so storing such a result back into these fields needs CSng under
        ''' Option Strict On.
        ''' </summary>
        Friend Tension As Single
        Friend Lower As Double
        Friend Upper As Double
        Friend Mean As Double
        Friend Deviation As Double
        Friend Weight As Single
        Friend Start As Double
        Friend [End] As Double
        Friend IsEnabled As Boolean
        ''' <summary>
        ''' Label is the only reference-type field, so in a default Cell2 it is Nothing while every
        ''' numeric field is zero and IsEnabled is False.
        ''' </summary>
        Friend Label As String
    End Structure

    ''' <summary>
    ''' The fields are Public, but the Friend structure limits them to the assembly. Tag is an
    ''' Integer stored beside the three Double coordinates, and all four start at zero.
    ''' </summary>
    Friend Structure Vector3Sample
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Tag As Integer
    End Structure

End Class
End Namespace
