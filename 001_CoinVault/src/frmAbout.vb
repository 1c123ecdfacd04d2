' Fills the About box as it loads. The registration number comes from cRegister, the version comes
' from the running assembly's name, and the company and product names come from the assembly's own
' attributes, each written into a label. Any exception while building the screen is reported in a
' message box with its message and source, and the form stays open with whatever labels were
' already set. The OK button closes the form, and the product-site link passes the shared
' g_strWebSite value to LaunchIE.
Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Windows.Forms
Imports System.Object
Imports System.Configuration.Install

Public Class frmAbout

    Public Sub New()
        MyBase.New()

        'required for windows designer support
        InitializeComponent()

        'add any initialization after the initializecomponent() call
    End Sub

#Region "Form Events"
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim objCustomAttributes() As Object
            Dim intCounter As Integer
            Dim objAssemblyName As AssemblyName
            Dim objAssembly As Assembly
            Dim objAssemblyCompanyAttribute As AssemblyCompanyAttribute
            Dim objAssemblyCopyrightAttribute As AssemblyCopyrightAttribute
            Dim objAssemblyDescriptionAttribute As AssemblyDescriptionAttribute
            Dim objAssemblyProductAttribute As AssemblyProductAttribute
            Dim objRegister As cRegister
            Dim objAssemblyTitleAttribute As AssemblyTitleAttribute
            Dim objAssemblyTrademarkAttribute As AssemblyTrademarkAttribute
            Dim strCustomAttributeName As String
            Dim strFullDescription As String
            Dim strRegister As String

            ' A fresh cRegister is made only for this lookup and released at once; whatever
            ' strRegister holds after the call goes straight into the registration label.
            objRegister = New cRegister
            objRegister.GetRegistrationNumber(strRegister)
            objRegister = Nothing

            'show registration #
            Me.lblRegisterNum.Text = strRegister

            ' GetExecutingAssembly returns the assembly holding this form's code, so the version
            ' shown is that of this program. Version.ToString gives all four parts here, for
            ' example 1.2.0.0.
            objAssembly = Assembly.GetExecutingAssembly()
            objAssemblyName = objAssembly.GetName()
            Me.lblProdVer.Text = objAssemblyName.Version.ToString
            objAssemblyName = Nothing

            ' False asks only for attributes declared directly on the assembly. Each attribute is
            ' matched below by its full type name as a string rather than by type, so only those
            ' exact attribute classes are recognised.
            objCustomAttributes = objAssembly.GetCustomAttributes(False)
            For intCounter = 0 To objCustomAttributes.Length - 1
                strCustomAttributeName = objCustomAttributes(intCounter).GetType().ToString()
                Select Case strCustomAttributeName
                    Case "System.Reflection.AssemblyCompanyAttribute"
                        objAssemblyCompanyAttribute = _
                            CType(objCustomAttributes(intCounter), _
                            AssemblyCompanyAttribute)
                        ' Only the company and product attributes feed labels. If the assembly
                        ' lacks one of them, its label keeps the text it already had.
                        Me.lblCompany.Text = objAssemblyCompanyAttribute.Company.ToString()
                        objAssemblyCompanyAttribute = Nothing
                    Case "System.Reflection.AssemblyCopyrightAttribute"
                        objAssemblyCopyrightAttribute = _
                            CType(objCustomAttributes(intCounter), _
                            AssemblyCopyrightAttribute)
                        strFullDescription = objAssemblyCopyrightAttribute.Copyright.ToString()
                    Case "System.Reflection.AssemblyDescriptionAttribute"
                        objAssemblyDescriptionAttribute = _
                            CType(objCustomAttributes(intCounter), _
                            AssemblyDescriptionAttribute)
                        strFullDescription = objAssemblyDescriptionAttribute.Description.ToString()
                    Case "System.Reflection.AssemblyProductAttribute"
                        objAssemblyProductAttribute = _
                            CType(objCustomAttributes(intCounter), _
                            AssemblyProductAttribute)
                        Me.lblProdName.Text = objAssemblyProductAttribute.Product.ToString()
                        objAssemblyProductAttribute = Nothing
                    Case "System.Reflection.AssemblyTrademarkAttribute"
                        objAssemblyTrademarkAttribute = _
                            CType(objCustomAttributes(intCounter), _
                            AssemblyTrademarkAttribute)
                        strFullDescription = objAssemblyTrademarkAttribute.Trademark.ToString()
                    Case "System.Reflection.AssemblyTitleAttribute"
                        objAssemblyTitleAttribute = _
                            CType(objCustomAttributes(intCounter), _
                            AssemblyTitleAttribute)
                        strFullDescription = objAssemblyTitleAttribute.Title.ToString()
                End Select
            Next intCounter
            objCustomAttributes = Nothing

            objAssembly = Nothing

        Catch objException As Exception
            ' The message carries both the exception text and its source. Exit Sub then returns
            ' without retrying, so labels set before the failure keep their new values.
            Dim strMessage As String = "Screen build error: " & vbCrLf
            strMessage = strMessage & "Error message < " & objException.Message & " > " & vbCrLf
            strMessage = strMessage & "Error source < " & objException.Source & " >" & vbCrLf
            MsgBox(strMessage, m_objMsgBoxStyleScreenBuildError, "Coin Vault")
            Exit Sub
        End Try
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Me.Close()
    End Sub

    Private Sub lnkProdSite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkProdSite.LinkClicked
        Dim strMessage As String

        strMessage = g_strWebSite
        ' The link's own text is not used; the target always comes from the shared g_strWebSite
        ' value.
        LaunchIE(strMessage)
    End Sub
#End Region

End Class
