''' <summary>
''' The program's base dialog form: fixed border, no minimize or maximize box, centered on its
''' parent and left out of the task bar.
''' </summary>
Public Class cBaseDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub

End Class
