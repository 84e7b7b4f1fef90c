Imports System.Reflection

''' <summary>
''' While it lives, answers each message box the test's own calls open on this thread: records its
''' text and gives it the next answer (the last answer repeats; OK by default).
''' </summary>
Public Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly answers As DialogResult()
    Private ReadOnly timer As New Timer With {.Interval = 200}

    Public Sub New(ParamArray answers As DialogResult())
        Me.answers = If(answers.Length = 0, {DialogResult.OK}, answers)
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Dim wanted = answers(Math.Min(Texts.Count, answers.Length - 1))
            Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            ' Mono's box answers through one handler a button (OkClick, YesClick, NoClick...); its Yes
            ' and No buttons carry no DialogResult to press them by.
            box.GetType().GetMethod(wanted.ToString() & "Click", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase).Invoke(box, {box, EventArgs.Empty})
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
