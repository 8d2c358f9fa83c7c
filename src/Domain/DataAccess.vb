Imports Mono.Data.Sqlite

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>Runs a query whose values are @p0, @p1... into a DataTable, on the connection CAS.</summary>
    Friend Module DataAccess
        Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            Using cn As New SqliteConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString), cmd As New SqliteCommand(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Call New SqliteDataAdapter(cmd).Fill(table)
            End Using
            Return table
        End Function
    End Module
End Namespace
