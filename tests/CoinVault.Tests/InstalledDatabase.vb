Imports System.Configuration.Install
Imports System.Reflection
Imports CoinVault

''' <summary>
''' CoinVault's database on the SQL Server stand-in that tests/run started
''' (COINVAULT_SQL_SERVER), installed and uninstalled through cInstaller in the order Mono's
''' InstallUtil drives an installer.
''' </summary>
Public Class InstalledDatabase

    Private Shared s_bInstalled As Boolean = False

    Public Shared ReadOnly Property Server() As String
        Get
            Return Environment.GetEnvironmentVariable("COINVAULT_SQL_SERVER")
        End Get
    End Property

    ''' <summary>
    ''' Installs once per test run; a test that uninstalls installs again at its end.
    ''' </summary>
    Public Shared Sub EnsureInstalled()
        If Not s_bInstalled Then Install()
    End Sub

    Public Shared Sub Install()
        Dim state As New Hashtable
        Dim objInstaller As cInstaller = NewInstaller()
        CallStep(objInstaller, "OnBeforeInstall", state)
        objInstaller.Install(state)
        CallStep(objInstaller, "OnAfterInstall", state)
        CallStep(objInstaller, "OnCommitting", state)
        objInstaller.Commit(state)
        CallStep(objInstaller, "OnCommitted", state)
        s_bInstalled = True
    End Sub

    Public Shared Sub Uninstall()
        Dim state As New Hashtable
        Dim objInstaller As cInstaller = NewInstaller()
        CallStep(objInstaller, "OnBeforeUninstall", state)
        objInstaller.Uninstall(state)
        CallStep(objInstaller, "OnAfterUninstall", state)
        s_bInstalled = False
    End Sub

    Private Shared Function NewInstaller() As cInstaller
        Dim objInstaller As New cInstaller
        ' Mono's InstallContext keeps a leading slash in the key, so the keys are passed bare.
        objInstaller.Context = New InstallContext(Nothing, {"computername=" & Server, "username=sa", "password="})
        Return objInstaller
    End Function

    Private Shared Sub CallStep(ByVal objInstaller As Installer, ByVal strMethod As String, ByVal state As IDictionary)
        Try
            GetType(Installer).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objInstaller, {state})
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Sub

End Class
