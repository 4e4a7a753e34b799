''' <summary>
''' Drives modal windows from a timer: each step runs on a tick until it returns True. Message boxes
''' (under Mono, forms of type MessageBox+MessageBoxForm) are read and closed as they appear.
''' </summary>
Public Class UI
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly pending As New Queue(Of Func(Of Boolean))
    Private busy As Boolean
    Private failure As Exception

    ''' <summary>Runs start, which may block in ShowDialog, while the steps act on the open forms.</summary>
    Public Sub Run(ByVal start As Action, ByVal ParamArray steps() As Func(Of Boolean))
        For Each s In steps : pending.Enqueue(s) : Next
        ' Two timers: a step that opens a message box blocks its own timer, not the other one.
        Using t As New Timer With {.Interval = 50}, boxes As New Timer With {.Interval = 50}
            AddHandler t.Tick, AddressOf Tick
            AddHandler boxes.Tick, AddressOf CloseMessageBoxes
            t.Start()
            boxes.Start()
            start()
            Dim limit = DateTime.Now.AddSeconds(20)
            While pending.Count > 0 AndAlso DateTime.Now < limit
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            t.Stop()
            boxes.Stop()
        End Using
        Tick(Nothing, EventArgs.Empty)
        If failure IsNot Nothing Then Throw New Exception("A step failed: " & failure.Message, failure)
        Assert.True(pending.Count = 0, "a step did not finish")
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Messages.Add(f.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(f))))
                f.Close()
            End If
        Next
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        CloseMessageBoxes(sender, e)
        If busy Then Return
        busy = True
        Try
            While pending.Count > 0 AndAlso pending.Peek()()
                pending.Dequeue()
            End While
        Catch ex As Exception
            failure = ex
            pending.Clear()
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                f.Close()
            Next
        Finally
            busy = False
        End Try
    End Sub

    ''' <summary>The open form of type T, or Nothing.</summary>
    Public Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function
End Class
