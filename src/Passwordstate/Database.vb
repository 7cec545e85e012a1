Imports Npgsql

Namespace Passwordstate

    ' Opens the connection named in Web.config and runs one command, whose values are passed as
    ' the parameters @p0, @p1, ... in order.
    Friend Class Database

        Shared Function Execute(strSQL As String, ParamArray arrValues() As Object) As DataTable

            Dim dt As New DataTable

            Using conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Security").ConnectionString)
                Using cmd As New NpgsqlCommand(strSQL, conn)

                    For i As Integer = 0 To arrValues.Length - 1
                        cmd.Parameters.AddWithValue("p" & i, If(arrValues(i), DBNull.Value))
                    Next

                    conn.Open()
                    Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                        dt.Load(dr)
                    End Using

                End Using
            End Using

            Return dt

        End Function

    End Class

End Namespace
