Imports System.ComponentModel

Partial Class DataGridEx
    Private components As IContainer
    Protected WithEvents objTimer As System.Windows.Forms.Timer

    Private Sub InitializeComponent()
        'This method is required by the Windows Form Designer
        components = New Container
        objTimer = New System.Windows.Forms.Timer(components)
    End Sub
End Class
