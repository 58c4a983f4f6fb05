''' <summary>
''' データベース接続（PostgreSQL、Npgsql）
''' </summary>
Public Class Com01Def

    ''' <summary>
    ''' 実行結果。負の値が失敗で、Inv（該当なし）は失敗ではない
    ''' </summary>
    Public Enum Com01Err
        ''' <summary>
        ''' Success and Inv are both non-negative, so a caller can test "&lt; 0" to tell a failure
        ''' apart from an empty result.
        ''' </summary>
        Success = 0
        Inv = 1
        Err = -1
        LockErr = -2
        ConnectErr = -3
    End Enum

    ''' <summary>ロック待ちの上限（ミリ秒）</summary>
    Private Const C_LOCK_TIMEOUT As Integer = 5000

    ''' <summary>
    ''' Each instance has one connection, opened by Open, and every command that MakeCommand builds
    ''' runs on it, so Open must succeed before any other call.
    ''' </summary>
    Private m_cnn As NpgsqlConnection
    ''' <summary>
    ''' This is set only between BeginTrans and Commit or RollBack; MakeCommand attaches it to each
    ''' command, so statements run in that span join the transaction.
    ''' </summary>
    Private m_trn As NpgsqlTransaction

    ''' <summary>最後のエラーメッセージ</summary>
    Public ErrMsg As String = ""

    ''' <summary>
    ''' 接続を開く
    ''' </summary>
    Public Function Open(ByVal PI_Host As String, ByVal PI_Port As String, ByVal PI_Database As String,
                         ByVal PI_User As String, ByVal PI_Password As String) As Com01Err
        Try
            Dim csb As New NpgsqlConnectionStringBuilder
            csb.Host = PI_Host
            ' CInt throws on an empty or non-numeric port string, and the Catch turns that into
            ' ConnectErr with the text in ErrMsg.
            csb.Port = CInt(PI_Port)
            csb.Database = PI_Database
            csb.Username = PI_User
            csb.Password = PI_Password
            m_cnn = New NpgsqlConnection(csb.ConnectionString)
            m_cnn.Open()
            ' This sets the session lock_timeout so a statement waiting on a lock fails after the
            ' limit instead of blocking; ToErr then reports that failure as LockErr.
            Using cmd As New NpgsqlCommand("SET lock_timeout = " & C_LOCK_TIMEOUT, m_cnn)
                cmd.ExecuteNonQuery()
            End Using
            Return Com01Err.Success
        Catch ex As Exception
            ErrMsg = ex.Message
            Return Com01Err.ConnectErr
        End Try
    End Function

    ''' <summary>
    ''' SELECT を実行して PO_ds の表 PI_TableName（"" は既定の表名）に読み込む
    ''' </summary>
    ''' <returns>Success=行あり、Inv=該当なし、LockErr=ロック待ち超過、それ以外の負値=失敗</returns>
    Public Function ExecuteAdapter(ByVal PI_Sql As String, ByVal PO_ds As DataSet, ByVal PI_TableName As String,
                                   ByVal ParamArray PI_Params() As NpgsqlParameter) As Com01Err
        Try
            Using cmd As NpgsqlCommand = MakeCommand(PI_Sql, PI_Params)
                Using da As New NpgsqlDataAdapter(cmd)
                    Dim intCnt As Integer
                    ' An empty name lets Fill use the adapter's default table name; otherwise rows
                    ' go into the named table, which is added to PO_ds if absent.
                    If PI_TableName = "" Then
                        intCnt = da.Fill(PO_ds)
                    Else
                        intCnt = da.Fill(PO_ds, PI_TableName)
                    End If
                    ' Fill returns the number of rows added, and zero is reported as Inv rather
                    ' than a failure, leaving ErrMsg unchanged.
                    If intCnt = 0 Then
                        Return Com01Err.Inv
                    End If
                End Using
            End Using
            Return Com01Err.Success
        Catch ex As Exception
            Return ToErr(ex)
        End Try
    End Function

    ''' <summary>
    ''' 更新系の SQL を実行する。PO_Count に処理件数を返す
    ''' </summary>
    Public Function RunSql(ByVal PI_Sql As String, ByRef PO_Count As Integer,
                           ByVal ParamArray PI_Params() As NpgsqlParameter) As Com01Err
        Try
            Using cmd As NpgsqlCommand = MakeCommand(PI_Sql, PI_Params)
                ' For UPDATE, INSERT or DELETE this is the affected-row count; FK01_WriteUnyoInfo
                ' uses 0 to decide whether to insert instead.
                PO_Count = cmd.ExecuteNonQuery()
            End Using
            Return Com01Err.Success
        Catch ex As Exception
            Return ToErr(ex)
        End Try
    End Function

    ''' <summary>
    ''' トランザクション開始。Commit か RollBack までの実行はこのトランザクションに入る
    ''' </summary>
    Public Function BeginTrans() As Com01Err
        Try
            ' If Open never succeeded, m_cnn is Nothing, and the resulting exception is returned
            ' as Err.
            m_trn = m_cnn.BeginTransaction()
            Return Com01Err.Success
        Catch ex As Exception
            Return ToErr(ex)
        End Try
    End Function

    ''' <summary>
    ''' This requires a transaction from BeginTrans, because m_trn is not checked here; once it is
    ''' cleared, later commands run outside any transaction.
    ''' </summary>
    Public Sub Commit()
        m_trn.Commit()
        m_trn.Dispose()
        m_trn = Nothing
    End Sub

    Public Sub RollBack()
        ' With no open transaction it returns quietly, so error paths can call it unconditionally.
        If m_trn Is Nothing Then Exit Sub
        m_trn.Rollback()
        m_trn.Dispose()
        m_trn = Nothing
    End Sub

    Private Function MakeCommand(ByVal PI_Sql As String, ByVal PI_Params() As NpgsqlParameter) As NpgsqlCommand
        ' m_trn is passed even when it is Nothing, so each command is bound to the current
        ' transaction whenever one exists.
        Dim cmd As New NpgsqlCommand(PI_Sql, m_cnn, m_trn)
        ' A ParamArray with no arguments arrives as an empty array; this check covers an explicit
        ' Nothing.
        If PI_Params IsNot Nothing Then
            cmd.Parameters.AddRange(PI_Params)
        End If
        Return cmd
    End Function

    Private Function ToErr(ByVal ex As Exception) As Com01Err
        ErrMsg = ex.Message
        Dim pex As PostgresException = TryCast(ex, PostgresException)
        ' PostgreSQL raises SQLSTATE 55P03 when lock_timeout expires, so only that case becomes
        ' LockErr; every other exception, from the database or not, becomes Err.
        If pex IsNot Nothing AndAlso pex.SqlState = "55P03" Then
            Return Com01Err.LockErr
        End If
        Return Com01Err.Err
    End Function

End Class
