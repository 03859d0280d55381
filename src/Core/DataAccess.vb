Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>The BLL classes' way to the store's PostgreSQL database (connection string "PharmacyStore" in Web.config).</summary>
    Friend NotInheritable Class DataAccess

        Private Sub New()
        End Sub

        Public Shared Function OpenConnection() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("PharmacyStore").ConnectionString)
            connection.Open()
            Return connection
        End Function

        ''' <summary>A command over the connection; parameters come as name, value pairs (@name in the SQL), Nothing standing for NULL.</summary>
        Public Shared Function CreateCommand(ByVal connection As NpgsqlConnection, ByVal transaction As NpgsqlTransaction, ByVal sql As String, ByVal ParamArray parameters As Object()) As NpgsqlCommand
            Dim command As New NpgsqlCommand(sql, connection, transaction)
            For index As Integer = 0 To parameters.Length - 2 Step 2
                command.Parameters.AddWithValue(CStr(parameters(index)), If(parameters(index + 1), DBNull.Value))
            Next
            Return command
        End Function

        ''' <summary>The rows the query returns, with its column names in capitals as the pages read them.</summary>
        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray parameters As Object()) As DataTable
            Dim table As New DataTable
            Using connection As NpgsqlConnection = OpenConnection()
                Using adapter As New NpgsqlDataAdapter(CreateCommand(connection, Nothing, sql, parameters))
                    adapter.Fill(table)
                End Using
            End Using
            For Each column As DataColumn In table.Columns
                column.ColumnName = column.ColumnName.ToUpperInvariant()
            Next
            Return table
        End Function

        Public Shared Function GetValue(ByVal sql As String, ByVal ParamArray parameters As Object()) As Object
            Using connection As NpgsqlConnection = OpenConnection()
                Return CreateCommand(connection, Nothing, sql, parameters).ExecuteScalar()
            End Using
        End Function

    End Class

End Namespace
