Imports System.Reflection

''' <summary>
''' Reaches MainForm's private controls and handlers, and answers the modal dialogs the program opens.
''' </summary>
Public Module Helpers
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Function GetMember(target As Object, name As String) As Object
        Dim t As Type = target.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target)
            Dim f As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(target)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(name)
    End Function

    Public Sub SetMember(target As Object, name As String, value As Object)
        target.GetType().GetField(name, Flags).SetValue(target, value)
    End Sub

    Public Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Dim m = target.GetType().GetMethods(Flags).First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Try
            Return m.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' Runs the UI until the condition holds or the time is up.
    ''' </summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional milliseconds As Integer = 5000) As Boolean
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do Until condition()
            If Date.Now > until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The started main window. While it is open, every modal dialog that opens is noted and closed
    ''' with Result, after Answer (if set) has been given the dialog.
    ''' </summary>
    Public Class Ui
        Implements IDisposable
        Public ReadOnly Form As New ColorControllerLite.MainForm
        Public ReadOnly Texts As New List(Of String)
        Public Result As DialogResult = DialogResult.OK
        Public Answer As Action(Of Form)
        Private WithEvents timer As New Timer With {.Interval = 50}

        Public Sub New()
            timer.Start()
            Form.Show()
            Application.DoEvents()
        End Sub

        Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.Modal AndAlso f.Visible Then
                    Texts.Add(String.Join(" ", AllControls(f).Select(Function(c) c.Text)))
                    If Answer IsNot Nothing Then Answer(f)
                    f.DialogResult = Result
                End If
            Next
        End Sub

        Private Function AllControls(parent As Control) As IEnumerable(Of Control)
            Return parent.Controls.Cast(Of Control).SelectMany(Function(c) AllControls(c).Prepend(c))
        End Function

        Public Function Control(Of T)(name As String) As T
            Return GetMember(Form, name)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Result = DialogResult.OK
            Answer = Nothing
            Form.Close()
            Form.Dispose()
            timer.Dispose()
        End Sub
    End Class
End Module
