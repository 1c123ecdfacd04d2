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
    End Sub

End Class
