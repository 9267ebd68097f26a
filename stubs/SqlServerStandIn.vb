' Stand-in for SQL Server, which no package registry serves: an ADO.NET provider, registered under
' the invariant name SqlServerStandIn in the running program's config, that runs the program's SQL
' unchanged on a SQLite file (Mono.Data.Sqlite). SQLite reads the code's [brackets], 'alias' and
' COUNT(DISTINCT(x)); T-SQL's two-argument ISNULL(a, b) becomes SQLite's IFNULL(a, b).

Namespace SqlServerStandIn
    Public NotInheritable Class Factory
        Inherits DbProviderFactory

        Public Shared ReadOnly Instance As New Factory

        Public Overrides Function CreateConnection() As DbConnection
            Return New SqliteConnection
        End Function

        Public Overrides Function CreateCommand() As DbCommand
            Return New Command
        End Function

        Public Overrides Function CreateParameter() As DbParameter
            Return New SqliteParameter
        End Function
    End Class

    Public Class Command
        Inherits DbCommand

        Private ReadOnly Sqlite As New SqliteCommand

        Public Overrides Property CommandText As String
            Get
                Return Sqlite.CommandText
            End Get
            Set(ByVal value As String)
                Sqlite.CommandText = System.Text.RegularExpressions.Regex.Replace(value, "\bISNULL\s*\(", "IFNULL(", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            End Set
        End Property

        ''' <summary>
        ''' CommandTimeout and CommandType are kept here but never handed to the SQLite command, so
        ''' no timeout applies and StoredProcedure has no effect, unlike SqlClient's SqlCommand,
        ''' which applies both.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer
        Public Overrides Property CommandType As CommandType
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Public Overrides Property DesignTimeVisible As Boolean

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Sqlite.Connection
            End Get
            Set(ByVal value As DbConnection)
                Sqlite.Connection = value
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return Sqlite.Parameters
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return Sqlite.Transaction
            End Get
            Set(ByVal value As DbTransaction)
                Sqlite.Transaction = value
            End Set
        End Property

        Public Overrides Sub Cancel()
            Sqlite.Cancel()
        End Sub

        Public Overrides Sub Prepare()
            Sqlite.Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return Sqlite.CreateParameter()
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return Sqlite.ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Sqlite.ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Sqlite.ExecuteScalar()
        End Function
    End Class
End Namespace
