Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>Runs the BLLs' parameterised queries on the database of web.config's connection string "CAS".</summary>
    Friend Module DataAccess

        Friend Function Connect() As NpgsqlConnection
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            conn.Open()
            Return conn
        End Function

        ''' <summary>Gives values to @p0, @p1, ... in order; Nothing is stored as null.</summary>
        Friend Sub AddParameters(ByVal cmd As NpgsqlCommand, ByVal ParamArray values() As Object)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
        End Sub

        Friend Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using conn As NpgsqlConnection = Connect(), cmd As New NpgsqlCommand(sql, conn)
                AddParameters(cmd, values)
                Dim table As New DataTable
                Using adapter As New NpgsqlDataAdapter(cmd)
                    adapter.Fill(table)
                End Using
                Return table
            End Using
        End Function

        ''' <summary>The first value of the first row as text; "" when there is no row or it is null.</summary>
        Friend Function Text(ByVal sql As String, ByVal ParamArray values() As Object) As String
            Dim table As DataTable = Query(sql, values)
            If table.Rows.Count = 0 Then Return ""
            Return table.Rows(0)(0).ToString()
        End Function

    End Module
End Namespace
