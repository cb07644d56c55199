'*******************************************************************************
' 代替: Oracle ODP.NET (Oracle.DataAccess.Client) の代わり。
' Oracle サーバーも ODP.NET も入手できないため、呼ばれるメンバーだけを持ち、
' すべての呼び出しを Npgsql (PostgreSQL) に引き渡す。接続文字列は初期設定の Xmlオラクル。
'*******************************************************************************
Imports Npgsql

Namespace Oracle.DataAccess.Client

    ''' <summary>
    ''' Unlike ODP.NET's OracleConnection, this class is not IDisposable, so it cannot go in a Using
    ''' block; every call goes to the wrapped NpgsqlConnection.
    ''' </summary>
    Public Class OracleConnection
        Friend mobjConn As New NpgsqlConnection()

        Public Property ConnectionString As String
            Get
                Return mobjConn.ConnectionString
            End Get
            Set(value As String)
                mobjConn.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mobjConn.State
            End Get
        End Property

        Public Sub Open()
            mobjConn.Open()
        End Sub

        Public Sub Close()
            mobjConn.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mobjConn.BeginTransaction())
        End Function
    End Class

    Public Class OracleTransaction
        Friend mobjTrn As NpgsqlTransaction

        Friend Sub New(ByVal objTrn As NpgsqlTransaction)
            mobjTrn = objTrn
        End Sub

        Public Sub Commit()
            mobjTrn.Commit()
        End Sub

        Public Sub Rollback()
            mobjTrn.Rollback()
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Friend mobjCmd As NpgsqlCommand
        Private mobjParams As OracleParameterCollection

        Public Sub New(ByVal strSQL As String, ByVal objConn As OracleConnection)
            mobjCmd = New NpgsqlCommand(strSQL, objConn.mobjConn)
            mobjParams = New OracleParameterCollection(mobjCmd)
        End Sub

        Public WriteOnly Property Transaction As OracleTransaction
            Set(value As OracleTransaction)
                If value Is Nothing Then
                    mobjCmd.Transaction = Nothing
                Else
                    mobjCmd.Transaction = value.mobjTrn
                End If
            End Set
        End Property

        Public ReadOnly Property Parameters As OracleParameterCollection
            Get
                Return mobjParams
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return mobjCmd.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return mobjCmd.ExecuteScalar()
        End Function

        Public Function ExecuteReader() As OracleDataReader
            ' Npgsql allows only one open reader per connection, unlike ODP.NET, which allows
            ' several.
            Return New OracleDataReader(mobjCmd.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mobjCmd.Dispose()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Private mobjCmd As NpgsqlCommand

        Friend Sub New(ByVal objCmd As NpgsqlCommand)
            mobjCmd = objCmd
        End Sub

        ' Oracle の :名前 をそのまま使う（Npgsql は :名前 も受け付ける）。
        Public Sub Add(ByVal strName As String, ByVal objValue As Object)
            ' ODP.NET binds by position unless BindByName is set, and its Add returns the new
            ' OracleParameter; here binding is by name and nothing is returned.
            mobjCmd.Parameters.AddWithValue(strName.TrimStart(":"c), If(objValue, DBNull.Value))
        End Sub
    End Class

    Public Class OracleDataReader
        Implements IDisposable

        Private mobjRdr As NpgsqlDataReader

        Friend Sub New(ByVal objRdr As NpgsqlDataReader)
            mobjRdr = objRdr
        End Sub

        Public Function Read() As Boolean
            Return mobjRdr.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return mobjRdr(strName)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            mobjRdr.Dispose()
        End Sub
    End Class

End Namespace
