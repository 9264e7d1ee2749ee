Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the program's windows from the test while a modal loop runs: every 50 ms each form that
''' newly opened is recorded and handed to the test's answer, which may click or close it.
''' </summary>
Friend NotInheritable Class Dialogs
    Implements IDisposable

    Private ReadOnly _timer As New Timer With {.Interval = 50}
    Private ReadOnly _answered As New HashSet(Of Form)
    ''' <summary>"FormType: text" of every window seen, in order; a message box gives its message.</summary>
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ByVal answer As Action(Of Form, String))
        AddHandler _timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If _answered.Add(f) Then
                        Dim text As String = Message(f)
                        Seen.Add(f.GetType().Name & ": " & text)
                        answer(f, text)
                    End If
                Next
            End Sub
        _timer.Start()
    End Sub

    ''' <summary>A message box's message (Mono keeps it in a private field), else the form's title.</summary>
    Private Shared Function Message(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, f.Text, CStr(field.GetValue(f)))
    End Function

    ''' <summary>Clicks the button of the form whose name or text is given.</summary>
    Public Shared Sub Click(ByVal f As Form, ByVal button As String)
        Find(Of Button)(f, Function(b) b.Name = button OrElse b.Text = button).PerformClick()
    End Sub

    Public Shared Function Find(Of T As Control)(ByVal f As Form, ByVal match As Func(Of T, Boolean)) As T
        Return All(f).OfType(Of T)().First(match)
    End Function

    Private Shared Function All(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(All(x)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
