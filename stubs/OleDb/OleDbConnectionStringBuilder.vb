' Stand-in for System.Data.OleDb.OleDbConnectionStringBuilder (Mono has no OleDb; see OleDbConnection.vb).
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnectionStringBuilder
        Inherits Global.System.Data.Common.DbConnectionStringBuilder

        Public Sub New(ByVal connectionString As String)
            MyBase.ConnectionString = connectionString
        End Sub

    End Class

End Namespace
