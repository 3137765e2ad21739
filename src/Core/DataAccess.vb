Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>Runs a query on the database named by the connection string "CAS" in Web.config.</summary>
    Friend Module DataAccess

        ''' <summary>Fills a table from the query; the parameters come in pairs of name and value.</summary>
        Friend Function GetDataTable(ByVal sql As String, ByVal ParamArray parameters() As Object) As DataTable
            Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("CAS")
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory(setting.ProviderName)
            Using connection As DbConnection = factory.CreateConnection()
                connection.ConnectionString = setting.ConnectionString
                Using command As DbCommand = connection.CreateCommand()
                    command.CommandText = sql
                    For i As Integer = 0 To parameters.Length - 1 Step 2
                        Dim parameter As DbParameter = command.CreateParameter()
                        parameter.ParameterName = CStr(parameters(i))
                        parameter.Value = If(parameters(i + 1), DBNull.Value)
                        command.Parameters.Add(parameter)
                    Next
                    Dim adapter As DbDataAdapter = factory.CreateDataAdapter()
                    adapter.SelectCommand = command
                    Dim table As New DataTable
                    adapter.Fill(table)
                    ' Column names come back in upper case, as the grid binds them.
                    For Each column As DataColumn In table.Columns
                        column.ColumnName = column.ColumnName.ToUpperInvariant()
                    Next
                    Return table
                End Using
            End Using
        End Function

    End Module

End Namespace
