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
    ''' While it is open, what the process writes on stderr (where the controller stand-in reports)
    ''' goes to a file, read by Text.
    ''' </summary>
    Public Class ControllerLog
        Implements IDisposable
        <Runtime.InteropServices.DllImport("libc")> Private Shared Function dup(fd As Integer) As Integer
        End Function
        <Runtime.InteropServices.DllImport("libc")> Private Shared Function dup2(fd As Integer, fd2 As Integer) As Integer
        End Function
        <Runtime.InteropServices.DllImport("libc")> Private Shared Function open(path As String, flags As Integer, mode As Integer) As Integer
        End Function
        <Runtime.InteropServices.DllImport("libc")> Private Shared Function close(fd As Integer) As Integer
        End Function
        Private ReadOnly path As String = IO.Path.GetTempFileName()
        Private ReadOnly saved As Integer = dup(2)

        Public Sub New()
            Dim file = open(path, &H241, &O644)
            dup2(file, 2)
            close(file)
        End Sub

        Public Function Text() As String
            Return IO.File.ReadAllText(path)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            dup2(saved, 2)
            close(saved)
        End Sub
    End Class

    ''' <summary>
    ''' The started main window. While it is open, every modal dialog that opens (but the
    ''' communication window) is noted, offered to Answer if set, and otherwise closed with Result.
    ''' </summary>
    Public Class Ui
        Implements IDisposable
        Public ReadOnly Form As New ColorControllerLite.MainForm
        Public ReadOnly Texts As New List(Of String)
        Public Result As DialogResult = DialogResult.OK
        ''' <summary>Given each dialog first; when it returns True the dialog is left to it, once.</summary>
        Public Answer As Func(Of Form, Boolean)
        Private WithEvents timer As New Timer With {.Interval = 50}

        Public Sub New()
            timer.Start()
            Form.Show()
            Application.DoEvents()
        End Sub

        Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.Modal AndAlso f.Visible AndAlso TypeOf f IsNot CommunicationWindow Then
                    Texts.Add(String.Join(" ", AllControls(f).Select(Function(c) c.Text)))
                    Dim handler = Answer
                    If handler IsNot Nothing AndAlso handler(f) Then
                        Answer = Nothing
                    Else
                        f.DialogResult = Result
                    End If
                End If
            Next
        End Sub

        Private Function AllControls(parent As Control) As IEnumerable(Of Control)
            Return parent.Controls.Cast(Of Control).SelectMany(Function(c) AllControls(c).Prepend(c))
        End Function

        Public Function Control(Of T)(name As String) As T
            Return GetMember(Form, name)
        End Function

        Public Function Connected() As Boolean
            Return WaitFor(Function() Form.statusLabel.Text = "接続")
        End Function

        Public Function Cues() As List(Of Object)
            Return GetMember(Form, "colorObjectList")
        End Function

        Public Function Loops() As List(Of List(Of Integer))
            Return GetMember(Form, "colorLoopList")
        End Function

        Public Sub Handle(handler As String, Optional e As EventArgs = Nothing)
            Invoke(Form, handler, Form, If(e, EventArgs.Empty))
        End Sub

        ''' <summary>
        ''' The point of the ring at the given angle, in degrees clockwise from the top.
        ''' </summary>
        Public Function RingPoint(angle As Double) As Point
            Dim panel = Control(Of Control)("graphAreaPanel")
            Dim r As Double = panel.Width * 0.4, a As Double = angle * Math.PI / 180
            Return New Point(CInt(panel.Width / 2 + r * Math.Sin(a)), CInt(panel.Height / 2 - r * Math.Cos(a)))
        End Function

        ''' <summary>
        ''' Puts the pointer over the ring at the angle and sends the panel's MouseMove, then the
        ''' given button event (MouseDown or MouseUp) if any.
        ''' </summary>
        Public Sub Pointer(angle As Double, Optional button As MouseButtons = MouseButtons.None, Optional buttonEvent As String = Nothing)
            Dim panel = Control(Of Control)("graphAreaPanel")
            Dim p = RingPoint(angle)
            Cursor.Position = panel.PointToScreen(p)
            Invoke(Form, "graphAreaPanel_MouseMove", panel, New MouseEventArgs(button, 0, p.X, p.Y, 0))
            If buttonEvent IsNot Nothing Then Invoke(Form, "graphAreaPanel_" & buttonEvent, panel, New MouseEventArgs(button, 1, p.X, p.Y, 0))
        End Sub

        ''' <summary>
        ''' Answers the next file dialog with the path, as a user typing it and pressing Save or Open.
        ''' </summary>
        Public Sub AnswerFileDialog(path As String)
            Answer = Function(f)
                         Dim name = AllControls(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                         If name Is Nothing Then Return False
                         name.Text = path
                         AllControls(f).OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                         Return True
                     End Function
        End Sub

        Public Sub Click(angle As Double)
            Pointer(angle, MouseButtons.Left, "MouseDown")
            Pointer(angle, MouseButtons.Left, "MouseUp")
        End Sub

        ''' <summary>
        ''' Drags the palette box's colour at (x, y) onto the ring at the angle.
        ''' </summary>
        Public Sub DropColour(angle As Double, Optional x As Integer = 90, Optional y As Integer = 30)
            Dim box = Control(Of Control)("colorBox")
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
            Invoke(Form, "colorBox_MouseDown", box, e)
            Cursor.Position = Control(Of Control)("graphAreaPanel").PointToScreen(RingPoint(angle))
            Invoke(Form, "colorBox_MouseMove", box, e)
            Invoke(Form, "colorBox_MouseUp", box, e)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Result = DialogResult.OK
            Answer = Nothing
            If Not Form.IsDisposed Then Form.Close()
            Form.Dispose()
            timer.Dispose()
        End Sub
    End Class
End Module
