Partial Class frmCategoryList
    Inherits cBaseform

    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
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
    Friend WithEvents gridList As System.Windows.Forms.DataGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.gridList = New System.Windows.Forms.DataGrid
        Me.butDetails = New System.Windows.Forms.Button
        Me.butAdd = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.butOK = New System.Windows.Forms.Button
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridList
        '
        Me.gridList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridList.CaptionText = "Expense List"
        Me.gridList.CaptionVisible = False
        Me.gridList.DataMember = ""
        Me.gridList.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridList.Location = New System.Drawing.Point(16, 8)
        Me.gridList.Name = "gridList"
        Me.gridList.ParentRowsVisible = False
        Me.gridList.ReadOnly = True
        Me.gridList.Size = New System.Drawing.Size(800, 376)
        Me.gridList.TabIndex = 7
        '
        'butDetails
        '
        Me.butDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butDetails.Location = New System.Drawing.Point(512, 408)
        Me.butDetails.Name = "butDetails"
        Me.butDetails.Size = New System.Drawing.Size(80, 23)
        Me.butDetails.TabIndex = 14
        Me.butDetails.Text = "Details"
        '
        'butAdd
        '
        Me.butAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAdd.Location = New System.Drawing.Point(344, 408)
        Me.butAdd.Name = "butAdd"
        Me.butAdd.Size = New System.Drawing.Size(136, 23)
        Me.butAdd.TabIndex = 13
        Me.butAdd.Text = "Create New Category"
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(616, 408)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 12
        Me.butCancel.Text = "Cancel"
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(712, 408)
        Me.butOK.Name = "butOK"
        Me.butOK.TabIndex = 11
        Me.butOK.Text = "OK"
        '
        'frmCategoryList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(816, 453)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.butDetails, Me.butAdd, Me.butCancel, Me.butOK, Me.gridList})
        Me.Name = "frmCategoryList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Category List"
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
