Imports System.Reflection

''' <summary>
''' Answers the modal windows a job opens, as a user would: a WinForms timer hands each new window
''' (newest first, each once) to the test's answer; message boxes are recorded with their text.
''' </summary>
Public Class MainWindowS17S26Dialogs
    Implements IDisposable

    Private WithEvents timer As New Timer With {.Interval = 250}
    Private ReadOnly answer As Action(Of Form)
    Private ReadOnly handled As New HashSet(Of Form)
    Private ReadOnly known As New HashSet(Of Form)
    ''' <summary>The text of each message box shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The type name of each other window shown, in order.</summary>
    Public ReadOnly Windows As New List(Of String)

    ''' <summary>answer gets every window but message boxes, which are answered with their first button.</summary>
    Public Sub New(ByVal answer As Action(Of Form))
        Me.answer = answer
        For Each f As Form In Application.OpenForms
            known.Add(f)
        Next
        timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            Dim f As Form = Application.OpenForms(i)
            If known.Contains(f) OrElse handled.Contains(f) OrElse Not f.Visible Then Continue For
            handled.Add(f)
            ' Answered after the tick: Mono does not tick a timer again while its Tick runs, and an
            ' answer may open the next modal window.
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(MessageText(f))
                Dim first As Button = f.Controls.OfType(Of Button)().OrderBy(Function(b) b.Left).FirstOrDefault()
                f.BeginInvoke(New Action(Sub() If first IsNot Nothing Then first.PerformClick() Else f.Close()))
            Else
                Windows.Add(f.GetType().Name)
                f.BeginInvoke(New Action(Sub() answer(f)))
            End If
            Exit For
        Next
    End Sub

    Public Shared Function MessageText(ByVal box As Form) As String
        Dim field As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, box.Text, CStr(field.GetValue(box)))
    End Function

    ''' <summary>Lets the window run until the condition holds (or 30 seconds pass).</summary>
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Raises a control's event as the user's key or mouse would (its protected On... method).</summary>
    Public Shared Sub Raise(ByVal control As Control, ByVal onMethod As String, ByVal e As EventArgs)
        control.GetType().GetMethod(onMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class
