Partial Class frmSplit
    Inherits cBaseform

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents treeCategories As MyTreeView
    Friend WithEvents splitter As System.Windows.Forms.Splitter

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.treeCategories = New MyTreeView
        Me.splitter = New System.Windows.Forms.Splitter
        Me.SuspendLayout()
        '
        'treeCategories
        '
        Me.treeCategories.Dock = System.Windows.Forms.DockStyle.Left
        Me.treeCategories.HideSelection = False
        Me.treeCategories.Name = "treeCategories"
        Me.treeCategories.Size = New System.Drawing.Size(240, 600)
        Me.treeCategories.TabIndex = 0
        '
        'splitter
        '
        Me.splitter.Location = New System.Drawing.Point(240, 0)
        Me.splitter.Name = "splitter"
        Me.splitter.Size = New System.Drawing.Size(4, 600)
        Me.splitter.TabIndex = 1
        '
        'frmSplit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1000, 600)
        Me.Controls.Add(Me.splitter)
        Me.Controls.Add(Me.treeCategories)
        Me.IsMdiContainer = True
        Me.Name = "frmSplit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Coin Vault"
        Me.ResumeLayout(False)

    End Sub

End Class
