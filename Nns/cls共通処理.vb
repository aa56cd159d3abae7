'===============================================================================
'   共通処理 cls共通処理
'   clsXml初期設定 : 起動設定ファイル INI\初期設定.xml の XmlSerializer クラス
'   clsCommDB      : 起動設定の読み書き、データベース接続、データベース時刻の取得
'===============================================================================
Namespace cls共通処理

    '---------------------------------------------------------------------------
    '   起動設定(初期設定.xml)の中身。値はファイルに書かれた文字列のまま持つ。
    '   要素の並びはこの宣言の順になる。
    '---------------------------------------------------------------------------
    Public Class clsXml初期設定
        ''' <summary>
        ''' Every value is kept as a string and callers convert it. An element missing from the file
        ''' leaves its field Nothing, which pfc共通開始 allows for in XmlSYS_TYPE and XmlSYSTEM_DIR.
        ''' </summary>
        Public Xml会社 As String                    '会社番号
        Public Xml店舗 As String                    '店舗番号
        Public Xml名称 As String                    '店舗名称
        Public Xml端末 As String                    '端末番号
        Public Xml端末名称 As String                '端末名称
        Public Xml端末Level As String               '端末レベル
        Public Xml担当者 As String                  '担当者(6桁)
        Public Xml担当Level As String               '担当者レベル
        Public Xml複数起動 As String                '複数起動(0:不可)
        Public XmlメンテMode As String              'メンテ起動時の処理区分
        Public Xml実行チェック As String            '実行前確認(True/False)
        Public XmlSuperPassWord As String           'スーパーパスワード
        Public XmlPrintNo As String                 'プリンタ番号
        Public Xml検索 As String                    '検索(1:担当者を検索せず入力)
        Public XmlSYS_TYPE As String                'システム区分(1:画面定義をSYSTEM_DIR優先)
        Public XmlSYSTEM_DIR As String              'システムフォルダ
        ''' <summary>
        ''' Passed unchanged to mcnnMate.ConnectionString by pfcDBOpen.
        ''' </summary>
        Public Xmlオラクル As String                'データベース接続文字列(Npgsql)
        Public XmlCSV_READ_PATH As String           'CSV入力パス
        Public XmlCSV_READ_PATHLast As String       'CSV最終入力パス
        Public XmlCSV_READ_Last As String           'CSV最終入力区分
        Public XmlCSV_WRITE_PATH As String          'CSV出力パス
        Public XmlCSV_WRITE_PATHLast As String      'CSV最終出力パス
        Public XmlCSV_WRITE_Last As String          'CSV最終出力区分
        Public XmlEXCEL_PATH As String              'EXCEL出力パス
        Public XmlPDF_PATH As String                'PDF出力パス
        Public XmlLOG_PATH As String                'ログ出力パス
        Public XmlLOG As String                     'ログ出力区分
    End Class

    '---------------------------------------------------------------------------
    '   共通処理クラス
    '---------------------------------------------------------------------------
    Public Class clsCommDB

        ''' <summary>
        ''' Must be set before pfc共通開始 or psb共通終了, because both build the file name from it.
        ''' </summary>
        Public mstrPATH As String                                       '実行パス(INI の親)
        ''' <summary>
        ''' Replaced by the deserialized object on a successful start; until then every field is
        ''' Nothing.
        ''' </summary>
        Public Xml初期設定 As New clsXml初期設定                         '起動設定
        ''' <summary>
        ''' A single connection, created with this object and reopened by pfcDBOpen.
        ''' </summary>
        Public mcnnMate As New Npgsql.NpgsqlConnection                  'データベース接続
        ''' <summary>
        ''' Set only by pfcGetSysdate, and it keeps its last value when that call fails.
        ''' </summary>
        Public mintSYSDATE As Integer                                   'データベース日付(yyyymmdd)
        Public mintSYSDATE_Time As Integer                              'データベース時刻(hhmmss)
        Public gintSYS_TYPE As Integer                                  'システム区分
        Public mstrSYSTEM_DIR As String = ""                            'システムフォルダ

        ''' <summary>
        ''' Guards psb共通終了: only a successful pfc共通開始 sets it, and every new start clears it first.
        ''' </summary>
        Private mbln開始済 As Boolean = False                            '設定ファイルを読めた時 True
        ''' <summary>
        ''' Created once and used for both reading and writing, so the file keeps the same element
        ''' layout.
        ''' </summary>
        Private ReadOnly mserializer As New System.Xml.Serialization.XmlSerializer(GetType(clsXml初期設定))

        '-------------------------------------------------------------------------------
        '   機能      : 設定ファイル名
        '   返り値    : mstrPATH & "\INI\初期設定.xml"
        '   機能説明  : MONO_IOMAP=all の下で円記号の区切りがそのまま使える
        '-------------------------------------------------------------------------------
        Private Function fnc設定ファイル() As String
            Return mstrPATH & "\INI\初期設定.xml"
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : 共通開始
        '   返り値    : True=設定を読めた  False=ファイルが無い/読めない
        '   機能説明  : 初期設定.xml(Shift_JIS)を Xml初期設定 に読み込み、
        '               gintSYS_TYPE と mstrSYSTEM_DIR をそこから設定する
        '-------------------------------------------------------------------------------
        Public Function pfc共通開始() As Boolean
            Dim strFile As String = fnc設定ファイル()
            Dim objXml As clsXml初期設定

            ' Cleared before anything else so a failed re-read also blocks the write-back in
            ' psb共通終了.
            mbln開始済 = False
            If System.IO.File.Exists(strFile) = False Then
                Return False
            End If

            Try
                Using myStreamReader As New System.IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    ' A parse error is caught and returns False, and Xml初期設定 then keeps its
                    ' previous object.
                    objXml = CType(mserializer.Deserialize(myStreamReader), clsXml初期設定)
                End Using
            Catch ex As Exception
                Return False
            End Try
            If objXml Is Nothing Then
                Return False
            End If

            Xml初期設定 = objXml
            ' IsNumeric guards CInt, so a missing or non-numeric value gives 0 instead of an
            ' exception.
            If IsNumeric(Xml初期設定.XmlSYS_TYPE) Then
                gintSYS_TYPE = CInt(Xml初期設定.XmlSYS_TYPE)
            Else
                gintSYS_TYPE = 0
            End If
            mstrSYSTEM_DIR = If(Xml初期設定.XmlSYSTEM_DIR, "")

            mbln開始済 = True
            Return True
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : データベース接続
        '   返り値    : True=接続できた  False=接続できない
        '   機能説明  : Xml初期設定.Xmlオラクル(Npgsql の接続文字列)で mcnnMate を開く
        '-------------------------------------------------------------------------------
        Public Function pfcDBOpen() As Boolean
            Try
                ' The connection string can only be changed while the connection is closed, so an
                ' open connection is closed first.
                If mcnnMate.State <> ConnectionState.Closed Then
                    mcnnMate.Close()
                End If
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                ' A missing or bad connection string also ends here and returns False.
                Return False
            End Try
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : データベース時刻の取得
        '   返り値    : True=取得できた  False=取得できない
        '   機能説明  : データベースの now() をこの端末の時間帯で mintSYSDATE(yyyymmdd)、
        '               mintSYSDATE_Time(hhmmss) に入れる
        '-------------------------------------------------------------------------------
        Public Function pfcGetSysdate() As Boolean
            Dim dtmNow As Date

            Try
                Using cmd As New Npgsql.NpgsqlCommand("select now()", mcnnMate)
                    'timestamptz は Npgsql 4 で端末の時間帯の Date になる
                    dtmNow = CDate(cmd.ExecuteScalar())
                End Using
            Catch ex As Exception
                ' On failure mintSYSDATE and mintSYSDATE_Time keep their previous values.
                Return False
            End Try

            ' Packed as decimal digits: month 3, day 7 ends in 0307, and 9:05:03 becomes 90503,
            ' with no leading zero because it is an integer.
            mintSYSDATE = dtmNow.Year * 10000 + dtmNow.Month * 100 + dtmNow.Day
            mintSYSDATE_Time = dtmNow.Hour * 10000 + dtmNow.Minute * 100 + dtmNow.Second
            Return True
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : 共通終了
        '   返り値    : なし
        '   機能説明  : Xml初期設定 を読んだファイルへ同じ形式(Shift_JIS)で書き戻す。
        '               pfc共通開始 が成功していない時は書かない(壊れた設定を上書きしない)。
        '               書けない時(読取専用など)は何もせずに戻る
        '-------------------------------------------------------------------------------
        Public Sub psb共通終了()
            If mbln開始済 = False Then
                Exit Sub
            End If

            ' Only IO and access errors are swallowed; others, such as a serialization error,
            ' still reach the caller.
            Try
                ' Passing False overwrites the whole file instead of appending to it.
                Using mysw As New System.IO.StreamWriter(fnc設定ファイル(), False, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    mserializer.Serialize(mysw, Xml初期設定)
                End Using
            Catch ex As System.IO.IOException
                '書けない時は設定を残さずに終わる(終了処理を止めない)
            Catch ex As UnauthorizedAccessException
            End Try
        End Sub

    End Class

End Namespace
