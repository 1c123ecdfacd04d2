Imports System.Data.SqlClient
Imports CoinVault

''' <summary>
''' cSQLAccess against the SQL Server stand-in: result columns carry their table types, and a
''' statement that names what is not there is an error, not an empty result.
''' </summary>
Public Class DataAccessTests

    <Fact>
    Public Sub QueriesKeepColumnTypesAndUnknownNamesRaiseSqlException()
        InstalledDatabase.EnsureInstalled()
        Dim objDS As DataSet = New cSQLAccess().RunSql("select UserID, LoginName, Enabled, DateCreated, FirstName + ' ' + LastName as FullName from dbo.Users where LoginName = 'ADMIN'", "Users")
        Dim objRow As DataRow = objDS.Tables("Users").Rows(0)
        Assert.IsType(Of Integer)(objRow("UserID"))
        Assert.Equal(True, objRow("Enabled"))
        Assert.IsType(Of Date)(objRow("DateCreated"))
        Assert.Equal("CoinVault Administrator", objRow("FullName"))

        Assert.Contains("Nope", Assert.Throws(Of SqlException)(Function() New cSQLAccess().RunSql("select Nope from Users", "Users")).Message)
        Assert.Contains("Nowhere", Assert.Throws(Of SqlException)(Function() New cSQLAccess().RunSql("select * from Nowhere", "T")).Message)

        ' The reader overload reports its success.
        Dim objReader As SqlDataReader = Nothing
        Assert.True(New cSQLAccess().RunSql("select LoginName from Users", objReader))
        Assert.True(objReader.Read())
        objReader.Close()
    End Sub

    <Fact>
    Public Sub AnAccessBuiltFromServerDatabaseAndLoginUsesThem()
        InstalledDatabase.EnsureInstalled()
        Dim strConnection As String = New cSQLAccess().ConnectionString
        Try
            Assert.Contains("Nowhere", Assert.Throws(Of SqlException)(Function() New cSQLAccess(InstalledDatabase.Server, "Nowhere", "sa", "").RunSql("select 1 as N", "T")).Message)
        Finally
            ' The connection string constructor puts back the one that every access shares.
            Dim objRestore As New cSQLAccess(strConnection)
        End Try
    End Sub

End Class
