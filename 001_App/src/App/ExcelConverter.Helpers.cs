/*
 * Each static method here forwards exactly one call to a .NET string, TextReader, TextWriter,
 * Encoding, Convert or MessageBox member and returns that member's result unchanged, adding no
 * checks of its own. Receivers arrive typed as object and are cast inside each method, so a wrong
 * runtime type fails with InvalidCastException at the cast. A null receiver passes the cast and
 * then fails with NullReferenceException on the member access. The methods share no state and need
 * no call order among themselves, apart from the order a reader or writer passed in requires: read
 * or write first, close last. Many methods with different numeric suffixes have identical bodies,
 * so editing one leaves its same-bodied siblings as they were.
 */
using System;
using System.IO;
using System.Windows.Forms;
using C1.C1Excel;
using System.Text;
using System.Linq;

namespace App
{
	internal partial class ExcelConverter
	{
		internal partial class Helpers
		{
			/// <summary>
			/// string.Concat(string[]) joins the elements in order with no separator and treats
			/// null elements as empty, so {"a", null, "b"} gives "ab". A null array itself throws
			/// ArgumentNullException.
			/// </summary>
			internal static string ConcatArray1(string[] parts)
			{
				return string.Concat(parts);
			}

			/// <summary>
			/// Same body as ConcatArray1; an empty array yields string.Empty rather than null.
			/// </summary>
			internal static string ConcatArray2(string[] parts)
			{
				return string.Concat(parts);
			}

			/// <summary>
			/// The + operator on two strings treats a null operand as empty, so null + "x" gives
			/// "x" and null + null gives an empty string, never null.
			/// </summary>
			internal static string AppendStrings1(string left, string right)
			{
				return left + right;
			}

			internal static string AppendStrings2(string left, string right)
			{
				return left + right;
			}

			internal static string ConcatArray3(string[] parts)
			{
				return string.Concat(parts);
			}

			/// <summary>
			/// int.Parse uses the current culture and accepts leading and trailing white space and
			/// an optional sign, so " -12 " gives -12. Null throws ArgumentNullException, "" or
			/// "1.5" throws FormatException, and "2147483648" throws OverflowException.
			/// </summary>
			internal static int ParseInt1(string text)
			{
				return int.Parse(text);
			}

			/// <summary>
			/// string.Concat(object, object) calls ToString on each non-null argument and treats
			/// null as empty, so (null, 5) gives "5" and ("row", 3) gives "row3".
			/// </summary>
			internal static string ConcatObjects1(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string AppendStrings3(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// StartsWith(string) without a comparison argument is culture-sensitive, not ordinal.
			/// An empty prefix returns true for any text, and a null prefix throws
			/// ArgumentNullException.
			/// </summary>
			internal static bool TextStartsWith2(object text, string prefix)
			{
				return ((string)text).StartsWith(prefix);
			}

			/// <summary>
			/// ReadLine returns the next line without its terminator, treating "\r", "\n" or "\r\n"
			/// as a line end. It returns null once the reader is exhausted, so a loop on it must
			/// test for null; an empty string means a blank line, not the end.
			/// </summary>
			internal static string ReadLine1(object reader)
			{
				return ((TextReader)reader).ReadLine();
			}

			/// <summary>
			/// IndexOf(char) is an ordinal search that returns the zero-based index of the first
			/// match, or -1 when the character is absent; for "key=value" and '=' it returns 3.
			/// </summary>
			internal static int IndexOfChar1(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			/// <summary>
			/// Substring(start, length) copies length characters beginning at start, so "key=value"
			/// with (0, 3) gives "key". It throws ArgumentOutOfRangeException when start or length
			/// is negative or start + length exceeds the text length, so an IndexOf result of -1
			/// used as the length fails here.
			/// </summary>
			internal static string SubstringRange1(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			/// <summary>
			/// Length counts UTF-16 code units, not visible characters, so a character outside the
			/// Basic Multilingual Plane counts as 2. For "key=value" it is 9, and 9 - 3 - 1 = 5 is
			/// the length of "value" after the '=' at index 3.
			/// </summary>
			internal static int GetLength1(object text)
			{
				return ((string)text).Length;
			}

			/// <summary>
			/// Substring(start) returns everything from start to the end. A start equal to Length
			/// yields an empty string and anything larger throws ArgumentOutOfRangeException, so
			/// "key=value" with start 4 gives "value" while start 10 fails.
			/// </summary>
			internal static string SubstringFrom1(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			/// <summary>
			/// Follows the same parse rules as ParseInt1; a thousands separator as in "1,000" is
			/// rejected by the default integer style with FormatException.
			/// </summary>
			internal static int ParseInt2(string text)
			{
				return int.Parse(text);
			}

			/// <summary>
			/// This method and the next three repeat the bodies of IndexOfChar1, SubstringRange1,
			/// GetLength1 and SubstringFrom1. Because IndexOf finds the first match, "a=b=c" split
			/// at its result gives "a" before and "b=c" after.
			/// </summary>
			internal static int IndexOfChar2(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			internal static string SubstringRange2(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static int GetLength2(object text)
			{
				return ((string)text).Length;
			}

			internal static string SubstringFrom2(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			/// <summary>
			/// The char search is ordinal, so 'A' and 'a' are distinct and no culture folding
			/// applies; searching an empty text returns -1 without error.
			/// </summary>
			internal static int IndexOfChar3(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			/// <summary>
			/// A length of zero is valid and returns an empty string even when start equals Length,
			/// so (text.Length, 0) does not throw.
			/// </summary>
			internal static string SubstringRange3(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			/// <summary>
			/// A null text throws NullReferenceException rather than returning 0, because the cast
			/// of null to string succeeds and only the property access fails.
			/// </summary>
			internal static int GetLength3(object text)
			{
				return ((string)text).Length;
			}

			/// <summary>
			/// A start of 0 returns a string equal to the whole text.
			/// </summary>
			internal static string SubstringFrom3(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			/// <summary>
			/// The == operator on string-typed operands compares values ordinally and
			/// case-sensitively, not references. Two nulls are equal and null differs from "", so
			/// AreEqual1(null, "") returns false.
			/// </summary>
			internal static bool AreEqual1(string left, string right)
			{
				return left == right;
			}

			internal static int IndexOfChar4(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			internal static string SubstringRange4(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static int GetLength4(object text)
			{
				return ((string)text).Length;
			}

			internal static string SubstringFrom4(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			/// <summary>
			/// Unlike Convert.ToInt32 in the ParseInt32_ methods, int.Parse throws on a null text
			/// instead of returning 0.
			/// </summary>
			internal static int ParseInt3(string text)
			{
				return int.Parse(text);
			}

			/// <summary>
			/// A negative start throws ArgumentOutOfRangeException even when length is 0.
			/// </summary>
			internal static string SubstringRange5(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static int GetLength5(object text)
			{
				return ((string)text).Length;
			}

			internal static string SubstringFrom5(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			internal static int IndexOfChar5(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			internal static string SubstringRange6(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static int GetLength6(object text)
			{
				return ((string)text).Length;
			}

			internal static string SubstringFrom6(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			/// <summary>
			/// An array holding a single element returns a string equal to that element.
			/// </summary>
			internal static string ConcatArray4(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray5(string[] parts)
			{
				return string.Concat(parts);
			}

			/// <summary>
			/// Nothing is trimmed or inserted between the parts, so ("a ", "b") gives exactly "a
			/// b".
			/// </summary>
			internal static string AppendStrings4(string left, string right)
			{
				return left + right;
			}

			internal static string AppendStrings5(string left, string right)
			{
				return left + right;
			}

			internal static string ConcatArray6(string[] parts)
			{
				return string.Concat(parts);
			}

			/// <summary>
			/// string.Format replaces {0} with arg0 and {1} with arg1 using the current culture, so
			/// ("{0}:{1}", "A", 7) gives "A:7". A null format throws ArgumentNullException, a null
			/// argument formats as empty, and a placeholder index of 2 or more throws
			/// FormatException.
			/// </summary>
			internal static string FormatText1(string format, object arg0, object arg1)
			{
				return string.Format(format, arg0, arg1);
			}

			/// <summary>
			/// An explicit plus sign is accepted, so "+7" parses to 7.
			/// </summary>
			internal static int ParseInt4(string text)
			{
				return int.Parse(text);
			}

			/// <summary>
			/// A char argument is boxed and turned into text by ToString, so ("a", ',') gives "a,".
			/// </summary>
			internal static string ConcatObjects2(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string AppendStrings6(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// Peek returns the next character as an int without consuming it, or -1 when none is
			/// available. The base TextReader implementation returns -1 unconditionally, so the
			/// result depends on the concrete reader type passed in.
			/// </summary>
			internal static int PeekChar1(object reader)
			{
				return ((TextReader)reader).Peek();
			}

			/// <summary>
			/// Split(char[]) cuts at every occurrence of any listed separator and keeps empty
			/// entries, so "a,,b" on ',' gives "a", "" and "b". Text without a separator gives a
			/// one-element array holding the whole text. A null or empty separator array splits on
			/// white space instead.
			/// </summary>
			internal static string[] SplitText1(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// A trailing separator leaves an empty last element: "x;y;" split on ';' gives "x",
			/// "y" and "".
			/// </summary>
			internal static string[] SplitText2(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// Close disposes the reader and, for a StreamReader, the stream under it. A later
			/// ReadLine or Peek on the same StreamReader throws ObjectDisposedException, so this
			/// belongs after the last read.
			/// </summary>
			internal static void CloseReader1(object reader)
			{
				((TextReader)reader).Close();
			}

			/// <summary>
			/// When both arguments are null the result is an empty string, not null.
			/// </summary>
			internal static string ConcatObjects3(object left, object right)
			{
				return string.Concat(left, right);
			}

			/// <summary>
			/// With two separators such as {',', ';'}, "a,b;c" gives three pieces, and the
			/// separators themselves are dropped from the output.
			/// </summary>
			internal static string[] SplitText3(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string ConcatObjects4(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects5(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText4(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string[] SplitText5(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// string.Concat(object[]) converts each element with ToString and treats null elements
			/// as empty, so {"r", 2, null, 'c'} gives "r2c". A null array throws
			/// ArgumentNullException.
			/// </summary>
			internal static string ConcatObjectArray1(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects6(object left, object right)
			{
				return string.Concat(left, right);
			}

			/// <summary>
			/// Split does not return null; the smallest result for a non-null text is a one-element
			/// array, so even "" yields {""}.
			/// </summary>
			internal static string[] SplitText6(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// Convert.ToInt32(string) returns 0 for null instead of throwing, yet still throws
			/// FormatException for "" or non-numeric text and OverflowException beyond the int
			/// range. Otherwise it parses like int.Parse with the current culture, so "42" gives
			/// 42.
			/// </summary>
			internal static int ParseInt32_1(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string AppendStrings7(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// The comparison is case-sensitive and counts every character, so "Abc" differs from
			/// "abc" and "abc " differs from "abc".
			/// </summary>
			internal static bool AreEqual2(string left, string right)
			{
				return left == right;
			}

			/// <summary>
			/// A double argument follows the current culture, so 1.5 can appear as "1,5" where the
			/// decimal separator is a comma.
			/// </summary>
			internal static string ConcatObjects7(object left, object right)
			{
				return string.Concat(left, right);
			}

			/// <summary>
			/// Splitting "1\t2\t3" on '\t' gives "1", "2" and "3". Two adjacent tabs would produce
			/// an empty field "", which an integer parse rejects with FormatException.
			/// </summary>
			internal static string[] SplitText7(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string ConcatObjects8(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects9(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText8(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string[] SplitText9(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// An empty array yields string.Empty.
			/// </summary>
			internal static string ConcatObjectArray2(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects10(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText10(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// An empty field from Split is "", not null, so Convert.ToInt32's rule of returning 0
			/// for null does not apply to it; "" still throws FormatException.
			/// </summary>
			internal static int ParseInt32_2(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string AppendStrings8(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// Because the parameters are typed string, the comparison is by value even when the
			/// caller held the strings in object-typed variables; == on object-typed operands would
			/// compare references instead.
			/// </summary>
			internal static bool AreEqual3(string left, string right)
			{
				return left == right;
			}

			internal static string ConcatObjects11(object left, object right)
			{
				return string.Concat(left, right);
			}

			/// <summary>
			/// Separators are matched one character at a time, so "\r\n" in the array acts as two
			/// separators and "a\r\nb" gives "a", "" and "b".
			/// </summary>
			internal static string[] SplitText11(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string[] SplitText12(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// Leading zeros are accepted, so "007" gives 7; hexadecimal text such as "0x1F" throws
			/// FormatException.
			/// </summary>
			internal static int ParseInt32_3(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string ConcatObjects12(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects13(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects14(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText13(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string[] SplitText14(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// Elements are joined in array order with no separator, so {1, 2, 3} gives "123", not
			/// "1 2 3".
			/// </summary>
			internal static string ConcatObjectArray3(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects15(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText15(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// Values from -2147483648 to 2147483647 inclusive parse; "2147483648" throws
			/// OverflowException rather than wrapping around.
			/// </summary>
			internal static int ParseInt32_4(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string AppendStrings9(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// The result matches an ordinal string.Equals, so culture settings do not change it.
			/// </summary>
			internal static bool AreEqual4(string left, string right)
			{
				return left == right;
			}

			internal static string ConcatObjects16(object left, object right)
			{
				return string.Concat(left, right);
			}

			/// <summary>
			/// A leading separator gives an empty first element, so ",a" on ',' yields "" and "a".
			/// </summary>
			internal static string[] SplitText16(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// Surrounding white space is allowed, so " 5 " gives 5.
			/// </summary>
			internal static int ParseInt32_5(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string[] SplitText17(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static int ParseInt32_6(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string ConcatObjects17(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText18(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string[] SplitText19(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static int ParseInt32_7(string text)
			{
				return System.Convert.ToInt32(text);
			}

			/// <summary>
			/// An array passed as an argument contributes its type name, such as "System.String[]",
			/// not its contents, because arrays do not override ToString.
			/// </summary>
			internal static string ConcatObjects18(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects19(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects20(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText20(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string[] SplitText21(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// A bool element contributes "True" or "False", with the first letter capitalised.
			/// </summary>
			internal static string ConcatObjectArray4(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects21(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText22(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// A decimal point is rejected even for an integral value, so "3.0" throws
			/// FormatException.
			/// </summary>
			internal static int ParseInt32_8(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string AppendStrings10(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// Null compared with null returns true, so a null from ReadLine at the end of input
			/// matches a null operand but not "".
			/// </summary>
			internal static bool AreEqual5(string left, string right)
			{
				return left == right;
			}

			internal static string ConcatObjects22(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText23(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static int ParseInt32_9(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string[] SplitText24(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static int ParseInt32_10(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string ConcatObjects23(object left, object right)
			{
				return string.Concat(left, right);
			}

			/// <summary>
			/// Split does not trim, so "a, b" on ',' gives "a" and " b" with the leading space
			/// kept; an integer parse of " 5" would still succeed, since white space is allowed.
			/// </summary>
			internal static string[] SplitText25(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string ConcatObjects24(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string[] SplitText26(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string[] SplitText27(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string[] SplitText28(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static string ConcatObjectArray5(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string[] SplitText29(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// A leading minus is accepted, so "-3" gives -3.
			/// </summary>
			internal static int ParseInt32_11(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string AppendStrings11(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// No Unicode normalisation is applied, so a precomposed accented letter and its
			/// decomposed letter-plus-mark form compare unequal.
			/// </summary>
			internal static bool AreEqual6(string left, string right)
			{
				return left == right;
			}

			internal static string[] SplitText30(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static int ParseInt32_12(string text)
			{
				return System.Convert.ToInt32(text);
			}

			/// <summary>
			/// Strings are immutable, so neither argument changes; a new string is produced on each
			/// call.
			/// </summary>
			internal static string AppendStrings12(string left, string right)
			{
				return left + right;
			}

			internal static string AppendStrings13(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// A final line without a terminator is still returned, and input that ends in a
			/// newline produces no extra empty line at the end.
			/// </summary>
			internal static string ReadLine2(object reader)
			{
				return ((TextReader)reader).ReadLine();
			}

			internal static string SubstringFrom7(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			/// <summary>
			/// Each call advances the reader, so two calls in a row consume two lines. ReadLine and
			/// Peek on the same reader object share one position.
			/// </summary>
			internal static string ReadLine3(object reader)
			{
				return ((TextReader)reader).ReadLine();
			}

			internal static string[] SplitText31(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static int ParseInt32_13(string text)
			{
				return System.Convert.ToInt32(text);
			}

			internal static string ReadLine4(object reader)
			{
				return ((TextReader)reader).ReadLine();
			}

			internal static string SubstringFrom8(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			internal static string[] SplitText32(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			internal static bool AreEqual7(string left, string right)
			{
				return left == right;
			}

			internal static bool AreEqual8(string left, string right)
			{
				return left == right;
			}

			internal static bool AreEqual9(string left, string right)
			{
				return left == right;
			}

			internal static bool AreEqual10(string left, string right)
			{
				return left == right;
			}

			internal static string ReadLine5(object reader)
			{
				return ((TextReader)reader).ReadLine();
			}

			/// <summary>
			/// The != operator is the exact negation of ==, so null != "" is true and null != null
			/// is false.
			/// </summary>
			internal static bool AreNotEqual1(string left, string right)
			{
				return left != right;
			}

			/// <summary>
			/// This method and the next three repeat the same index-and-slice bodies. For "12:34"
			/// and ':', IndexOf gives 2, a range of (0, 2) gives "12", Length is 5, and a start of
			/// 3 gives "34".
			/// </summary>
			internal static int IndexOfChar6(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			internal static string SubstringRange7(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static int GetLength7(object text)
			{
				return ((string)text).Length;
			}

			internal static string SubstringFrom9(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			internal static int IndexOfChar7(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			internal static string SubstringRange8(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static int GetLength8(object text)
			{
				return ((string)text).Length;
			}

			internal static string SubstringFrom10(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			internal static int ParseInt5(string text)
			{
				return int.Parse(text);
			}

			internal static string SubstringFrom11(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			internal static int ParseInt6(string text)
			{
				return int.Parse(text);
			}

			internal static string SubstringRange9(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static string[] SplitText33(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// On a StreamReader already closed through a CloseReader method, ReadLine throws
			/// ObjectDisposedException instead of returning null.
			/// </summary>
			internal static string ReadLine6(object reader)
			{
				return ((TextReader)reader).ReadLine();
			}

			internal static bool AreNotEqual2(string left, string right)
			{
				return left != right;
			}

			/// <summary>
			/// When the searched character is the last one, as ':' in "ab:", IndexOf gives 2 and a
			/// start of 3 equals Length, which returns "" without error.
			/// </summary>
			internal static int IndexOfChar8(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			internal static string SubstringRange10(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static int GetLength9(object text)
			{
				return ((string)text).Length;
			}

			internal static string SubstringFrom12(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			internal static int IndexOfChar9(object text, char ch)
			{
				return ((string)text).IndexOf(ch);
			}

			internal static string SubstringRange11(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static int GetLength10(object text)
			{
				return ((string)text).Length;
			}

			internal static string SubstringFrom13(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			/// <summary>
			/// The text must hold the whole number with nothing after it, so "12abc" throws
			/// FormatException rather than yielding 12.
			/// </summary>
			internal static int ParseInt7(string text)
			{
				return int.Parse(text);
			}

			internal static string SubstringFrom14(object text, int start)
			{
				return ((string)text).Substring(start);
			}

			internal static int ParseInt8(string text)
			{
				return int.Parse(text);
			}

			internal static string SubstringRange12(object text, int start, int length)
			{
				return ((string)text).Substring(start, length);
			}

			internal static string[] SplitText34(object text, char[] separators)
			{
				return ((string)text).Split(separators);
			}

			/// <summary>
			/// Peek does not advance the reader, so repeated calls return the same value until a
			/// read happens.
			/// </summary>
			internal static int PeekChar2(object reader)
			{
				return ((TextReader)reader).Peek();
			}

			/// <summary>
			/// Closing a StreamReader a second time does not throw, because disposal may be
			/// repeated.
			/// </summary>
			internal static void CloseReader2(object reader)
			{
				((TextReader)reader).Close();
			}

			/// <summary>
			/// ToString dispatches to the runtime type's override, so an int 5 gives "5", while a
			/// type without an override gives its full type name. A null value throws
			/// NullReferenceException, unlike string.Concat, which treats null as empty.
			/// </summary>
			internal static string ToText1(object value)
			{
				return value.ToString();
			}

			internal static string ToText2(object value)
			{
				return value.ToString();
			}

			/// <summary>
			/// Encoding.GetEncoding(string) looks up an encoding by name, such as "utf-8", and
			/// throws ArgumentException for an unknown name. On newer .NET runtimes many legacy
			/// code pages are found only after CodePagesEncodingProvider has been registered.
			/// </summary>
			internal static System.Text.Encoding GetEncodingByName1(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			/// <summary>
			/// Close flushes any buffered text to the underlying stream before disposing it. With a
			/// buffered StreamWriter, lines written earlier may not reach the stream until this
			/// call, so skipping it can leave the output short.
			/// </summary>
			internal static void CloseWriter1(object writer)
			{
				((TextWriter)writer).Close();
			}

			internal static string ConcatArray7(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray8(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray9(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects25(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjectArray6(object[] parts)
			{
				return string.Concat(parts);
			}

			/// <summary>
			/// MessageBox.Show(string) shows a modal box with a single OK button and blocks the
			/// calling thread until the box is dismissed. It then returns DialogResult.OK.
			/// </summary>
			internal static System.Windows.Forms.DialogResult ShowMessage1(string text)
			{
				return System.Windows.Forms.MessageBox.Show(text);
			}

			/// <summary>
			/// Shares its body with ToText1, so a DateTime or double argument is formatted with the
			/// current culture, and 0.5 can become "0,5" under a comma-decimal culture.
			/// </summary>
			internal static string ToText3(object value)
			{
				return value.ToString();
			}

			internal static string ToText4(object value)
			{
				return value.ToString();
			}

			internal static string ToText5(object value)
			{
				return value.ToString();
			}

			internal static string ToText6(object value)
			{
				return value.ToString();
			}

			internal static string ToText7(object value)
			{
				return value.ToString();
			}

			internal static string ToText8(object value)
			{
				return value.ToString();
			}

			internal static string ToText9(object value)
			{
				return value.ToString();
			}

			/// <summary>
			/// A string argument returns the same string, since string's ToString returns itself.
			/// </summary>
			internal static string ToText10(object value)
			{
				return value.ToString();
			}

			internal static string ToText11(object value)
			{
				return value.ToString();
			}

			internal static string ToText12(object value)
			{
				return value.ToString();
			}

			internal static string ToText13(object value)
			{
				return value.ToString();
			}

			internal static string ToText14(object value)
			{
				return value.ToString();
			}

			internal static string ToText15(object value)
			{
				return value.ToString();
			}

			internal static string ToText16(object value)
			{
				return value.ToString();
			}

			internal static string ToText17(object value)
			{
				return value.ToString();
			}

			/// <summary>
			/// An enum value returns the name of its member, not its underlying number.
			/// </summary>
			internal static string ToText18(object value)
			{
				return value.ToString();
			}

			internal static string ToText19(object value)
			{
				return value.ToString();
			}

			internal static string ToText20(object value)
			{
				return value.ToString();
			}

			internal static string ToText21(object value)
			{
				return value.ToString();
			}

			internal static string ToText22(object value)
			{
				return value.ToString();
			}

			internal static string ToText23(object value)
			{
				return value.ToString();
			}

			/// <summary>
			/// A bool value returns "True" or "False" with a capital first letter, which differs
			/// from lowercase "true" under ordinal ==.
			/// </summary>
			internal static string ToText24(object value)
			{
				return value.ToString();
			}

			internal static string ToText25(object value)
			{
				return value.ToString();
			}

			internal static string ConcatArray10(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects26(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static System.Text.Encoding GetEncodingByName2(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			/// <summary>
			/// GetByteCount reports how many bytes the encoding would produce for the text without
			/// producing them. With UTF-8, "abc" gives 3 and "é" gives 2; the byte order mark is
			/// not counted, and a null text throws ArgumentNullException.
			/// </summary>
			internal static int CountBytes1(object encoding, string text)
			{
				return ((System.Text.Encoding)encoding).GetByteCount(text);
			}

			internal static bool AreEqual11(string left, string right)
			{
				return left == right;
			}

			internal static string ToText26(object value)
			{
				return value.ToString();
			}

			internal static bool AreEqual12(string left, string right)
			{
				return left == right;
			}

			internal static string ToText27(object value)
			{
				return value.ToString();
			}

			internal static string ToText28(object value)
			{
				return value.ToString();
			}

			internal static string ToText29(object value)
			{
				return value.ToString();
			}

			internal static string ToText30(object value)
			{
				return value.ToString();
			}

			internal static string ConcatArray11(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ToText31(object value)
			{
				return value.ToString();
			}

			internal static string ToText32(object value)
			{
				return value.ToString();
			}

			internal static string ToText33(object value)
			{
				return value.ToString();
			}

			internal static string ToText34(object value)
			{
				return value.ToString();
			}

			internal static string ConcatArray12(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects27(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects28(object left, object right)
			{
				return string.Concat(left, right);
			}

			/// <summary>
			/// Encoding names are matched case-insensitively, so "UTF-8" and "utf-8" give the same
			/// encoding.
			/// </summary>
			internal static System.Text.Encoding GetEncodingByName3(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			/// <summary>
			/// WriteLine writes the text followed by the writer's NewLine string, which defaults to
			/// Environment.NewLine ("\r\n" on Windows); a null text writes only the line
			/// terminator.
			/// </summary>
			internal static void WriteLine1(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			/// <summary>
			/// The int overload formats the number with the writer's FormatProvider before writing,
			/// so 1234 is written as "1234" followed by NewLine, with no group separators.
			/// </summary>
			internal static void WriteLineInt1(object writer, int value)
			{
				((TextWriter)writer).WriteLine(value);
			}

			internal static string ConcatObjects29(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects30(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects31(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects32(object left, object right)
			{
				return string.Concat(left, right);
			}

			/// <summary>
			/// Lines appear in the order of the calls made on the same writer. For a StreamWriter,
			/// writing after a CloseWriter call throws ObjectDisposedException.
			/// </summary>
			internal static void WriteLine2(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine3(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine4(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine5(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static string ConcatObjectArray7(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string AppendStrings14(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// string.Concat with three objects treats null as empty and calls ToString on the
			/// rest, so ("A", 1, null) gives "A1".
			/// </summary>
			internal static string ConcatThree1(object first, object second, object third)
			{
				return string.Concat(first, second, third);
			}

			internal static void WriteLine6(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine7(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			/// <summary>
			/// Once closed, the writer cannot be reopened; a new writer is needed for further
			/// output.
			/// </summary>
			internal static void CloseWriter2(object writer)
			{
				((TextWriter)writer).Close();
			}

			internal static string ToText35(object value)
			{
				return value.ToString();
			}

			internal static string ToText36(object value)
			{
				return value.ToString();
			}

			internal static System.Text.Encoding GetEncodingByName4(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			internal static void CloseWriter3(object writer)
			{
				((TextWriter)writer).Close();
			}

			internal static string ConcatArray13(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray14(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ToText37(object value)
			{
				return value.ToString();
			}

			internal static string ConcatArray15(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects33(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjectArray8(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static System.Windows.Forms.DialogResult ShowMessage2(string text)
			{
				return System.Windows.Forms.MessageBox.Show(text);
			}

			internal static string ConcatArray16(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects34(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static System.Text.Encoding GetEncodingByName5(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			/// <summary>
			/// The count depends on the encoding passed in: UTF-16 (Encoding.Unicode) needs two
			/// bytes for each character in the Basic Multilingual Plane, so "abc" counts 6 there
			/// against 3 in UTF-8.
			/// </summary>
			internal static int CountBytes2(object encoding, string text)
			{
				return ((System.Text.Encoding)encoding).GetByteCount(text);
			}

			internal static bool AreEqual13(string left, string right)
			{
				return left == right;
			}

			internal static bool AreEqual14(string left, string right)
			{
				return left == right;
			}

			internal static string ConcatArray17(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray18(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects35(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects36(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static System.Text.Encoding GetEncodingByName6(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			internal static void WriteLine8(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			/// <summary>
			/// A negative value is written with the culture's negative sign, so -7 usually appears
			/// as "-7" followed by NewLine.
			/// </summary>
			internal static void WriteLineInt2(object writer, int value)
			{
				((TextWriter)writer).WriteLine(value);
			}

			internal static string ConcatObjects37(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects38(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects39(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects40(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static void WriteLine9(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine10(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine11(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine12(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static string ConcatObjectArray9(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string AppendStrings15(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// Arguments are joined in the order first, second, third with no separator between
			/// them.
			/// </summary>
			internal static string ConcatThree2(object first, object second, object third)
			{
				return string.Concat(first, second, third);
			}

			internal static void WriteLine13(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine14(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			/// <summary>
			/// Close also disposes the stream under a StreamWriter, so the file handle is released
			/// at this call and not before.
			/// </summary>
			internal static void CloseWriter4(object writer)
			{
				((TextWriter)writer).Close();
			}

			internal static string ToText38(object value)
			{
				return value.ToString();
			}

			internal static string ToText39(object value)
			{
				return value.ToString();
			}

			internal static System.Text.Encoding GetEncodingByName7(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			internal static void CloseWriter5(object writer)
			{
				((TextWriter)writer).Close();
			}

			internal static string ConcatArray19(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray20(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ToText40(object value)
			{
				return value.ToString();
			}

			internal static string ConcatArray21(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects41(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjectArray10(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static System.Windows.Forms.DialogResult ShowMessage3(string text)
			{
				return System.Windows.Forms.MessageBox.Show(text);
			}

			internal static string ConcatArray22(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects42(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static System.Text.Encoding GetEncodingByName8(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			/// <summary>
			/// An empty text gives 0 for any encoding.
			/// </summary>
			internal static int CountBytes3(object encoding, string text)
			{
				return ((System.Text.Encoding)encoding).GetByteCount(text);
			}

			internal static bool AreEqual15(string left, string right)
			{
				return left == right;
			}

			internal static bool AreEqual16(string left, string right)
			{
				return left == right;
			}

			internal static string ConcatArray23(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray24(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects43(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects44(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static bool AreEqual17(string left, string right)
			{
				return left == right;
			}

			internal static bool AreEqual18(string left, string right)
			{
				return left == right;
			}

			/// <summary>
			/// Case-sensitive like the AreEqual methods, so "A" != "a" returns true.
			/// </summary>
			internal static bool AreNotEqual3(string left, string right)
			{
				return left != right;
			}

			internal static bool AreEqual19(string left, string right)
			{
				return left == right;
			}

			internal static string ConcatObjectArray11(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static System.Windows.Forms.DialogResult ShowMessage4(string text)
			{
				return System.Windows.Forms.MessageBox.Show(text);
			}

			internal static string AppendStrings16(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// Four strings joined with + treat each null as empty, so ("a", null, "b", "c") gives
			/// "abc".
			/// </summary>
			internal static string ConcatFour1(string first, string second, string third, string fourth)
			{
				return first + second + third + fourth;
			}

			internal static string ConcatObjectArray12(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static System.Windows.Forms.DialogResult ShowMessage5(string text)
			{
				return System.Windows.Forms.MessageBox.Show(text);
			}

			internal static bool AreNotEqual4(string left, string right)
			{
				return left != right;
			}

			internal static string ConcatObjects45(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects46(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static System.Text.Encoding GetEncodingByName9(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			internal static void WriteLine15(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			/// <summary>
			/// Writes the decimal digits of the value and then NewLine, so 0 is written as "0"
			/// rather than as an empty line.
			/// </summary>
			internal static void WriteLineInt3(object writer, int value)
			{
				((TextWriter)writer).WriteLine(value);
			}

			internal static string ConcatObjects47(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects48(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects49(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects50(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects51(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects52(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static void WriteLine16(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine17(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine18(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine19(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static string ConcatObjectArray13(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects53(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string AppendStrings17(string left, string right)
			{
				return left + right;
			}

			internal static void WriteLine20(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine21(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static string ConcatObjectArray14(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static string AppendStrings18(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// When all three arguments are null the result is an empty string.
			/// </summary>
			internal static string ConcatThree3(object first, object second, object third)
			{
				return string.Concat(first, second, third);
			}

			internal static void WriteLine22(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			internal static void WriteLine23(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			/// <summary>
			/// Buffered text is flushed before the stream is released, so output written earlier
			/// reaches the stream at this point at the latest.
			/// </summary>
			internal static void CloseWriter6(object writer)
			{
				((TextWriter)writer).Close();
			}

			internal static string ToText41(object value)
			{
				return value.ToString();
			}

			internal static string ToText42(object value)
			{
				return value.ToString();
			}

			internal static System.Text.Encoding GetEncodingByName10(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			internal static void CloseWriter7(object writer)
			{
				((TextWriter)writer).Close();
			}

			internal static string ConcatArray25(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray26(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray27(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects54(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjectArray15(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static System.Windows.Forms.DialogResult ShowMessage6(string text)
			{
				return System.Windows.Forms.MessageBox.Show(text);
			}

			internal static string ConcatArray28(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects55(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static System.Text.Encoding GetEncodingByName11(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			/// <summary>
			/// For a single-byte code page the count equals the character count whenever every
			/// character maps to one byte, e.g. 3 for "abc".
			/// </summary>
			internal static int CountBytes4(object encoding, string text)
			{
				return ((System.Text.Encoding)encoding).GetByteCount(text);
			}

			internal static bool AreEqual20(string left, string right)
			{
				return left == right;
			}

			internal static bool AreEqual21(string left, string right)
			{
				return left == right;
			}

			internal static string ConcatArray29(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatArray30(string[] parts)
			{
				return string.Concat(parts);
			}

			internal static string ConcatObjects56(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects57(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static bool AreEqual22(string left, string right)
			{
				return left == right;
			}

			internal static bool AreEqual23(string left, string right)
			{
				return left == right;
			}

			internal static bool AreNotEqual5(string left, string right)
			{
				return left != right;
			}

			internal static bool AreEqual24(string left, string right)
			{
				return left == right;
			}

			internal static string ConcatObjectArray16(object[] parts)
			{
				return string.Concat(parts);
			}

			internal static System.Windows.Forms.DialogResult ShowMessage7(string text)
			{
				return System.Windows.Forms.MessageBox.Show(text);
			}

			internal static string AppendStrings19(string left, string right)
			{
				return left + right;
			}

			/// <summary>
			/// Same body as ConcatFour1; ("x", "y", "", "z") gives "xyz", since empty and null
			/// parts contribute nothing.
			/// </summary>
			internal static string ConcatFour2(string first, string second, string third, string fourth)
			{
				return first + second + third + fourth;
			}

			internal static string ConcatObjectArray17(object[] parts)
			{
				return string.Concat(parts);
			}

			/// <summary>
			/// The call does not return until the box is closed, so any work after it in the caller
			/// waits for the user.
			/// </summary>
			internal static System.Windows.Forms.DialogResult ShowMessage8(string text)
			{
				return System.Windows.Forms.MessageBox.Show(text);
			}

			internal static bool AreNotEqual6(string left, string right)
			{
				return left != right;
			}

			internal static string ConcatObjects58(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static string ConcatObjects59(object left, object right)
			{
				return string.Concat(left, right);
			}

			internal static System.Text.Encoding GetEncodingByName12(string name)
			{
				return System.Text.Encoding.GetEncoding(name);
			}

			internal static void WriteLine24(object writer, string text)
			{
				((TextWriter)writer).WriteLine(text);
			}

			/// <summary>
			/// The int is written in the same form as WriteLineInt1 through WriteLineInt3 produce.
			/// </summary>
			internal static void WriteLineInt4(object writer, int value)
			{
				((TextWriter)writer).WriteLine(value);
			}

			/// <summary>
			/// Two string arguments are joined exactly as + would join them, with null treated as
			/// empty.
			/// </summary>
			internal static string ConcatObjects60(object left, object right)
			{
				return string.Concat(left, right);
			}
		}
	}
}
