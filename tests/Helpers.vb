Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's own default mainForm, shown once, as a user's presses and the timer do:
''' through the protected On... methods that raise the events the program handles.
''' </summary>
Friend Module Helpers
    Private shown As Boolean

    Friend Function Main() As Global.Dmemo.mainForm
        Dim f As Global.Dmemo.mainForm = Global.Dmemo.My.MyProject.Forms.mainForm
        If Not shown Then
            f.Show()
            f.Timer1.Stop()
            shown = True
        End If
        Return f
    End Function

    Friend Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(target, New Object() {e})
    End Sub

    ''' <summary>A left press at a point of a window.</summary>
    Friend Sub Press(ByVal target As Object, ByVal p As Point)
        Raise(target, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
    End Sub

    ''' <summary>The middle of one of the main window's private rectangles.</summary>
    Friend Function Centre(ByVal rectName As String) As Point
        Dim r As Rectangle = CType(GetType(Global.Dmemo.mainForm).
            GetField(rectName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Main()), Rectangle)
        Return New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Function

    Friend Sub Tick(ByVal count As Integer)
        For i As Integer = 1 To count
            Raise(Main().Timer1, "OnTick", EventArgs.Empty)
        Next
    End Sub
End Module
