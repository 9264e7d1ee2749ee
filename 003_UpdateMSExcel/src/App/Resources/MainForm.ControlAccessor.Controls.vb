' Gives MainForm a set of shared, stateless helpers, each doing one WinForms, Visual Basic runtime
' or math operation on loosely typed arguments. The UI helpers take the target as Object and cast
' it with CType to Control, Form, Label, ProgressBar or CancelEventArgs. A wrong type raises
' InvalidCastException, and Nothing raises NullReferenceException at the member access. The other
' helpers pass straight through to GetSetting, CInt, CStr, Now, DateAdd, Date.Compare,
' Operators.CompareString, UBound, Math.Abs, ^, MessageBox.Show, Application.DoEvents and the
' ProjectData error calls. No fields exist, so calls share no state, and the only ordering rules
' are those the wrapped members impose, such as setting ProgressBar bounds before its value.
Imports System
Imports ClientDll
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Data.OleDb
Imports Microsoft.Win32

Namespace App.Resources
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Variable Declarations and Sub Routines"

    Partial Friend Class ControlAccessor
        ''' <summary>
        ''' Moves the control to the top of its parent's z-order, so it draws over any overlapping
        ''' sibling. Anything that is not a Control fails the cast with InvalidCastException.
        ''' </summary>
        Friend Shared Sub BringControlToFront(ByVal target As Object)
            CType(target, Control).BringToFront()
        End Sub
        ''' <summary>
        ''' Control.Refresh invalidates the control and its children and repaints them synchronously
        ''' before it returns. Text assigned just before this call therefore appears at once, even
        ''' while the UI thread stays busy with a long loop.
        ''' </summary>
        Friend Shared Sub RefreshControl(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        ''' <summary>
        ''' WinForms never reads Tag itself, so it can hold any object the caller chooses.
        ''' GetControlTag2 returns the same reference later, and the stored object stays reachable
        ''' for as long as the control does.
        ''' </summary>
        Friend Shared Sub SetControlTag(ByVal target As Object, ByVal value As Object)
            CType(target, Control).Tag = value
        End Sub
        ''' <summary>
        ''' For a Form, Text is the title-bar caption, also shown on its taskbar button. The
        ''' argument is cast to Form, so passing a Label throws InvalidCastException even though
        ''' Label also has a Text property.
        ''' </summary>
        Friend Shared Sub SetFormText(ByVal target As Object, ByVal value As String)
            CType(target, Form).Text = value
        End Sub
        ''' <summary>
        ''' ProgressBar.Minimum rejects negative values with ArgumentOutOfRangeException. If the new
        ''' minimum exceeds the current Maximum, Maximum is raised to match, and Value is pulled up
        ''' if it now falls below the minimum.
        ''' </summary>
        Friend Shared Sub SetProgressMinimum(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Minimum = value
        End Sub
        ''' <summary>
        ''' Value must lie within Minimum..Maximum inclusive, or ProgressBar throws
        ''' ArgumentOutOfRangeException, so the bounds have to be set first. With Minimum 0 and
        ''' Maximum 100, a value of 100 is accepted and 101 throws.
        ''' </summary>
        Friend Shared Sub SetProgressValue(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        ''' <summary>
        ''' Maximum also rejects negatives. Setting it below the current Minimum lowers Minimum to
        ''' the same number, and Value is clamped down if it now exceeds the maximum.
        ''' </summary>
        Friend Shared Sub SetProgressMaximum(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Maximum = value
        End Sub
        ''' <summary>
        ''' Label.Text shows an ampersand as an access-key marker while UseMnemonic is on, which is
        ''' the default. "Save &amp; Exit" then displays with an underlined E, and "Save &amp;&amp;
        ''' Exit" is needed to show a literal ampersand.
        ''' </summary>
        Friend Shared Sub SetLabelText2(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        ''' <summary>
        ''' Assigning Nothing leaves the label blank, because the Text setter stores an empty string
        ''' in that case.
        ''' </summary>
        Friend Shared Sub SetLabelTextSecond(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        ''' <summary>
        ''' When the form was opened with ShowDialog, any result other than DialogResult.None ends
        ''' the modal loop, and ShowDialog returns that value to its caller. Assigning None keeps
        ''' the form open.
        ''' </summary>
        Friend Shared Sub SetFormDialogResult(ByVal target As Object, ByVal value As DialogResult)
            CType(target, Form).DialogResult = value
        End Sub
        ''' <summary>
        ''' On a form opened modelessly with Show, the value is only stored and the form stays
        ''' visible. Closing it in that case takes CloseForm.
        ''' </summary>
        Friend Shared Sub SetFormDialogResultSecond(ByVal target As Object, ByVal value As DialogResult)
            CType(target, Form).DialogResult = value
        End Sub
        ''' <summary>
        ''' Like the other Label setters, this must run on the thread that created the label. With
        ''' debugging checks enabled, a call from another thread raises InvalidOperationException.
        ''' </summary>
        Friend Shared Sub SetLabelTextThird(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        ''' <summary>
        ''' With AutoSize off, text longer than the label's width is clipped rather than wrapped
        ''' onto extra space.
        ''' </summary>
        Friend Shared Sub SetLabelTextFourth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        ''' <summary>
        ''' Overwrites any earlier Tag value on the control. A later read through GetControlTag2
        ''' sees only the last object assigned by any of the SetControlTag helpers.
        ''' </summary>
        Friend Shared Sub SetControlTagSecond(ByVal target As Object, ByVal value As Object)
            CType(target, Control).Tag = value
        End Sub
        ''' <summary>
        ''' Form.Close raises FormClosing first, and a handler that sets Cancel through
        ''' SetEventCancel keeps the form open. A form shown with ShowDialog is only hidden, not
        ''' disposed, while one shown with Show is disposed.
        ''' </summary>
        Friend Shared Sub CloseForm(ByVal target As Object)
            CType(target, Form).Close()
        End Sub
        ''' <summary>
        ''' Returns Object, so the caller must cast it back to the type that was stored. A control
        ''' whose Tag was never set gives Nothing.
        ''' </summary>
        Friend Shared Function GetControlTag2(ByVal target As Object) As Object
            Return CType(target, Control).Tag
        End Function
        ''' <summary>
        ''' The cast accepts any CancelEventArgs subclass, such as FormClosingEventArgs. Setting
        ''' True only takes effect if the raiser reads Cancel after its handlers return, as Form
        ''' does before closing.
        ''' </summary>
        Friend Shared Sub SetEventCancel(ByVal target As Object, ByVal value As Boolean)
            CType(target, System.ComponentModel.CancelEventArgs).Cancel = value
        End Sub
        ''' <summary>
        ''' The target can be any Control, including the form itself, since Form derives from
        ''' Control.
        ''' </summary>
        Friend Shared Sub SetControlTagThird(ByVal target As Object, ByVal value As Object)
            CType(target, Control).Tag = value
        End Sub
        ''' <summary>
        ''' Label text is painted at the next paint pass; a RefreshControl call right after this one
        ''' forces it immediately.
        ''' </summary>
        Friend Shared Sub SetLabelTextFifth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        ''' <summary>
        ''' Example: setting Minimum to 10 while Maximum is 5 raises Maximum to 10, leaving a bar
        ''' with a single position.
        ''' </summary>
        Friend Shared Sub SetProgressMinimumSecond(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Minimum = value
        End Sub
        ''' <summary>
        ''' Example: with Minimum 0 and Maximum 50, a value of 25 fills half the bar. Fractional
        ''' progress has to be rounded to an Integer before this call.
        ''' </summary>
        Friend Shared Sub SetProgressValueSecond(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        ''' <summary>
        ''' Example: lowering Maximum from 100 to 40 while Value is 60 clamps Value to 40, so the
        ''' bar shows as full.
        ''' </summary>
        Friend Shared Sub SetProgressMaximumSecond(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Maximum = value
        End Sub
        ''' <summary>
        ''' Marquee style animates on its own and ignores Value, so the SetProgressValue helpers
        ''' have no visible effect until Style is set back to Blocks or Continuous.
        ''' </summary>
        Friend Shared Sub SetProgressStyle(ByVal target As Object, ByVal value As ProgressBarStyle)
            CType(target, ProgressBar).Style = value
        End Sub
        ''' <summary>
        ''' Text can be a multi-line string; embedded line breaks start new lines within the label's
        ''' bounds.
        ''' </summary>
        Friend Shared Sub SetLabelTextSixth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        ''' <summary>
        ''' Setting Visible to False hides the control and its children without disposing them.
        ''' Hidden controls receive no input and are skipped by Tab navigation, and setting True
        ''' shows them again with their state intact.
        ''' </summary>
        Friend Shared Sub SetControlVisible(ByVal target As Object, ByVal value As Boolean)
            CType(target, Control).Visible = value
        End Sub
        ''' <summary>
        ''' Setting this from a button handler inside a modal form returns the chosen value from
        ''' ShowDialog once the handler finishes.
        ''' </summary>
        Friend Shared Sub SetFormDialogResultThird(ByVal target As Object, ByVal value As DialogResult)
            CType(target, Form).DialogResult = value
        End Sub
        ''' <summary>
        ''' GetSetting reads a string from the current user's registry area that the Visual Basic
        ''' SaveSetting and GetSetting functions share, under appName, then section, then key. When
        ''' any part of that path is missing, defaultValue is returned.
        ''' </summary>
        Friend Shared Function ReadAppSetting(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        ''' <summary>
        ''' CInt parses with the current culture and rounds fractions to the nearest even number, so
        ''' "2.5" gives 2 and "3.5" gives 4. Non-numeric text raises InvalidCastException, and
        ''' values beyond the Integer range raise OverflowException.
        ''' </summary>
        Friend Shared Function ParseInteger(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        ''' <summary>
        ''' The result is always text. A numeric defaultValue such as "0" lets a later ParseInteger
        ''' call succeed when the key has never been saved.
        ''' </summary>
        Friend Shared Function ReadAppSettingSecond(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        ''' <summary>
        ''' Besides decimal text, CInt accepts the Visual Basic hex and octal prefixes, so
        ''' "&amp;H1F" converts to 31 and "&amp;O17" to 15.
        ''' </summary>
        Friend Shared Function ParseIntegerSecond(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        ''' <summary>
        ''' GetSetting raises ArgumentException when appName, section or key is empty or Nothing. A
        ''' defaultValue of Nothing is returned as an empty string.
        ''' </summary>
        Friend Shared Function ReadAppSettingThird(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        ''' <summary>
        ''' A String that is Nothing converts to 0, but an empty string raises InvalidCastException,
        ''' so the two unset cases behave differently.
        ''' </summary>
        Friend Shared Function ParseIntegerThird(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        ''' <summary>
        ''' Results are not cached. Every call reads the registry again, so a value saved by
        ''' SaveSetting elsewhere is seen on the next call.
        ''' </summary>
        Friend Shared Function ReadAppSettingFourth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        ''' <summary>
        ''' Example: "2147483647" converts, but "2147483648", one past Integer.MaxValue, raises
        ''' OverflowException.
        ''' </summary>
        Friend Shared Function ParseIntegerFourth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        ''' <summary>
        ''' Stored values come back as strings whatever was saved, so a numeric setting needs one of
        ''' the ParseInteger helpers before use.
        ''' </summary>
        Friend Shared Function ReadAppSettingFifth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        ''' <summary>
        ''' A leading sign is accepted, so "-12" gives -12, and rounding happens after the sign, so
        ''' "-2.5" gives -2.
        ''' </summary>
        Friend Shared Function ParseIntegerFifth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingSixth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        ''' <summary>
        ''' Text such as "1e3" is read as a number first and then converted, giving 1000.
        ''' </summary>
        Friend Shared Function ParseIntegerSixth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingSeventh(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerSeventh(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingEighth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerEighth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingNinth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerNinth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        ''' <summary>
        ''' Two calls with the same appName, section and key return the same stored text until
        ''' something writes that key again.
        ''' </summary>
        Friend Shared Function ReadAppSettingTenth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerTenth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingEleventh(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerEleventh(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingTwelfth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerTwelfth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingThirteenth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerThirteenth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingFourteenth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerFourteenth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingFifteenth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerFifteenth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingSixteenth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerSixteenth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        Friend Shared Function ReadAppSettingSeventeenth(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Return GetSetting(appName, section, key, defaultValue)
        End Function
        Friend Shared Function ParseIntegerSeventeenth(ByVal text As String) As Integer
            Return CInt(text)
        End Function
        ''' <summary>
        ''' Sets the Visual Basic Err object from ex, the step a Visual Basic Catch block performs
        ''' on entry. Code that reads Err.Number or Err.Description afterwards sees this exception.
        ''' </summary>
        Friend Shared Sub SetProjectError(ByVal ex As Exception)
            ProjectData.SetProjectError(ex)
        End Sub
        ''' <summary>
        ''' The cast accepts any exception subclass. Only the outermost exception's Message is
        ''' returned; any InnerException text is not included.
        ''' </summary>
        Friend Shared Function GetExceptionMessage(ByVal target As Object) As String
            Return CType(target, Exception).Message
        End Function
        ''' <summary>
        ''' MessageBox.Show blocks the calling thread in a modal loop until the box is dismissed.
        ''' With only text and caption it shows a single OK button, so the result is
        ''' DialogResult.OK.
        ''' </summary>
        Friend Shared Function ShowMessage(ByVal message As String, ByVal caption As String) As DialogResult
            Return MessageBox.Show(message, caption)
        End Function
        ''' <summary>
        ''' Resets Err, so Err.Number reads 0 again. Without this after SetProjectError, a later
        ''' check of Err still sees the handled exception.
        ''' </summary>
        Friend Shared Sub ClearProjectError()
            ProjectData.ClearProjectError()
        End Sub
        ''' <summary>
        ''' Now is local wall-clock time. It can jump when the system clock or daylight saving
        ''' changes, which shifts intervals measured by comparing two readings.
        ''' </summary>
        Friend Shared Function GetCurrentTime() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Assigned text persists until the next assignment, so a status message set here stays
        ''' visible through later steps unless it is replaced.
        ''' </summary>
        Friend Shared Sub SetLabelTextSeventh(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        ''' <summary>
        ''' Refresh repaints only this control and its children. Queued input and other windows
        ''' still wait until the message loop or a ProcessPendingEvents helper runs.
        ''' </summary>
        Friend Shared Sub RefreshControlSecond(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeSecond() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Application.DoEvents drains the message queue on the calling thread, so pending paints,
        ''' clicks and timer ticks run now. Event handlers can therefore run in the middle of the
        ''' caller's work, including handlers that close this form.
        ''' </summary>
        Friend Shared Sub ProcessPendingEvents()
            Application.DoEvents()
        End Sub
        ''' <summary>
        ''' Two consecutive readings can be equal because the clock has limited resolution. A zero
        ''' difference does not mean no time passed.
        ''' </summary>
        Friend Shared Function GetCurrentTimeThird() As Date
            Return Now
        End Function
        ''' <summary>
        ''' DateAdd drops any fraction of number before adding, so 2.9 with DateInterval.Minute adds
        ''' two minutes. Month and Year additions clamp to the last day of a shorter month.
        ''' </summary>
        Friend Shared Function AddToDateTime(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        ''' <summary>
        ''' Date.Compare returns -1 when value1 is earlier, 0 when the ticks are equal and 1 when it
        ''' is later. It ignores Kind, so a UTC value and a local value with the same ticks count as
        ''' equal.
        ''' </summary>
        Friend Shared Function CompareDateTimes(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        ''' <summary>
        ''' Returns -1, 0 or 1. With textCompare True the comparison ignores case and follows
        ''' culture rules, so "abc" and "ABC" give 0; with False it compares character codes and
        ''' gives 1, because 'a' (97) follows 'A' (65).
        ''' </summary>
        Friend Shared Function CompareTextValues(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        ''' <summary>
        ''' Nothing on either side is treated as an empty string, so comparing Nothing with "" gives
        ''' 0 instead of throwing.
        ''' </summary>
        Friend Shared Function CompareTextValuesSecond(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        ''' <summary>
        ''' This is the comparison behind the Visual Basic string = and &lt; operators, so a result
        ''' of 0 matches = under the same compare mode.
        ''' </summary>
        Friend Shared Function CompareTextValuesThird(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        ''' <summary>
        ''' Example: "B" against "a" gives -1 with textCompare False, because uppercase codes 65..90
        ''' come before lowercase 97..122. With True it gives 1, since b follows a alphabetically.
        ''' </summary>
        Friend Shared Function CompareTextValuesFourth(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Function CompareTextValuesFifth(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        ''' <summary>
        ''' The bounds are inclusive, so Minimum 1 and Maximum 10 allow the ten values 1 through 10.
        ''' </summary>
        Friend Shared Sub SetProgressMinimumThird(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Minimum = value
        End Sub
        ''' <summary>
        ''' Throws unless the bounds set through SetProgressMinimumThird and
        ''' SetProgressMaximumThird, or their siblings, already include the value.
        ''' </summary>
        Friend Shared Sub SetProgressValueThird(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub SetProgressMaximumThird(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Maximum = value
        End Sub
        ''' <summary>
        ''' Blocks draws segmented steps and Continuous a smooth bar, and both track Value, unlike
        ''' Marquee.
        ''' </summary>
        Friend Shared Sub SetProgressStyleSecond(ByVal target As Object, ByVal value As ProgressBarStyle)
            CType(target, ProgressBar).Style = value
        End Sub
        Friend Shared Function GetCurrentTimeFourth() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Strings that share a prefix order shorter first: "ab" against "abc" gives -1 in both
        ''' modes.
        ''' </summary>
        Friend Shared Function CompareTextValuesSixth(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        ''' <summary>
        ''' Neither argument is trimmed, so "abc " and "abc" compare as different in both modes.
        ''' </summary>
        Friend Shared Function CompareTextValuesSeventh(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        ''' <summary>
        ''' Setting Value changes neither bound. Showing a percentage needs Maximum 100 or scaling:
        ''' 37 of 148 items is 25 when Maximum is 100.
        ''' </summary>
        Friend Shared Sub SetProgressValueFourth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        ''' <summary>
        ''' Refreshing a Form repaints every child control, which costs more than refreshing only
        ''' the label that changed.
        ''' </summary>
        Friend Shared Sub RefreshControlThird(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        ''' <summary>
        ''' CStr on an Integer gives the plain decimal digits with a leading minus for negatives, so
        ''' 1234 becomes "1234" and -7 becomes "-7", with no group separators.
        ''' </summary>
        Friend Shared Function FormatInteger(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerSecond(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        ''' <summary>
        ''' &amp; treats Nothing operands as empty text, so "a", Nothing, "b", "c" joins to "abc".
        ''' Parts are joined left to right with no separator.
        ''' </summary>
        Friend Shared Function JoinFourStrings(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        ''' <summary>
        ''' Label text shows exactly the string assigned; no trimming or formatting is applied.
        ''' </summary>
        Friend Shared Sub SetLabelTextEighth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlFourth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeFifth() As Date
            Return Now
        End Function
        ''' <summary>
        ''' A negative number subtracts: -30 with DateInterval.Second gives a moment thirty seconds
        ''' earlier. A result outside the Date range throws ArgumentOutOfRangeException.
        ''' </summary>
        Friend Shared Function AddToDateTimeSecond(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        ''' <summary>
        ''' Passing a current reading first and a deadline built by an AddToDateTime helper second
        ''' gives 1 only once the deadline has passed.
        ''' </summary>
        Friend Shared Function CompareDateTimesSecond(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        ''' <summary>
        ''' DoEvents returns as soon as the queue is empty and never sleeps. A loop that only calls
        ''' this and checks the time keeps one CPU core busy until it exits.
        ''' </summary>
        Friend Shared Sub ProcessPendingEventsSecond()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeSixth() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Text mode follows the current culture's sort rules, so the same pair can order
        ''' differently on machines with different regional settings.
        ''' </summary>
        Friend Shared Function CompareTextValuesEighth(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Sub SetProgressValueFifth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlFifth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        ''' <summary>
        ''' The Integer overload of CStr applies no rounding or format string, and 0 becomes "0".
        ''' </summary>
        Friend Shared Function FormatIntegerThird(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerFourth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        ''' <summary>
        ''' Example: "Row ", a FormatInteger result "3", " of " and "10" join to "Row 3 of 10",
        ''' whose length is the sum of the four parts.
        ''' </summary>
        Friend Shared Function JoinFourStringsSecond(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextNinth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlSixth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeSeventh() As Date
            Return Now
        End Function
        ''' <summary>
        ''' DateInterval.Weekday and DateInterval.Day both add whole calendar days, so weekends are
        ''' not skipped.
        ''' </summary>
        Friend Shared Function AddToDateTimeThird(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        ''' <summary>
        ''' The result is exactly -1, 0 or 1, not a time difference. Subtracting the two Date values
        ''' gives a TimeSpan when the gap is needed.
        ''' </summary>
        Friend Shared Function CompareDateTimesThird(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        ''' <summary>
        ''' DoEvents processes only the calling thread's queue. Run from a thread other than the one
        ''' that created the form, it does nothing for the form's painting or input.
        ''' </summary>
        Friend Shared Sub ProcessPendingEventsThird()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeEighth() As Date
            Return Now
        End Function
        Friend Shared Function GetCurrentTimeNinth() As Date
            Return Now
        End Function
        Friend Shared Sub ProcessPendingEventsFourth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeTenth() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Example: 1.5 with DateInterval.Hour adds one hour, not ninety minutes, because the
        ''' fraction is dropped; the amount has to be given in minutes to keep it.
        ''' </summary>
        Friend Shared Function AddToDateTimeFourth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesFourth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Function GetCurrentTimeEleventh() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Assigning the current value again is allowed and leaves the bar unchanged.
        ''' </summary>
        Friend Shared Sub SetProgressValueSixth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlSeventh(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        ''' <summary>
        ''' Integer.MinValue converts to "-2147483648" without overflow, because no negation takes
        ''' place.
        ''' </summary>
        Friend Shared Function FormatIntegerFifth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerSixth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsThird(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextTenth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlEighth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeTwelfth() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeFifth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesFifth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        ''' <summary>
        ''' Queued clicks are handled during this call, so a control that starts this work can fire
        ''' again before the current run finishes unless it is disabled.
        ''' </summary>
        Friend Shared Sub ProcessPendingEventsFifth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeThirteenth() As Date
            Return Now
        End Function
        Friend Shared Sub SetProgressValueSeventh(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlNinth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerSeventh(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerEighth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsFourth(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        ''' <summary>
        ''' Replacing a label's text while AutoSize is on can resize the label and shift how it
        ''' overlaps neighbouring controls.
        ''' </summary>
        Friend Shared Sub SetLabelTextEleventh(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlTenth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeFourteenth() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeSixth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        ''' <summary>
        ''' Date.Compare gives the same ordering as the Date &lt; and &gt; operators, so either form
        ''' can be used for deadline checks.
        ''' </summary>
        Friend Shared Function CompareDateTimesSixth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Sub ProcessPendingEventsSixth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeFifteenth() As Date
            Return Now
        End Function
        Friend Shared Function GetCurrentTimeSixteenth() As Date
            Return Now
        End Function
        Friend Shared Sub ProcessPendingEventsSeventh()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeSeventeenth() As Date
            Return Now
        End Function
        ''' <summary>
        ''' dateValue itself is not changed. DateAdd returns a new Date, so the result has to be
        ''' stored for the addition to take effect.
        ''' </summary>
        Friend Shared Function AddToDateTimeSeventh(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesSeventh(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Function GetCurrentTimeEighteenth() As Date
            Return Now
        End Function
        Friend Shared Sub SetProgressValueEighth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlEleventh(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerNinth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerTenth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        ''' <summary>
        ''' When all four arguments are Nothing the result is an empty string, not Nothing.
        ''' </summary>
        Friend Shared Function JoinFourStringsFifth(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextTwelfth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlTwelfth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeNineteenth() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeEighth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesEighth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        ''' <summary>
        ''' If a handler run during DoEvents closes and disposes the form, later access to its
        ''' controls raises ObjectDisposedException.
        ''' </summary>
        Friend Shared Sub ProcessPendingEventsEighth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeTwentieth() As Date
            Return Now
        End Function
        Friend Shared Function GetCurrentTimeTwentyFirst() As Date
            Return Now
        End Function
        Friend Shared Sub ProcessPendingEventsNinth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeTwentySecond() As Date
            Return Now
        End Function
        ''' <summary>
        ''' DateInterval.DayOfYear adds days exactly as DateInterval.Day does.
        ''' </summary>
        Friend Shared Function AddToDateTimeNinth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesNinth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Function GetCurrentTimeTwentyThird() As Date
            Return Now
        End Function
        Friend Shared Sub SetProgressValueNinth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlThirteenth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerEleventh(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerTwelfth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsSixth(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextThirteenth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlFourteenth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeTwentyFourth() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeTenth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesTenth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Sub ProcessPendingEventsTenth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeTwentyFifth() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Text mode ignores case only; accented and unaccented letters remain distinct in both
        ''' modes.
        ''' </summary>
        Friend Shared Function CompareTextValuesNinth(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Sub SetProgressValueTenth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlFifteenth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerThirteenth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerFourteenth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsSeventh(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextFourteenth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlSixteenth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeTwentySixth() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeEleventh(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesEleventh(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Sub ProcessPendingEventsEleventh()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeTwentySeventh() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Text mode is slower than binary mode because it consults culture sort data, which
        ''' matters only in large loops.
        ''' </summary>
        Friend Shared Function CompareTextValuesTenth(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Function CompareTextValuesEleventh(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Sub SetProgressValueEleventh(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlSeventeenth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerFifteenth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerSixteenth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsEighth(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextFifteenth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlEighteenth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeTwentyEighth() As Date
            Return Now
        End Function
        ''' <summary>
        ''' DateInterval.Quarter adds three months per unit, so 2 quarters equals 6 months, with the
        ''' same end-of-month clamping.
        ''' </summary>
        Friend Shared Function AddToDateTimeTwelfth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesTwelfth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Sub ProcessPendingEventsTwelfth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeTwentyNinth() As Date
            Return Now
        End Function
        Friend Shared Sub SetProgressValueTwelfth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlNineteenth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerSeventeenth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerEighteenth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsNinth(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextSixteenth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlTwentieth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeThirtieth() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeThirteenth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesThirteenth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Sub ProcessPendingEventsThirteenth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeThirtyFirst() As Date
            Return Now
        End Function
        Friend Shared Sub SetProgressValueThirteenth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlTwentyFirst(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerNineteenth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerTwentieth(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsTenth(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextSeventeenth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlTwentySecond(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeThirtySecond() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeFourteenth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesFourteenth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Sub ProcessPendingEventsFourteenth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeThirtyThird() As Date
            Return Now
        End Function
        ''' <summary>
        ''' Digits compare as characters, not numbers: "10" against "9" gives -1 because '1'
        ''' precedes '9', so numeric text has to be parsed before it can be ordered by value.
        ''' </summary>
        Friend Shared Function CompareTextValuesTwelve(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Function CompareTextValuesThirteen(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Sub SetProgressValueFourteenth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlTwentyThird(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerTwentyOne(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerTwentyTwo(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsEleventh(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextEighteenth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlTwentyFourth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeThirtyFourth() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeFifteenth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesFifteenth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Sub ProcessPendingEventsFifteenth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeThirtyFifth() As Date
            Return Now
        End Function
        Friend Shared Function CompareTextValuesFourteen(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Function CompareTextValuesFifteen(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Function CompareTextValuesSixteen(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        Friend Shared Sub SetProgressValueFifteenth(ByVal target As Object, ByVal value As Integer)
            CType(target, ProgressBar).Value = value
        End Sub
        Friend Shared Sub RefreshControlTwentyFifth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function FormatIntegerTwentyThree(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function FormatIntegerTwentyFour(ByVal value As Integer) As String
            Return CStr(value)
        End Function
        Friend Shared Function JoinFourStringsTwelfth(ByVal first As String, ByVal second As String, ByVal third As String, ByVal fourth As String) As String
            Return first & second & third & fourth
        End Function
        Friend Shared Sub SetLabelTextNineteenth(ByVal target As Object, ByVal value As String)
            CType(target, Label).Text = value
        End Sub
        Friend Shared Sub RefreshControlTwentySixth(ByVal target As Object)
            CType(target, Control).Refresh()
        End Sub
        Friend Shared Function GetCurrentTimeThirtySixth() As Date
            Return Now
        End Function
        Friend Shared Function AddToDateTimeSixteenth(ByVal interval As DateInterval, ByVal number As Double, ByVal dateValue As Date) As Date
            Return DateAdd(interval, number, dateValue)
        End Function
        Friend Shared Function CompareDateTimesSixteenth(ByVal value1 As Date, ByVal value2 As Date) As Integer
            Return Date.Compare(value1, value2)
        End Function
        Friend Shared Sub ProcessPendingEventsSixteenth()
            Application.DoEvents()
        End Sub
        Friend Shared Function GetCurrentTimeThirtySeventh() As Date
            Return Now
        End Function
        Friend Shared Function CompareTextValuesSeventeen(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        ''' <summary>
        ''' rank is 1-based: for an array declared with bounds (3, 5), rank 1 gives 3 and rank 2
        ''' gives 5. A rank below 1 or above the array's rank throws ArgumentException, and a
        ''' Nothing array throws ArgumentNullException.
        ''' </summary>
        Friend Shared Function UpperBound(ByVal values As Array, ByVal rank As Integer) As Integer
            ' The result is the highest index, not a count. A zero-based dimension holds this
            ' value plus one elements, and an empty one gives -1.
            Return UBound(values, rank)
        End Function
        Friend Shared Function CompareTextValuesEighteen(ByVal left As String, ByVal right As String, ByVal textCompare As Boolean) As Integer
            Return Operators.CompareString(left, right, textCompare)
        End Function
        ''' <summary>
        ''' Math.Abs on a Double never throws: -3.5 gives 3.5, NaN stays NaN and negative infinity
        ''' becomes positive infinity.
        ''' </summary>
        Friend Shared Function AbsoluteValue(ByVal value As Double) As Double
            Return Math.Abs(value)
        End Function
        ''' <summary>
        ''' Applied to a difference, it gives a distance: the gap between 1.0004 and 1.0 is 0.0004,
        ''' which is under a tolerance of 0.001.
        ''' </summary>
        Friend Shared Function AbsoluteValueSecond(ByVal value As Double) As Double
            Return Math.Abs(value)
        End Function
        Friend Shared Function AbsoluteValueThird(ByVal value As Double) As Double
            Return Math.Abs(value)
        End Function
        Friend Shared Function AbsoluteValueFourth(ByVal value As Double) As Double
            Return Math.Abs(value)
        End Function
        Friend Shared Function AbsoluteValueFifth(ByVal value As Double) As Double
            Return Math.Abs(value)
        End Function
        ''' <summary>
        ''' ^ always computes in Double: 2 to the power 10 gives 1024, 2 to the power -1 gives 0.5,
        ''' 0 to the power 0 gives 1, and -8 raised to 1/3 gives NaN.
        ''' </summary>
        Friend Shared Function RaiseToPower(ByVal value As Double, ByVal power As Double) As Double
            Return value ^ power
        End Function
        ''' <summary>
        ''' Large results do not throw here: 10 raised to 400 gives positive infinity. Converting
        ''' that with CInt afterwards raises OverflowException.
        ''' </summary>
        Friend Shared Function RaiseToPowerSecond(ByVal value As Double, ByVal power As Double) As Double
            Return value ^ power
        End Function
        ''' <summary>
        ''' A power of 0.5 is a square root, so 16 raised to 0.5 gives 4.
        ''' </summary>
        Friend Shared Function RaiseToPowerThird(ByVal value As Double, ByVal power As Double) As Double
            Return value ^ power
        End Function
        Friend Shared Function RaiseToPowerFourth(ByVal value As Double, ByVal power As Double) As Double
            Return value ^ power
        End Function
        ''' <summary>
        ''' Results are floating point, so 10 raised to -1 is only approximately 0.1. A tolerance
        ''' check through an AbsoluteValue helper is more reliable than testing for exact equality.
        ''' </summary>
        Friend Shared Function RaiseToPowerFifth(ByVal value As Double, ByVal power As Double) As Double
            Return value ^ power
        End Function
    End Class
#End Region

End Class
End Namespace
