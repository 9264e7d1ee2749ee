' Wraps single Visual Basic runtime, .NET string, math and date calls, and a few Windows Forms
' property setters, as shared functions that pass their arguments straight through and return the
' callee's result unchanged. String helpers take the text as Object and cast it with DirectCast,
' array helpers take an untyped Array, and control helpers cast an Object to Label, ProgressBar or
' Control before acting, so a wrong runtime type raises InvalidCastException at the call. No
' member holds state, so the functions can be called in any order. The exception is the
' ProgressBar setters, whose range rules make the order of Minimum, Maximum and Value assignments
' matter. Many members share one body under numbered names and behave identically.
Namespace App.Resources
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Partial Friend Class ControlAccessor
        ''' <summary>
        ''' Returns the highest index of dimension t, where t counts from 1. For a one-dimensional
        ''' array declared as Dim a(4), ArrayUpperBound(a, 1) gives 4, and a zero-length array gives
        ''' -1.
        ''' </summary>
        Friend Shared Function ArrayUpperBound(s As Array, t As Integer) As Integer
            ' UBound throws ArgumentNullException when s is Nothing and RankException when t is
            ' below 1 or above the array's rank, so t = 2 on a one-dimensional array fails rather
            ' than returning a value.
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Returns -1, 0 or 1 as s sorts before, equal to or after t. When u is True the comparison
        ''' is case-insensitive (Text); when False it compares character codes (Binary).
        ''' </summary>
        Friend Shared Function CompareStrings(s As String, t As String, u As Boolean) As Integer
            ' With u = True, StrComp("abc", "ABC") is 0. With u = False it is 1, because in Binary
            ' mode "a" (code 97) sorts after "A" (code 65).
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Same body as CompareStrings. StrComp treats a Nothing argument as an empty string, so
        ''' CompareStrings2(Nothing, "", False) returns 0 rather than throwing.
        ''' </summary>
        Friend Shared Function CompareStrings2(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Same contract as ArrayUpperBound: for Dim g(2, 5), dimension 1 gives 2 and dimension 2
        ''' gives 5.
        ''' </summary>
        Friend Shared Function ArrayUpperBound2(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Returns t after copying into it the leading elements of s that fit, the same copy ReDim
        ''' Preserve performs. Growing a 3-element array into a 5-element t keeps the first 3 values
        ''' and leaves the last 2 at their defaults; shrinking keeps only as many as t holds.
        ''' </summary>
        Friend Shared Function PreserveArray(s As Array, t As Array) As Array
            ' Both arrays must have the same rank, and for multi-dimensional arrays only the last
            ' dimension may differ in size; otherwise CopyArray throws instead of copying.
            Return Microsoft.VisualBasic.CompilerServices.Utils.CopyArray(s, t)
        End Function

        ''' <summary>
        ''' Dimension numbers are 1-based even though element indexes are 0-based, so
        ''' ArrayUpperBound3(a, 0) raises RankException.
        ''' </summary>
        Friend Shared Function ArrayUpperBound3(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Text mode compares using the current culture's rules, so the result for accented letters
        ''' can change with the thread culture. Binary mode gives the same order on every machine.
        ''' </summary>
        Friend Shared Function CompareStrings3(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' For an array created with a nonzero lower bound through Array.CreateInstance, the upper
        ''' index itself is returned, not the element count. A (1 To 3) dimension yields 3.
        ''' </summary>
        Friend Shared Function ArrayUpperBound4(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Binary ordering compares character codes one at a time, so "10" sorts before "9" (result
        ''' -1) because "1" precedes "9".
        ''' </summary>
        Friend Shared Function CompareStrings4(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Jagged arrays report only their outer dimension, so for an array of arrays t = 1 is the
        ''' only valid dimension.
        ''' </summary>
        Friend Shared Function ArrayUpperBound5(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' A shorter string that is a prefix of the other sorts first: StrComp("abc", "abcd")
        ''' returns -1 in either mode.
        ''' </summary>
        Friend Shared Function CompareStrings5(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Upper bound plus one gives the element count of a zero-based dimension, so a result of
        ''' -1 means that dimension is empty.
        ''' </summary>
        Friend Shared Function ArrayUpperBound6(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Test equality by comparing the result with 0, since unequal strings give -1 or 1 rather
        ''' than a Boolean.
        ''' </summary>
        Friend Shared Function CompareStrings6(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ArrayUpperBound7(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' CompareStrings7("Sheet1", "SHEET1", True) returns 0. The same call with False returns 1,
        ''' since "h" (104) is above "H" (72).
        ''' </summary>
        Friend Shared Function CompareStrings7(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ArrayUpperBound8(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        Friend Shared Function CompareStrings8(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' A loop from 0 To ArrayUpperBound5(a, 1) visits every element of a zero-based dimension
        ''' and runs zero times when the result is -1.
        ''' </summary>
        Friend Shared Function ArrayUpperBound9(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Text mode ignores letter case but not spaces, so "A B" and "ab" still compare as
        ''' unequal.
        ''' </summary>
        Friend Shared Function CompareStrings9(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ArrayUpperBound10(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        Friend Shared Function CompareStrings10(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ArrayUpperBound11(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Leading and trailing spaces count: "Total " against "Total" gives 1, because the longer
        ''' string with the extra space sorts after its prefix.
        ''' </summary>
        Friend Shared Function CompareStrings11(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ArrayUpperBound12(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        Friend Shared Function CompareStrings12(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' The bound is read at call time. After ReDim or PreserveArray resizes an array, the
        ''' caller must ask again rather than reuse an earlier result.
        ''' </summary>
        Friend Shared Function ArrayUpperBound13(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Swapping the arguments negates the result: CompareStrings13("b", "a", False) is 1 and
        ''' ("a", "b", False) is -1.
        ''' </summary>
        Friend Shared Function CompareStrings13(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ArrayUpperBound14(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        Friend Shared Function CompareStrings14(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ArrayUpperBound15(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Two Nothing arguments both count as empty strings and compare equal, giving 0 in either
        ''' mode.
        ''' </summary>
        Friend Shared Function CompareStrings15(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ArrayUpperBound16(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        Friend Shared Function CompareStrings16(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' For Dim m(1, 2, 3), t from 1 to 3 gives 1, 2 and 3, and t = 4 throws RankException.
        ''' </summary>
        Friend Shared Function ArrayUpperBound17(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        Friend Shared Function ArrayUpperBound18(s As Array, t As Integer) As Integer
            Return UBound(s, t)
        End Function

        ''' <summary>
        ''' Nothing against any non-empty text returns -1, because Nothing sorts as an empty string
        ''' before every non-empty one.
        ''' </summary>
        Friend Shared Function CompareStrings17(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings18(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' The cast means a non-string Object throws InvalidCastException, and Nothing throws
        ''' NullReferenceException when Contains runs. The search is ordinal and case-sensitive, and
        ''' an empty t matches any string.
        ''' </summary>
        Friend Shared Function StringContains(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        ''' <summary>
        ''' Returns the zero-based position of the first occurrence of t, or -1 when t is absent.
        ''' For "abcabc" and "ca" the result is 2, and an empty t gives 0.
        ''' </summary>
        Friend Shared Function StringIndexOf(s As Object, t As String) As Integer
            ' The String overload of IndexOf compares with the current culture, while Contains is
            ' ordinal, so the two can disagree on text with culture-ignorable characters.
            Return DirectCast(s, String).IndexOf(t)
        End Function

        ''' <summary>
        ''' Returns s without the u characters that start at zero-based index t. "abcdef" with t = 1
        ''' and u = 2 gives "adef", and t + u past the length throws ArgumentOutOfRangeException.
        ''' </summary>
        Friend Shared Function RemoveSubstring(s As Object, t As Integer, u As Integer) As String
            ' Strings are immutable, so the value behind s is unchanged and only the returned
            ' string lacks the removed characters.
            Return DirectCast(s, String).Remove(t, u)
        End Function

        ''' <summary>
        ''' Same as StringContains: ("report.csv", ".csv") returns True.
        ''' </summary>
        Friend Shared Function StringContains2(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        ''' <summary>
        ''' Searches from the start and stops at the first hit; finding later occurrences needs an
        ''' IndexOf start index, which this wrapper does not take.
        ''' </summary>
        Friend Shared Function StringIndexOf2(s As Object, t As String) As Integer
            Return DirectCast(s, String).IndexOf(t)
        End Function

        ''' <summary>
        ''' With u = 0 the text comes back unchanged, and a negative t or u throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Friend Shared Function RemoveSubstring2(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Remove(t, u)
        End Function

        ''' <summary>
        ''' Returns True and writes the number into t only when all of s parses as an Int32 under
        ''' the current culture. "42" sets t to 42. "4.2", "12a", Nothing or a value above
        ''' 2147483647 return False and set t to 0.
        ''' </summary>
        Friend Shared Function TryParseInteger(s As String, ByRef t As Integer) As Boolean
            Return Integer.TryParse(s, t)
        End Function

        ''' <summary>
        ''' Rounds toward negative infinity: 2.7 becomes 2 and -2.3 becomes -3.
        ''' </summary>
        Friend Shared Function FloorValue(s As Double) As Double
            Return Math.Floor(s)
        End Function

        ''' <summary>
        ''' Math.Round without a digit count uses round-half-to-even, so 2.5 becomes 2, 3.5 becomes
        ''' 4 and -2.5 becomes -2.
        ''' </summary>
        Friend Shared Function RoundValue(s As Double) As Double
            Return Math.Round(s)
        End Function

        ''' <summary>
        ''' Same as RoundValue. Values not exactly halfway round to the nearest integer, so 2.51
        ''' becomes 3.
        ''' </summary>
        Friend Shared Function RoundValue2(s As Double) As Double
            Return Math.Round(s)
        End Function

        ''' <summary>
        ''' Counts UTF-16 code units, so a character outside the Basic Multilingual Plane adds 2.
        ''' Nothing throws NullReferenceException after the cast.
        ''' </summary>
        Friend Shared Function GetStringLength(s As Object) As Integer
            Return DirectCast(s, String).Length
        End Function

        ''' <summary>
        ''' Takes u characters from zero-based index t: "abcdef" with t = 2 and u = 3 gives "cde".
        ''' Unlike the runtime Mid function, a range past the end throws ArgumentOutOfRangeException
        ''' instead of being shortened.
        ''' </summary>
        Friend Shared Function ExtractSubstring(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        ''' <summary>
        ''' Binary mode puts all uppercase ASCII letters before all lowercase ones. "Z" against "a"
        ''' gives -1 with u = False but 1 with u = True, where "a" sorts before "Z".
        ''' </summary>
        Friend Shared Function CompareStrings19(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Indexes are zero-based here, so a 1-based Mid(x, 3, 2) corresponds to
        ''' ExtractSubstring2(x, 2, 2).
        ''' </summary>
        Friend Shared Function ExtractSubstring2(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        Friend Shared Function CompareStrings20(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' u = 0 returns an empty string, and t equal to the length is allowed when u is 0.
        ''' </summary>
        Friend Shared Function ExtractSubstring3(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        ''' <summary>
        ''' Digits have lower codes than letters in Binary mode, so "1A" sorts before "A1" and the
        ''' result is -1.
        ''' </summary>
        Friend Shared Function CompareStrings21(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ExtractSubstring4(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        Friend Shared Function CompareStrings22(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' With t = 0 and u equal to the length, the whole string is returned.
        ''' </summary>
        Friend Shared Function ExtractSubstring5(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        Friend Shared Function CompareStrings23(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ExtractSubstring6(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        ''' <summary>
        ''' A result of 0 in Text mode does not mean the strings match character for character; only
        ''' u = False tests exact equality.
        ''' </summary>
        Friend Shared Function CompareStrings24(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' A start index taken from StringIndexOf must be checked for -1 first, since a negative t
        ''' throws ArgumentOutOfRangeException.
        ''' </summary>
        Friend Shared Function ExtractSubstring7(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        Friend Shared Function CompareStrings25(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ExtractSubstring8(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        Friend Shared Function CompareStrings26(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' To take the text after a marker in "key=value": IndexOf("=") is 3, so t = 4 and u =
        ''' Length - 4 = 5 yield "value".
        ''' </summary>
        Friend Shared Function ExtractSubstring9(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        ''' <summary>
        ''' Punctuation follows character codes only in Binary mode; in Text mode the culture's sort
        ''' rules decide its place.
        ''' </summary>
        Friend Shared Function CompareStrings27(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ExtractSubstring10(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        Friend Shared Function CompareStrings28(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function ExtractSubstring11(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        ''' <summary>
        ''' u is read on every call, so one helper serves both exact and case-insensitive checks
        ''' within the same routine.
        ''' </summary>
        Friend Shared Function CompareStrings29(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' The cast needs a String at run time. A boxed number such as 123 throws
        ''' InvalidCastException instead of being converted.
        ''' </summary>
        Friend Shared Function ExtractSubstring12(s As Object, t As Integer, u As Integer) As String
            Return DirectCast(s, String).Substring(t, u)
        End Function

        ''' <summary>
        ''' The &amp; operator treats Nothing as an empty string, so ConcatStrings(Nothing, "x")
        ''' returns "x" rather than throwing.
        ''' </summary>
        Friend Shared Function ConcatStrings(s As String, t As String) As String
            Return s & t
        End Function

        ''' <summary>
        ''' Parses with the current culture's decimal and group separators, so the same text can
        ''' yield different values under different cultures. On failure t is set to 0 and False is
        ''' returned.
        ''' </summary>
        Friend Shared Function TryParseDouble(s As String, ByRef t As Double) As Boolean
            Return Double.TryParse(s, t)
        End Function

        Friend Shared Function CompareStrings30(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' For equal lengths the first differing character decides: "abd" against "abc" differs at
        ''' the third character and gives 1.
        ''' </summary>
        Friend Shared Function CompareStrings31(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings32(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings33(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings34(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings35(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings36(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' In Text mode, full-width and half-width forms of the same Latin letter can compare
        ''' equal; in Binary mode they differ.
        ''' </summary>
        Friend Shared Function CompareStrings37(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings38(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings39(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings40(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings41(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings42(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' In Binary mode "Banana" sorts before "apple", because "B" (66) is below "a" (97).
        ''' </summary>
        Friend Shared Function CompareStrings43(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings44(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings45(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings46(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings47(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings48(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Only the sign carries meaning, and StrComp limits it to -1, 0 or 1.
        ''' </summary>
        Friend Shared Function CompareStrings49(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Contains is case-sensitive: "Report" does not contain "report".
        ''' </summary>
        Friend Shared Function StringContains3(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        Friend Shared Function StringContains4(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        Friend Shared Function StringContains5(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        ''' <summary>
        ''' An empty t returns True for any s that is not Nothing.
        ''' </summary>
        Friend Shared Function StringContains6(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        Friend Shared Function StringContains7(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        Friend Shared Function StringContains8(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        Friend Shared Function StringContains9(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        ''' <summary>
        ''' t = Nothing throws ArgumentNullException rather than returning False.
        ''' </summary>
        Friend Shared Function StringContains10(s As Object, t As String) As Boolean
            Return DirectCast(s, String).Contains(t)
        End Function

        ''' <summary>
        ''' Embedded numbers are not compared by value in either mode, so "Item10" sorts before
        ''' "Item2".
        ''' </summary>
        Friend Shared Function CompareStrings50(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings51(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings52(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings53(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings54(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings55(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings56(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings57(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings58(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings59(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' An empty s against a non-empty t gives -1, and a non-empty s against an empty t gives 1.
        ''' </summary>
        Friend Shared Function CompareStrings60(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings61(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings62(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings63(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings64(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings65(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings66(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings67(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings68(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings69(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' With u = True, "STATUS" and "status" compare equal, so a lookup by name matches either
        ''' spelling.
        ''' </summary>
        Friend Shared Function CompareStrings70(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Returns local wall-clock time at the moment of the call. Two calls that straddle a
        ''' daylight saving change can differ by an hour more or less than the time that actually
        ''' passed.
        ''' </summary>
        Friend Shared Function GetCurrentDateTime() As Date
            Return Now
        End Function

        ''' <summary>
        ''' s must be a Label or a subclass of it; any other object throws InvalidCastException.
        ''' Setting Text does not by itself repaint the label at once.
        ''' </summary>
        Friend Shared Sub SetLabelText3(s As Object, t As String)
            CType(s, Label).Text = t
        End Sub

        ''' <summary>
        ''' Invalidates the control and its children and repaints them synchronously, so the new
        ''' state is drawn even while the UI thread is busy in a long loop.
        ''' </summary>
        Friend Shared Sub RefreshControl2(s As Object)
            CType(s, Control).Refresh()
        End Sub

        ''' <summary>
        ''' Now has the resolution of the system clock, so two calls made in quick succession can
        ''' return the same value.
        ''' </summary>
        Friend Shared Function GetCurrentDateTime2() As Date
            Return Now
        End Function

        ''' <summary>
        ''' Handles every message already queued on the current thread, including clicks, timers and
        ''' paint requests, before returning. Any event handler can run inside this call, including
        ''' one that starts the same work again or closes the form.
        ''' </summary>
        Friend Shared Sub ProcessPendingEvents2()
            Application.DoEvents()
        End Sub

        Friend Shared Function GetCurrentDateTime3() As Date
            Return Now
        End Function

        ''' <summary>
        ''' Adds t units of interval s to u. With DateInterval.Month, adding 1 to January 31 gives
        ''' the last day of February rather than spilling into March.
        ''' </summary>
        Friend Shared Function AddDateInterval(s As DateInterval, t As Double, u As Date) As Date
            Return DateAdd(s, t, u)
        End Function

        ''' <summary>
        ''' Returns a negative number if s is earlier than t, 0 if they are equal, and a positive
        ''' number if s is later. Comparing Now with start plus 5 seconds turns positive once more
        ''' than five seconds have passed.
        ''' </summary>
        Friend Shared Function CompareDates(s As Date, t As Date) As Integer
            Return Date.Compare(s, t)
        End Function

        ''' <summary>
        ''' When Minimum rises above Maximum, the ProgressBar raises Maximum to match; when it rises
        ''' above the current Value, Value is raised to it.
        ''' </summary>
        Friend Shared Sub SetProgressMinimum2(s As Object, t As Integer)
            CType(s, ProgressBar).Minimum = t
        End Sub

        ''' <summary>
        ''' Value must lie between the current Minimum and Maximum inclusive, or
        ''' ArgumentOutOfRangeException is thrown. With the default range 0 to 100, a value of 150
        ''' fails until Maximum is raised.
        ''' </summary>
        Friend Shared Sub SetProgressValue2(s As Object, t As Integer)
            CType(s, ProgressBar).Value = t
        End Sub

        ''' <summary>
        ''' Maximum cannot be negative. Lowering it below Minimum pulls Minimum down to match, and
        ''' lowering it below Value pulls Value down too.
        ''' </summary>
        Friend Shared Sub SetProgressMaximum2(s As Object, t As Integer)
            CType(s, ProgressBar).Maximum = t
        End Sub

        ''' <summary>
        ''' Marquee animates continuously and ignores Value, while Blocks and Continuous fill the
        ''' bar in proportion to Value within Minimum and Maximum.
        ''' </summary>
        Friend Shared Sub SetProgressStyle(s As Object, t As ProgressBarStyle)
            CType(s, ProgressBar).Style = t
        End Sub

        ''' <summary>
        ''' Same range rule as SetProgressValue2: with Minimum 0 and Maximum 200, a Value of 50
        ''' fills a quarter of the bar.
        ''' </summary>
        Friend Shared Sub SetProgressValue22(s As Object, t As Integer)
            CType(s, ProgressBar).Value = t
        End Sub

        Friend Shared Sub RefreshControl22(s As Object)
            CType(s, Control).Refresh()
        End Sub

        ''' <summary>
        ''' CStr writes the integer as plain digits with no grouping separators, so 1500 becomes
        ''' "1500".
        ''' </summary>
        Friend Shared Function IntToString(s As Integer) As String
            Return CStr(s)
        End Function

        Friend Shared Function IntToString2(s As Integer) As String
            Return CStr(s)
        End Function

        ''' <summary>
        ''' Joins the four parts in order, and a Nothing part adds nothing: ("Row ", "3", Nothing, "
        ''' of 10") gives "Row 3 of 10".
        ''' </summary>
        Friend Shared Function ConcatFourStrings(s As String, t As String, u As String, v As String) As String
            Return s & t & u & v
        End Function

        ''' <summary>
        ''' Assigning Nothing leaves the label with empty text, because the Text setter stores
        ''' Nothing as an empty string.
        ''' </summary>
        Friend Shared Sub SetLabelText22(s As Object, t As String)
            CType(s, Label).Text = t
        End Sub

        Friend Shared Sub RefreshControl3(s As Object)
            CType(s, Control).Refresh()
        End Sub

        Friend Shared Function GetCurrentDateTime4() As Date
            Return Now
        End Function

        ''' <summary>
        ''' A negative t moves backward: DateInterval.Minute with t = -10 gives the time ten minutes
        ''' before u.
        ''' </summary>
        Friend Shared Function AddDateInterval2(s As DateInterval, t As Double, u As Date) As Date
            Return DateAdd(s, t, u)
        End Function

        ''' <summary>
        ''' Compares tick counts only; the Kind of each Date plays no part.
        ''' </summary>
        Friend Shared Function CompareDates2(s As Date, t As Date) As Integer
            Return Date.Compare(s, t)
        End Function

        ''' <summary>
        ''' Returns once the queue is empty and does not wait for new messages, so calling it inside
        ''' a loop keeps the form responsive without blocking.
        ''' </summary>
        Friend Shared Sub ProcessPendingEvents22()
            Application.DoEvents()
        End Sub

        ''' <summary>
        ''' The returned Date holds both date and time, so differences between two readings include
        ''' time of day.
        ''' </summary>
        Friend Shared Function GetCurrentDateTime5() As Date
            Return Now
        End Function

        ''' <summary>
        ''' Comparing a value with itself always returns 0, whichever mode u selects.
        ''' </summary>
        Friend Shared Function CompareStrings71(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings72(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings73(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings74(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings75(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings76(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings77(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings78(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings79(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings80(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Binary comparison does not depend on the thread culture, so orderings saved with u =
        ''' False stay the same across machines.
        ''' </summary>
        Friend Shared Function CompareStrings81(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings82(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings83(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings84(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings85(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings86(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings87(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings88(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings89(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings90(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' ("Version 2", "VERSION 2", True) returns 0 because only case differs.
        ''' </summary>
        Friend Shared Function CompareStrings91(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings92(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings93(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings94(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings95(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings96(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings97(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings98(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings99(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings100(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Compares the whole of both strings and does not test for a prefix or substring, so
        ''' ("abc", "ab", False) returns 1 rather than a match.
        ''' </summary>
        Friend Shared Function CompareStrings101(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings102(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings103(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings104(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings105(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings106(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings107(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings108(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings109(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Control characters and embedded null characters take part in the comparison like any
        ''' other character.
        ''' </summary>
        Friend Shared Function CompareStrings110(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function GetCurrentDateTime6() As Date
            Return Now
        End Function

        ''' <summary>
        ''' The label must be updated on the thread that created it; a call from another thread can
        ''' raise InvalidOperationException when cross-thread checks are on.
        ''' </summary>
        Friend Shared Sub SetLabelText32(s As Object, t As String)
            CType(s, Label).Text = t
        End Sub

        ''' <summary>
        ''' Refresh paints at once, while Invalidate alone would wait for the next paint message.
        ''' This matters when no message loop or DoEvents runs between updates.
        ''' </summary>
        Friend Shared Sub RefreshControl4(s As Object)
            CType(s, Control).Refresh()
        End Sub

        Friend Shared Function GetCurrentDateTime7() As Date
            Return Now
        End Function

        Friend Shared Sub ProcessPendingEvents3()
            Application.DoEvents()
        End Sub

        Friend Shared Function GetCurrentDateTime8() As Date
            Return Now
        End Function

        ''' <summary>
        ''' Adding past the last date a Date can hold, December 31 of year 9999, throws rather than
        ''' wrapping around.
        ''' </summary>
        Friend Shared Function AddDateInterval3(s As DateInterval, t As Double, u As Date) As Date
            Return DateAdd(s, t, u)
        End Function

        ''' <summary>
        ''' Equal instants return 0, so a loop that ends on a result greater than 0 needs the clock
        ''' to pass the target strictly.
        ''' </summary>
        Friend Shared Function CompareDates3(s As Date, t As Date) As Integer
            Return Date.Compare(s, t)
        End Function

        ''' <summary>
        ''' Returns the smaller argument. MinValue(MaxValue(v, 0), 100) keeps v within 0 to 100,
        ''' turning 120 into 100 and -5 into 0.
        ''' </summary>
        Friend Shared Function MinValue(s As Integer, t As Integer) As Integer
            Return Math.Min(s, t)
        End Function

        ''' <summary>
        ''' Returns the larger argument: MaxValue(-3, 2) gives 2, and equal inputs return that
        ''' value.
        ''' </summary>
        Friend Shared Function MaxValue(s As Integer, t As Integer) As Integer
            Return Math.Max(s, t)
        End Function

        Friend Shared Function MinValue2(s As Integer, t As Integer) As Integer
            Return Math.Min(s, t)
        End Function

        Friend Shared Function MaxValue2(s As Integer, t As Integer) As Integer
            Return Math.Max(s, t)
        End Function

        ''' <summary>
        ''' ProgressBar rejects a Minimum below 0 with ArgumentOutOfRangeException.
        ''' </summary>
        Friend Shared Sub SetProgressMinimum22(s As Object, t As Integer)
            CType(s, ProgressBar).Minimum = t
        End Sub

        ''' <summary>
        ''' With Minimum 0 and Maximum 100, a Value of 37 fills 37 percent of the bar.
        ''' </summary>
        Friend Shared Sub SetProgressValue3(s As Object, t As Integer)
            CType(s, ProgressBar).Value = t
        End Sub

        ''' <summary>
        ''' Set Maximum before a larger Value. Going from range 0-100 to 0-500 and then setting
        ''' Value 300 succeeds; setting Value 300 before raising Maximum throws.
        ''' </summary>
        Friend Shared Sub SetProgressMaximum22(s As Object, t As Integer)
            CType(s, ProgressBar).Maximum = t
        End Sub

        ''' <summary>
        ''' Changing Style does not reset Minimum, Maximum or Value; switching back from Marquee
        ''' shows the stored Value again.
        ''' </summary>
        Friend Shared Sub SetProgressStyle2(s As Object, t As ProgressBarStyle)
            CType(s, ProgressBar).Style = t
        End Sub

        Friend Shared Sub SetProgressValue4(s As Object, t As Integer)
            CType(s, ProgressBar).Value = t
        End Sub

        ''' <summary>
        ''' Calling Refresh on a parent control also repaints the child controls it contains.
        ''' </summary>
        Friend Shared Sub RefreshControl5(s As Object)
            CType(s, Control).Refresh()
        End Sub

        ''' <summary>
        ''' Negative numbers get a leading minus sign, so -7 becomes "-7".
        ''' </summary>
        Friend Shared Function IntToString3(s As Integer) As String
            Return CStr(s)
        End Function

        Friend Shared Function IntToString4(s As Integer) As String
            Return CStr(s)
        End Function

        ''' <summary>
        ''' All four parts are joined in one expression, so the result is built before it is
        ''' returned and none of the inputs is changed.
        ''' </summary>
        Friend Shared Function ConcatFourStrings2(s As String, t As String, u As String, v As String) As String
            Return s & t & u & v
        End Function

        ''' <summary>
        ''' Only the string is set; whether long text is cut off or the label grows depends on the
        ''' label's own AutoSize and size settings.
        ''' </summary>
        Friend Shared Sub SetLabelText4(s As Object, t As String)
            CType(s, Label).Text = t
        End Sub

        Friend Shared Sub RefreshControl6(s As Object)
            CType(s, Control).Refresh()
        End Sub

        Friend Shared Function GetCurrentDateTime9() As Date
            Return Now
        End Function

        ''' <summary>
        ''' DateInterval.Day with t = 1 keeps the time of day, so 23:30 becomes 23:30 on the next
        ''' date.
        ''' </summary>
        Friend Shared Function AddDateInterval4(s As DateInterval, t As Double, u As Date) As Date
            Return DateAdd(s, t, u)
        End Function

        Friend Shared Function CompareDates4(s As Date, t As Date) As Integer
            Return Date.Compare(s, t)
        End Function

        ''' <summary>
        ''' Messages posted while this call runs may be handled before it returns, because it keeps
        ''' reading until the queue is empty.
        ''' </summary>
        Friend Shared Sub ProcessPendingEvents4()
            Application.DoEvents()
        End Sub

        Friend Shared Function GetCurrentDateTime10() As Date
            Return Now
        End Function

        ''' <summary>
        ''' With u = False, "é" sorts after "z" because its character code is higher; in Text mode
        ''' the culture's alphabet rules set its place.
        ''' </summary>
        Friend Shared Function CompareStrings111(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings112(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings113(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings114(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings115(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings116(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings117(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings118(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings119(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings120(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' The current culture is read on each Text-mode call, so changing the thread culture
        ''' affects the very next comparison.
        ''' </summary>
        Friend Shared Function CompareStrings121(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings122(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings123(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings124(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings125(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings126(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings127(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings128(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings129(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings130(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Negating the result reverses the order for a descending sort: -CompareStrings128("a",
        ''' "b", False) gives 1.
        ''' </summary>
        Friend Shared Function CompareStrings131(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings132(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings133(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings134(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings135(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings136(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings137(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CompareStrings138(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function

        ''' <summary>
        ''' Returns the same -1, 0 or 1 as the other comparison helpers, so tests of the form result
        ''' = 0 or result &lt; 0 work the same with any of them.
        ''' </summary>
        Friend Shared Function CompareStrings139(s As String, t As String, u As Boolean) As Integer
            Return StrComp(s, t, If(u, CompareMethod.Text, CompareMethod.Binary))
        End Function
    End Class
End Class
End Namespace
