Partial Class frmAbout
    Inherits cBaseDialog

    'dispose overload: for clean-up code
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then 'containers
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing) 'let base clean-up too
    End Sub

    'required by windows designer
    Private components As System.ComponentModel.IContainer

    'note: the win designer requires this code to be declared this way
    '       do not modify this code in the editor
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblProdVerHdr = New System.Windows.Forms.Label
        Me.lblProdVer = New System.Windows.Forms.Label
        Me.lblProdName = New System.Windows.Forms.Label
        Me.butOK = New System.Windows.Forms.Button
        Me.lblCompanyHdr = New System.Windows.Forms.Label
        Me.lblCompany = New System.Windows.Forms.Label
        Me.lnkProdSite = New System.Windows.Forms.LinkLabel
        Me.lblRegisterNum = New System.Windows.Forms.Label
        Me.lblRegisterNumHdr = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblProdVerHdr
        '
        Me.lblProdVerHdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProdVerHdr.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProdVerHdr.Location = New System.Drawing.Point(24, 56)
        Me.lblProdVerHdr.Name = "lblProdVerHdr"
        Me.lblProdVerHdr.Size = New System.Drawing.Size(112, 20)
        Me.lblProdVerHdr.TabIndex = 1
        Me.lblProdVerHdr.Text = "Product Version:"
        Me.lblProdVerHdr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProdVer
        '
        Me.lblProdVer.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProdVer.Location = New System.Drawing.Point(152, 56)
        Me.lblProdVer.Name = "lblProdVer"
        Me.lblProdVer.Size = New System.Drawing.Size(168, 20)
        Me.lblProdVer.TabIndex = 2
        Me.lblProdVer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProdName
        '
        Me.lblProdName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProdName.Location = New System.Drawing.Point(24, 16)
        Me.lblProdName.Name = "lblProdName"
        Me.lblProdName.Size = New System.Drawing.Size(264, 23)
        Me.lblProdName.TabIndex = 4
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(112, 208)
        Me.butOK.Name = "butOK"
        Me.butOK.TabIndex = 5
        Me.butOK.Text = "OK"
        '
        'lblCompanyHdr
        '
        Me.lblCompanyHdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyHdr.Location = New System.Drawing.Point(24, 96)
        Me.lblCompanyHdr.Name = "lblCompanyHdr"
        Me.lblCompanyHdr.Size = New System.Drawing.Size(104, 20)
        Me.lblCompanyHdr.TabIndex = 6
        Me.lblCompanyHdr.Text = "Developed By:"
        Me.lblCompanyHdr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCompany
        '
        Me.lblCompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompany.Location = New System.Drawing.Point(152, 96)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(168, 20)
        Me.lblCompany.TabIndex = 7
        '
        'lnkProdSite
        '
        Me.lnkProdSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkProdSite.Location = New System.Drawing.Point(64, 168)
        Me.lnkProdSite.Name = "lnkProdSite"
        Me.lnkProdSite.Size = New System.Drawing.Size(224, 20)
        Me.lnkProdSite.TabIndex = 8
        Me.lnkProdSite.TabStop = True
        Me.lnkProdSite.Text = "Coin Vault Web Site"
        '
        'lblRegisterNum
        '
        Me.lblRegisterNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegisterNum.Location = New System.Drawing.Point(152, 136)
        Me.lblRegisterNum.Name = "lblRegisterNum"
        Me.lblRegisterNum.Size = New System.Drawing.Size(168, 20)
        Me.lblRegisterNum.TabIndex = 10
        '
        'lblRegisterNumHdr
        '
        Me.lblRegisterNumHdr.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegisterNumHdr.Location = New System.Drawing.Point(24, 136)
        Me.lblRegisterNumHdr.Name = "lblRegisterNumHdr"
        Me.lblRegisterNumHdr.Size = New System.Drawing.Size(104, 20)
        Me.lblRegisterNumHdr.TabIndex = 9
        Me.lblRegisterNumHdr.Text = "Registration #:"
        Me.lblRegisterNumHdr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 243)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRegisterNum, Me.lblRegisterNumHdr, Me.lnkProdSite, Me.lblCompany, Me.lblCompanyHdr, Me.butOK, Me.lblProdName, Me.lblProdVer, Me.lblProdVerHdr})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Coin Vault"
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents lblProdVerHdr As System.Windows.Forms.Label
    Private WithEvents lblProdVer As System.Windows.Forms.Label
    Friend WithEvents butOK As System.Windows.Forms.Button
    Private WithEvents lblCompanyHdr As System.Windows.Forms.Label
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Private WithEvents lblProdName As System.Windows.Forms.Label
    Protected WithEvents lnkProdSite As System.Windows.Forms.LinkLabel
    Protected WithEvents lblRegisterNum As System.Windows.Forms.Label
    Protected WithEvents lblRegisterNumHdr As System.Windows.Forms.Label

End Class
