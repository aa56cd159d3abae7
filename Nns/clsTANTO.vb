'===============================================================================
'   担当者マスタ clsTANTO.mclsTANTO
'   テーブル tanto から会社・担当者コードの担当者を調べる
'===============================================================================
Namespace clsTANTO

    ''' <summary>
    ''' Looks up one staff member by mintKAISYA and mlngCD and copies the name, level and password
    ''' code into public fields for the caller to read.
    ''' </summary>
    Public Class mclsTANTO

        Public mintKAISYA As Integer                                    '会社(検索キー)
        Public mlngCD As Long                                           '担当者コード(検索キー)
        Public mstrTANTO_Name As String = ""                            '担当者名
        Public mintLevel As Integer                                     '担当者レベル
        Public mintPassWord As Integer                                  'パスワード(0:なし)
        Public mcnnMate As Npgsql.NpgsqlConnection                      'データベース接続
        Public mobjcommDB As cls共通処理.clsCommDB                       '共通処理

        '-------------------------------------------------------------------------------
        '   機能      : 担当者チェック
        '   返り値    : True=登録あり  False=なし/エラー
        '   機能説明  : mintKAISYA・mlngCD の担当者を読み、mstrTANTO_Name・mintLevel・
        '               mintPassWord に入れる(見つからない時は ""・0・0)
        '-------------------------------------------------------------------------------
        Public Function fncTANTO_Check() As Boolean
            ' Cleared first so a missing row or an error leaves "", 0 and 0 instead of the
            ' previous staff member's values.
            mstrTANTO_Name = ""
            mintLevel = 0
            mintPassWord = 0

            Try
                Using cmd As New Npgsql.NpgsqlCommand("select nm, level, password from tanto where kaisya = @kaisya and cd = @cd", mcnnMate)
                    cmd.Parameters.AddWithValue("kaisya", mintKAISYA)
                    cmd.Parameters.AddWithValue("cd", mlngCD)
                    Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                        ' Only the first matching row is read.
                        If rdr.Read() = False Then
                            Return False
                        End If
                        ' A NULL column keeps its cleared value; the positions 0 to 2 follow the
                        ' order of the select list.
                        If Not rdr.IsDBNull(0) Then mstrTANTO_Name = rdr.GetString(0)
                        If Not rdr.IsDBNull(1) Then mintLevel = rdr.GetInt32(1)
                        If Not rdr.IsDBNull(2) Then mintPassWord = rdr.GetInt32(2)
                    End Using
                End Using
            Catch ex As Exception
                ' Errors are discarded, so the result cannot tell a missing row from a failure.
                Return False
            End Try

            Return True
        End Function

    End Class

End Namespace
