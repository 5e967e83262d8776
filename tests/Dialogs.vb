''' <summary>
''' Answers the modal dialogs that the code under test shows: a Windows Forms timer on the test's
''' own thread hands each new one to the answer given (by default it is closed), or shown again, again at the next tick while the answer
''' says it is not ready, and records its
''' message text, or its name for a form.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Private WithEvents tmr As New Timer With {.Interval = 100}
    Private ReadOnly answer As Func(Of Form, Boolean)
    Private ReadOnly handled As New HashSet(Of Form)
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(Optional ByVal answer As Func(Of Form, Boolean) = Nothing)
        Me.answer = answer
        tmr.Start()
    End Sub

    ''' <summary>Clicks the button with this caption, as a user would.</summary>
    Public Shared Sub Click(ByVal f As Form, ByVal caption As String)
        For Each b As Button In f.Controls.OfType(Of Button)()
            If b.Text.Replace("&", "") = caption Then b.PerformClick() : Exit Sub
        Next
        Throw New ArgumentException("no button " & caption & " on " & f.Name)
    End Sub

    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmr.Tick
        handled.RemoveWhere(Function(h) Not h.Visible)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f) Then
                If answer Is Nothing Then
                    f.Close()
                ElseIf Not answer(f) Then
                    Continue For
                End If
                handled.Add(f)
                Dim msg = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Seen.Add(If(msg Is Nothing, f.Name, msg.GetValue(f)))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Dispose()
    End Sub
End Class
