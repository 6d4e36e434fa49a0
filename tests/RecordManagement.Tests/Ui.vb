Imports System.Reflection

''' <summary>
''' Drives the module's forms as a user would, from the test thread: modal dialogs and message boxes
''' are answered from a WinForms timer that runs inside their modal loops.
''' </summary>
Public Class Ui
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy
    Private ReadOnly timer As New Timer With {.Interval = 40}
    Private ReadOnly handlers As New List(Of KeyValuePair(Of String, Action(Of Form)))
    Private ReadOnly seen As New HashSet(Of Form)
    Private ReadOnly handled As New Dictionary(Of Form, DateTime)
    ''' <summary>Dialogs the test left open (closed after a few seconds so no test hangs).</summary>
    Public ReadOnly LeftOpen As New List(Of String)
    ''' <summary>Texts of the message boxes shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Answers for the next Yes/No boxes; Yes when empty.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)

    Public Sub New()
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
    End Sub

    ''' <summary>Runs action once on the next form of this type name that opens.</summary>
    Public Sub OnForm(ByVal typeName As String, ByVal action As Action(Of Form))
        handlers.Add(New KeyValuePair(Of String, Action(Of Form))(typeName, action))
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each kv In handled.ToList()
            If kv.Key.IsDisposed OrElse Not kv.Key.Visible Then
                handled.Remove(kv.Key)
            ElseIf DateTime.Now > kv.Value Then
                handled.Remove(kv.Key)
                LeftOpen.Add(kv.Key.GetType().Name)
                kv.Key.Close()
            End If
        Next
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If seen.Contains(f) OrElse Not f.Visible Then Continue For
            If f.GetType().FullName.Contains("MessageBox") Then
                seen.Add(f)
                Messages.Add(MessageText(f))
                Dim yesNo As Boolean = f.Controls.Cast(Of Control)().Any(Function(c) TypeOf c Is Button AndAlso c.Text.Replace("&", "") = "Yes")
                f.DialogResult = If(yesNo, If(Answers.Count > 0, Answers.Dequeue(), DialogResult.Yes), DialogResult.OK)
                f.Close()
                Continue For
            End If
            Dim i As Integer = handlers.FindIndex(Function(h) h.Key = f.GetType().Name)
            If i >= 0 Then
                seen.Add(f)
                Dim action As Action(Of Form) = handlers(i).Value
                handlers.RemoveAt(i)
                handled(f) = DateTime.Now.AddSeconds(4)
                ' Mono fires no timer again while its Tick runs: a second timer answers what the
                ' action itself opens (message boxes, nested dialogs).
                Dim nested As New Timer With {.Interval = 40}
                AddHandler nested.Tick, AddressOf Tick
                nested.Start()
                Try
                    action(f)
                Catch ex As Exception
                    LeftOpen.Add(f.GetType().Name & ": " & ex.Message)
                Finally
                    nested.Dispose()
                End Try
            End If
        Next
    End Sub

    Private Shared Function MessageText(ByVal f As Form) As String
        For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If fi.FieldType Is GetType(String) AndAlso fi.Name.ToLower().Contains("text") Then Return CStr(fi.GetValue(f))
        Next
        Return f.Text
    End Function

    ''' <summary>Lets the message loop run for a while (timers, modeless forms).</summary>
    Public Shared Sub Pump(Optional ByVal ms As Integer = 200)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < until
    End Sub

    ''' <summary>A control or field of a form by its name (WithEvents members are properties).</summary>
    Public Shared Function Ctl(ByVal owner As Object, ByVal name As String) As Object
        Dim t As Type = owner.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 Then Return p.GetValue(owner)
            Dim fi As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If fi IsNot Nothing Then Return fi.GetValue(owner)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(owner.GetType().Name, name)
    End Function

    Public Shared Sub SetField(ByVal owner As Object, ByVal name As String, ByVal value As Object)
        Dim t As Type = owner.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing AndAlso p.CanWrite Then p.SetValue(owner, value) : Return
            Dim fi As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If fi IsNot Nothing Then fi.SetValue(owner, value) : Return
            t = t.BaseType
        Loop
        Throw New MissingMemberException(owner.GetType().Name, name)
    End Sub

    ''' <summary>Calls a method of the form (an event handler) by name, as the event would.</summary>
    Public Shared Function Invoke(ByVal owner As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim m As MethodInfo = owner.GetType().GetMethods(Flags).First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Try
            Return m.Invoke(If(m.IsStatic, Nothing, owner), args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Clicks a button of the form by its name.</summary>
    Public Shared Sub Click(ByVal owner As Object, ByVal name As String)
        CType(Ctl(owner, name), Button).PerformClick()
    End Sub

    Public Shared Function ModuleType(ByVal asm As Assembly, ByVal name As String) As Type
        Return asm.GetTypes().First(Function(t) t.Name = name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class
