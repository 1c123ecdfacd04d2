Partial Class frmCoinList
    Inherits cBaseform

    Friend WithEvents butAdd As System.Windows.Forms.Button
    Friend WithEvents butDetails As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents gridList As DataGridEx

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.gridList = New DataGridEx
        Me.butDetails = New System.Windows.Forms.Button
        Me.butAdd = New System.Windows.Forms.Button
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridList
        '
        Me.gridList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridList.CaptionVisible = False
        Me.gridList.DataMember = ""
        Me.gridList.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridList.Location = New System.Drawing.Point(8, 8)
        Me.gridList.Name = "gridList"
        Me.gridList.ParentRowsVisible = False
        Me.gridList.ReadOnly = True
        Me.gridList.Size = New System.Drawing.Size(720, 400)
        Me.gridList.TabIndex = 3
        '
        'butDetails
        '
        Me.butDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butDetails.Location = New System.Drawing.Point(648, 416)
        Me.butDetails.Name = "butDetails"
        Me.butDetails.Size = New System.Drawing.Size(80, 23)
        Me.butDetails.TabIndex = 2
        Me.butDetails.Text = "Details"
        '
        'butAdd
        '
        Me.butAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAdd.Location = New System.Drawing.Point(544, 416)
        Me.butAdd.Name = "butAdd"
        Me.butAdd.Size = New System.Drawing.Size(96, 23)
        Me.butAdd.TabIndex = 1
        Me.butAdd.Text = "Add Coin"
        '
        'frmCoinList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(736, 448)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.butDetails, Me.butAdd, Me.gridList})
        Me.Name = "frmCoinList"
        Me.Text = "Coins"
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
