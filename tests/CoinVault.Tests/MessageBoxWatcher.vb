Imports System.Reflection

''' <summary>
''' Answers the message boxes a form shows while it is alive: each one's text is kept in
''' Messages and its first button (OK) is clicked. Mono's message box keeps its text in the
''' private field msgbox_text and its buttons in buttons.
''' </summary>
Public Class MessageBoxWatcher
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private WithEvents m_timer As New System.Windows.Forms.Timer

    Public Sub New()
        m_timer.Interval = 50
        m_timer.Start()
    End Sub

    Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", flags).GetValue(f)))
                CType(f.GetType().GetField("buttons", flags).GetValue(f), Button())(0).PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
    End Sub

End Class
