''' <summary>
''' Drives modal windows from a timer: each step runs on a tick until it returns True. Message boxes
''' (under Mono, forms of type MessageBox+MessageBoxForm) are read and closed as they appear.
''' </summary>
Public Class UI
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly pending As New Queue(Of Func(Of Boolean))

    ''' <summary>Runs start, which may block in ShowDialog, while the steps act on the open forms.</summary>
    Public Sub Run(ByVal start As Action, ByVal ParamArray steps() As Func(Of Boolean))
        For Each s In steps : pending.Enqueue(s) : Next
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, AddressOf Tick
            t.Start()
            start()
            Dim limit = DateTime.Now.AddSeconds(20)
            While pending.Count > 0 AndAlso DateTime.Now < limit
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            t.Stop()
        End Using
        Tick(Nothing, EventArgs.Empty)
        Assert.True(pending.Count = 0, "a step did not finish")
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Messages.Add(f.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(f))))
                f.Close()
            End If
        Next
        While pending.Count > 0 AndAlso pending.Peek()()
            pending.Dequeue()
        End While
    End Sub

    ''' <summary>The open form of type T, or Nothing.</summary>
    Public Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function
End Class
