'===============================================================================
'   テスト共通 : 試験用データベース（環境変数 H1201MT_TEST_DB、既定は localhost の
'   h1201mt_test）への接続、スキーマ作成、パラメータ付き SQL の実行
'===============================================================================
Public Module ModTestDB

    ''' <summary>
    ''' If() falls back to the default string only when the variable is not set at all.
    ''' </summary>
    Public ReadOnly gstrTestDB As String = If(Environment.GetEnvironmentVariable("H1201MT_TEST_DB"),
        "Host=localhost;Port=5432;Username=h1201mt;Password=h1201mt;Database=h1201mt_test")

    '-------------------------------------------------------------------------------
    '   機能      : リポジトリ内のファイルパス取得
    '   返り値    : src\SQL\schema.sql のあるフォルダから見たパス
    '-------------------------------------------------------------------------------
    Public Function fncRepoPath(ByVal strRelative As String) As String
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binary folder until a parent holds src/SQL/schema.sql. TrimEnd is
        ' needed because BaseDirectory ends with a separator, and without it GetDirectoryName
        ' would return the same folder.
        Do Until File.Exists(Path.Combine(strDir, "src", "SQL", "schema.sql"))
            strDir = Path.GetDirectoryName(strDir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Path.Combine(strDir, strRelative)
    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 試験用 DB を開く（スキーマを作成し、指定テーブルを空にする）
    '   返り値    : 開いた接続
    '-------------------------------------------------------------------------------
    Public Function fncTestDB_Open(ParamArray strClear() As String) As Npgsql.NpgsqlConnection
        ' The connection is returned open, and the caller owns it and must dispose it.
        Dim cnn As New Npgsql.NpgsqlConnection(gstrTestDB)
        cnn.Open()
        ' The whole schema script runs on every open, before the deletes, so it must succeed
        ' against tables that already exist.
        subExec(cnn, File.ReadAllText(fncRepoPath(Path.Combine("src", "SQL", "schema.sql"))))
        For Each strTable As String In strClear
            ' Table names go into the SQL text as given, not as parameters, so only table names
            ' belong in strClear.
            subExec(cnn, "delete from " & strTable)
        Next
        Return cnn
    End Function

    '-------------------------------------------------------------------------------
    '   機能      : SQL のコマンド作成（値は @p0, @p1 … のパラメータ、Nothing は NULL）
    '-------------------------------------------------------------------------------
    Private Function fncCommand(ByVal cnn As Npgsql.NpgsqlConnection, ByVal strSQL As String, ByVal objValue() As Object) As Npgsql.NpgsqlCommand
        Dim cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
        For intI As Integer = 0 To objValue.Length - 1
            ' Values are numbered by position. For example, subExec(cnn, "insert into t
            ' values(@p0,@p1)", "A", Nothing) binds p0 = "A" and p1 = DBNull, which is SQL NULL.
            cmd.Parameters.AddWithValue("p" & intI, If(objValue(intI), DBNull.Value))
        Next
        Return cmd
    End Function

    '-------------------------------------------------------------------------------
    '   機能      : SQL 実行
    '-------------------------------------------------------------------------------
    Public Sub subExec(ByVal cnn As Npgsql.NpgsqlConnection, ByVal strSQL As String, ParamArray objValue() As Object)
        Using cmd = fncCommand(cnn, strSQL, objValue)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 1 値の取得
    '-------------------------------------------------------------------------------
    Public Function fncScalar(ByVal cnn As Npgsql.NpgsqlConnection, ByVal strSQL As String, ParamArray objValue() As Object) As Object
        Using cmd = fncCommand(cnn, strSQL, objValue)
            ' Returns the first column of the first row. The result is Nothing when there are no
            ' rows and DBNull when that column is NULL.
            Return cmd.ExecuteScalar()
        End Using
    End Function

    '-------------------------------------------------------------------------------
    '   機能      : 1 行の取得
    '   返り値    : 列の値の配列（行が無ければ Nothing）
    '-------------------------------------------------------------------------------
    Public Function fnc行(ByVal cnn As Npgsql.NpgsqlConnection, ByVal strSQL As String, ParamArray objValue() As Object) As Object()
        Using cmd = fncCommand(cnn, strSQL, objValue), rdr = cmd.ExecuteReader()
            ' Only the first row is read, and any further rows are ignored.
            If Not rdr.Read() Then Return Nothing
            Dim objRow(rdr.FieldCount - 1) As Object
            ' NULL columns arrive as DBNull.Value, not Nothing, and the array length equals the
            ' number of selected columns.
            rdr.GetValues(objRow)
            Return objRow
        End Using
    End Function

End Module
