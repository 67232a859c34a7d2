' Stand-in for Oracle's System.Data.OracleClient: hands every call on to Npgsql.
Namespace System.Data.OracleClient
    Public Class OracleConnection
        Friend C As New NpgsqlConnection
        Public Sub New()
        End Sub
        Public Sub New(s As String)
            C.ConnectionString = s
        End Sub
        Public Property ConnectionString As String
            Get
                Return C.ConnectionString
            End Get
            Set(v As String)
                C.ConnectionString = v
            End Set
        End Property
        Public ReadOnly Property State As ConnectionState
            Get
                Return C.State
            End Get
        End Property
        Public Sub Open()
            C.Open()
        End Sub
        Public Sub Close()
            C.Close()
        End Sub
        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction With {.T = C.BeginTransaction(), .Connection = Me}
        End Function
    End Class

    Public Class OracleTransaction
        Friend T As NpgsqlTransaction
        Public Property Connection As OracleConnection
        Public Sub Commit()
            T.Commit()
        End Sub
        Public Sub Rollback()
            T.Rollback()
        End Sub
    End Class

    Public Class OracleCommand
        Friend M As New NpgsqlCommand
        Private mc As OracleConnection, mt As OracleTransaction
        Public Sub New()
        End Sub
        Public Sub New(sql As String, conn As OracleConnection)
            CommandText = sql : Connection = conn
        End Sub
        Public Property CommandType As CommandType
            Get
                Return M.CommandType
            End Get
            Set(v As CommandType)
                M.CommandType = v
            End Set
        End Property
        Public Property CommandText As String
            Get
                Return M.CommandText
            End Get
            Set(v As String)
                ' Unlike System.Data.OracleClient, which sends command text unchanged, this setter
                ' rewrites ALTER INDEX name REBUILD into the PostgreSQL statement REINDEX INDEX
                ' name; any other text passes through as is.
                Dim r = Regex.Match(v, "^\s*ALTER\s+INDEX\s+(\S+)\s+REBUILD\s*$", RegexOptions.IgnoreCase)
                M.CommandText = If(r.Success, "REINDEX INDEX " & r.Groups(1).Value, v)
            End Set
        End Property
        Public Property Connection As OracleConnection
            Get
                Return mc
            End Get
            Set(v As OracleConnection)
                mc = v : M.Connection = If(v Is Nothing, Nothing, v.C)
            End Set
        End Property
        Public Property Transaction As OracleTransaction
            Get
                Return mt
            End Get
            Set(v As OracleTransaction)
                mt = v : M.Transaction = If(v Is Nothing, Nothing, v.T)
            End Set
        End Property
        ''' <summary>
        ''' Returns Npgsql's parameter collection rather than an OracleParameterCollection, so
        ''' parameters added here are Npgsql parameters.
        ''' </summary>
        Public ReadOnly Property Parameters As NpgsqlParameterCollection
            Get
                Return M.Parameters
            End Get
        End Property
        Public Property CommandTimeout As Integer
            Get
                Return M.CommandTimeout
            End Get
            Set(v As Integer)
                M.CommandTimeout = v
            End Set
        End Property
        Public Function ExecuteNonQuery() As Integer
            Return M.ExecuteNonQuery()
        End Function
        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader With {.R = M.ExecuteReader()}
        End Function
        Public Function ExecuteScalar() As Object
            Return M.ExecuteScalar()
        End Function
    End Class

    Public Class OracleDataReader
        Friend R As NpgsqlDataReader
        Public Function Read() As Boolean
            Return R.Read()
        End Function
        Default Public ReadOnly Property Item(i As Integer) As Object
            Get
                Return R(i)
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return R(name)
            End Get
        End Property
        Public Function GetValue(i As Integer) As Object
            Return R.GetValue(i)
        End Function
        Public Function IsDBNull(i As Integer) As Boolean
            Return R.IsDBNull(i)
        End Function
        Public ReadOnly Property FieldCount As Integer
            Get
                Return R.FieldCount
            End Get
        End Property
        Public Function GetName(i As Integer) As String
            Return R.GetName(i)
        End Function
        Public Sub Close()
            R.Close()
        End Sub
        Public ReadOnly Property HasRows As Boolean
            Get
                Return R.HasRows
            End Get
        End Property
    End Class

    Public Class OracleDataAdapter
        Private A As NpgsqlDataAdapter
        Public Sub New(cmd As OracleCommand)
            A = New NpgsqlDataAdapter(cmd.M)
        End Sub
        Public Function Fill(dt As DataTable) As Integer
            Return A.Fill(dt)
        End Function
    End Class
End Namespace
