Imports System.Configuration
Imports System.Data.Common

Namespace Passwordstate
    Public Class Common

        Public Shared Sub CommonDeleteRoutine(ByVal table As String, ByVal keyField As String, ByVal keyValue As String, ByVal parentField As String, ByVal parentValue As String)
            Execute("DELETE FROM " & table & " WHERE " & keyField & " = @p0 AND " & parentField & " = @p1", keyValue, parentValue)
        End Sub

        'runs the SQL with the values as parameters @p0, @p1, ...
        Friend Shared Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
            ' The connection string named "Database" also supplies the provider name, which picks
            ' the ADO.NET factory used to build the connection.
            Dim settings = ConfigurationManager.ConnectionStrings("Database")
            Using conn = DbProviderFactories.GetFactory(settings.ProviderName).CreateConnection()
                conn.ConnectionString = settings.ConnectionString
                conn.Open()
                Using cmd = conn.CreateCommand()
                    cmd.CommandText = sql
                    For i = 0 To values.Length - 1
                        Dim p = cmd.CreateParameter()
                        ' Names follow position, so values(0) binds to @p0; callers must order
                        ' values to match their placeholders, and an empty array adds no
                        ' parameters.
                        p.ParameterName = "@p" & i
                        p.Value = values(i)
                        cmd.Parameters.Add(p)
                    Next
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class
End Namespace
