Imports System
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Reflection.Assembly
Imports System.Diagnostics
Imports System.Diagnostics.FileVersionInfo

Public Module InformationMessageModule
    ''' <summary>
    ''' Builds the caption for both dialogs below from the major and minor parts of the executing
    ''' assembly's file version, so a file version of 2.3 gives "Vers. 2 di 3".
    ''' </summary>
    Public Function MsgTitolo() As String
        MsgTitolo = "Vers. " & _
        CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart) & _
        " di " & _
        CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart)
    End Function

    ''' <summary>
    ''' Shows an OK-only information box with the MsgTitolo caption and hands back the button
    ''' result.
    ''' </summary>
    Public Function InformationMessage(ByVal cMsg As String) As DialogResult
        InformationMessage = MessageBox.Show(cMsg, MsgTitolo(), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Function


    ''' <summary>
    ''' Yes/No variant of InformationMessage; callers compare the result with DialogResult.Yes.
    ''' </summary>
    Public Function QuestionMessage(ByVal cMsg As String) As DialogResult
        QuestionMessage = MessageBox.Show(cMsg, MsgTitolo(), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    End Function

End Module
