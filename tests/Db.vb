Imports Npgsql
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Reads (and, for set-up only, writes) the PostgreSQL database behind the SQL Server stand-in.</summary>
Public Module Db
    Private ReadOnly ConnectionString As String = If(Environment.GetEnvironmentVariable("FV_PG"), "Host=127.0.0.1;Port=5433;Username=postgres;Database=fuerzaventa")

    ''' <summary>Runs a query with positional parameters ($1, $2, ...) and returns its rows.</summary>
    Public Function Rows(sql As String, ParamArray values As Object()) As List(Of Object())
        Using conn As New NpgsqlConnection(ConnectionString)
            conn.Open()
            Using cmd As New NpgsqlCommand(sql, conn)
                For Each v In values : cmd.Parameters.Add(New NpgsqlParameter With {.Value = v}) : Next
                Using reader = cmd.ExecuteReader()
                    Dim result As New List(Of Object())
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        reader.GetValues(row)
                        result.Add(row)
                    End While
                    Return result
                End Using
            End Using
        End Using
    End Function

    ''' <summary>The first column of the first row, or Nothing.</summary>
    Public Function Scalar(sql As String, ParamArray values As Object()) As Object
        Dim result = Rows(sql, values)
        Return If(result.Count = 0, Nothing, result(0)(0))
    End Function
End Module
