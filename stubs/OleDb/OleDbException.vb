' Stand-in for System.Data.OleDb.OleDbException (Mono has no OleDb; this set of classes works over
' SQLite through Mono.Data.Sqlite). Raised with the texts Jet and SQL Server give, which the code reads.
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbException
        Inherits Global.System.Data.Common.DbException

        Friend Sub New(ByVal message As String, ByVal source As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(message, inner)
            Me.Source = source
        End Sub

    End Class

End Namespace
