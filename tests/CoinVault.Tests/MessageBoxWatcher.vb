Imports System.Reflection

''' <summary>
''' Answers the modal windows that forms open while it is alive. A message box has its text kept
''' in Messages and its first button (OK) clicked; Mono's message box keeps its text in the
''' private field msgbox_text and its buttons in buttons. Another open form of a type given to
''' Answer is handed once to that action, as a user would fill it in and close it.
''' </summary>
Public Class MessageBoxWatcher
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private WithEvents m_timer As New System.Windows.Forms.Timer
    Private m_answers As New Dictionary(Of Type, Action(Of Form))
    Private m_answered As New List(Of Form)

    Public Sub New()
        m_timer.Interval = 50
        m_timer.Start()
    End Sub

    Public Function Answer(Of T As Form)(ByVal action As Action(Of T)) As MessageBoxWatcher
        Return Answer(GetType(T), Sub(f) action(CType(f, T)))
    End Function

    ''' <summary>
    ''' For a window of a type that cannot be named, such as the form of Mono's print dialog.
    ''' </summary>
    Public Function Answer(ByVal objType As Type, ByVal action As Action(Of Form)) As MessageBoxWatcher
        m_answers(objType) = action
        Return Me
    End Function

    Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse m_answered.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                m_answered.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", flags).GetValue(f)))
                CType(f.GetType().GetField("buttons", flags).GetValue(f), Button())(0).PerformClick()
            ElseIf m_answers.ContainsKey(f.GetType()) Then
                m_answered.Add(f)
                ' Run after this tick returns, so that the timer goes on answering the message
                ' boxes the action opens.
                Dim objForm As Form = f
                f.BeginInvoke(New MethodInvoker(Sub() m_answers(objForm.GetType())(objForm)))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
    End Sub

End Class
