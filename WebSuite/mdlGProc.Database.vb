Partial Public Module mdlGProc

    ' Creates a new data file for a Jet data source: a SQLite file under the .mdb name given.
    Public Function gf_CreateAccessDatabase(ByVal pAppCode As String, ByVal pDBName As String, ByRef pErrMsg As String, ByVal pDBPassword As String) As Long
        Return gf_CreateDataFile(pDBName, pErrMsg)
    End Function

    ' Creates a new catalog for a SQLOLEDB data source: <SqlDataFolder>/<catalog>.sqlite, the file
    ' the OleDb stand-in serves for that Initial Catalog (SqlDataFolder empty: App_Data of the site).
    Public Function gf_CreateSQLDatabase(ByVal pAppCode As String, ByVal pServerName As String, ByVal pUserID As String, ByVal pPassword As String, ByVal pCatalog As String, ByRef pErrMsg As String, ByVal pDataPath As String, ByVal pUseWinAuth As String) As Long
        Dim lsFolder As String = System.Configuration.ConfigurationManager.AppSettings("SqlDataFolder") & ""
        If lsFolder.Trim = "" Then lsFolder = "App_Data"
        If Not IO.Path.IsPathRooted(lsFolder) Then lsFolder = IO.Path.Combine(HttpRuntime.AppDomainAppPath, lsFolder)
        Return gf_CreateDataFile(IO.Path.Combine(lsFolder, pCatalog & ".sqlite"), pErrMsg)
    End Function

    ' The rows of the table whose key column holds the value (the timer and the mobile page hand them to TimeEntry).
    Public Function gf_GetRow(ByVal pCN As OleDbConnection, ByVal sTable As String, ByVal sKey As String, ByVal sValue As String) As DataTable
        Dim da As New OleDbDataAdapter("SELECT * FROM " & sTable & " WHERE " & sKey & " = ?;", pCN)
        da.SelectCommand.Parameters.AddWithValue(sKey, sValue)
        Dim dt As New DataTable
        da.Fill(dt)
        Return dt
    End Function

    ' SQLite has no server logins, so there are no accounts to create.
    Public Function gf_CreateSQLAccounts(ByRef pCN As System.Data.OleDb.OleDbConnection) As Long
        Return 0
    End Function

    ' Runs App_Data/Schema.sql of the site into a new SQLite file. Returns 0, or an error number
    ' with its message in pErrMsg (53 schema not found, 58 file exists, 76 folder missing, 5 other).
    Private Function gf_CreateDataFile(ByVal pFileName As String, ByRef pErrMsg As String) As Long
        Dim lsFile As String = pFileName.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim lsSchema As String = IO.Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data", "Schema.sql")
        If Not IO.File.Exists(lsSchema) Then
            pErrMsg = "Schema file not found: " & lsSchema
            Return 53
        End If
        If IO.File.Exists(lsFile) Then
            pErrMsg = "The file " & pFileName & " already exists."
            Return 58
        End If
        If Not IO.Directory.Exists(IO.Path.GetDirectoryName(IO.Path.GetFullPath(lsFile))) Then
            pErrMsg = "The folder of " & pFileName & " does not exist."
            Return 76
        End If
        Try
            Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & lsFile)
                cn.Open()
                Using tr As Mono.Data.Sqlite.SqliteTransaction = cn.BeginTransaction()
                    Using cmd As New Mono.Data.Sqlite.SqliteCommand(IO.File.ReadAllText(lsSchema), cn, tr)
                        cmd.ExecuteNonQuery()
                    End Using
                    tr.Commit()
                End Using
            End Using
            pErrMsg = ""
            Return 0
        Catch ex As Exception
            pErrMsg = ex.Message
            Try
                IO.File.Delete(lsFile)
            Catch
            End Try
            Return 5
        End Try
    End Function

End Module
