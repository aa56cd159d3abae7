'===============================================================================
'   システムマスタ clsSYSTM.mclsSYSTM
'   テーブル systm(会社ごとに1行)の読込・新規・変更・削除
'===============================================================================
Namespace clsSYSTM

    ''' <summary>
    ''' Holds one systm row in mudtSYSTM(0) and moves it between that element and the database over
    ''' mcnnMate. The caller sets mintKAISYA, then either calls fncシステム_get, or fills the fields and
    ''' calls 新規 or 変更. Database errors are caught inside and reported only as a False result.
    ''' </summary>
    Public Class mclsSYSTM

        '---------------------------------------------------------------------------
        '   systm の1行
        '---------------------------------------------------------------------------
        Public Structure Data
            ''' <summary>
            ''' The row key; it is the only column used in where clauses, and 変更 never changes it.
            ''' </summary>
            Public mintKAISYA As Integer        '会社
            Public mstrNM As String             '会社名
            Public mstrZIPCD As String          '郵便番号(999-9999)
            Public mstrADDR1 As String          '住所1
            Public mstrADDR2 As String          '住所2
            Public mstrTEL As String            '電話番号
            Public mstrFAX As String            'ＦＡＸ
            Public mstrGENGONM As String        '元号名
            Public mintHOSEI As Integer         '暦差
            Public mintSIME As Integer          '締日(99:月末)
            Public mintHAJIME As Integer        '期首月
            Public mintHABAN As Integer         '発注連番
            Public mintSNBAN As Integer         '仕入連番
            Public mintTGBAN As Integer         'タグ連番
            Public mintIDBAN As Integer         '移動連番
            Public mintUKBAN As Integer         '売上連番
            Public mintSEIKY As Integer         '請求連番
            Public mintTNBAN As Integer         '棚卸連番
            Public mintMCBAN As Integer         'ロス破棄連番
            ''' <summary>
            ''' The price settings are Decimal and read through fnc数値 without narrowing, so
            ''' fractions survive a read and save.
            ''' </summary>
            Public mdecPRICE1 As Decimal        '価格設定1
            Public mdecPRICE2 As Decimal        '価格設定2
            Public mdecPRICE3 As Decimal        '価格設定3
            Public mdecPRICE4 As Decimal        '価格設定4
            Public mdecPRICE5 As Decimal        '価格設定5
            Public mdecPRICE6 As Decimal        '価格設定6
            Public mdecPRICE7 As Decimal        '価格設定7
            Public mdecPRICE8 As Decimal        '価格設定8
            ''' <summary>
            ''' hhmm as an integer, so 9:30 is stored as 930, the same form the NnsTextBox time
            ''' check produces.
            ''' </summary>
            Public mintS_TIME As Integer        '自動更新開始時間(hhmm)
            Public mstrJANALDIR As String       'ジャーナル場所
            ''' <summary>
            ''' yyyymmdd as an integer, the same form the NnsTextBox date check accepts.
            ''' </summary>
            Public mintSIRLOCK As Integer       '入力禁止日 仕入(yyyymmdd)
            Public mintURILOCK As Integer       '入力禁止日 売上(yyyymmdd)
            Public mintHASU As Integer          '総額表示端数処理
            Public mintHADENGYO As Integer      '発注伝票行数
            Public mintTOKGENDO As Integer      '特売売価限度
            Public mintSIDENGYO As Integer      '仕入伝票行数
            Public mintIDDENGYO As Integer      '移動伝票行数
            Public mintURDENGYO As Integer      '売上伝票行数
            Public mintTADENGYO As Integer      '棚卸伝票行数
            Public mintMULTI_TAX As Integer     '複数税率対応
            ''' <summary>
            ''' The only Long field; like the others it is read through fnc数値, so a value beyond
            ''' Long range throws and fncシステム_get returns False.
            ''' </summary>
            Public mlngHOUJINNO As Long         '法人番号
            Public mintTNMTNO As Integer        '更新端末
            ''' <summary>
            ''' tnmtno and pgmid are written from the structure as they stand on every insert and
            ''' update, as 0 and "" when not filled.
            ''' </summary>
            Public mstrPGMID As String          '更新プログラムID
        End Structure

        ''' <summary>
        ''' The constructor and subシステム_Clear_All set this to one element, and every method reads
        ''' and writes index 0 only.
        ''' </summary>
        Public mudtSYSTM() As Data                                      '対象レコード(0 番を使う)
        Public mbln有効(50) As Boolean                                  '項目ごとの有効(画面が設定)
        ''' <summary>
        ''' Written as the tanto column by 新規 and 変更; 削除 does not use it.
        ''' </summary>
        Public mlngTANTO As Long                                        '更新担当者
        ''' <summary>
        ''' Must be open before any method is called; no method here opens or closes it.
        ''' </summary>
        Public mcnnMate As Npgsql.NpgsqlConnection                      'データベース接続
        Public mobjcommDB As cls共通処理.clsCommDB                       '共通処理

        '更新する列(kaisya を除く)。並びは subパラメータ設定 と合わせる
        Private Const mstr列 As String =
            "nm, zipcd, addr1, addr2, tel, fax, gengonm, hosei, sime, hajime, " &
            "haban, snban, tgban, idban, ukban, seiky, tnban, mcban, " &
            "price1, price2, price3, price4, price5, price6, price7, price8, " &
            "s_time, janaldir, sirlock, urilock, hasu, hadengyo, tokgendo, " &
            "sidengyo, iddengyo, urdengyo, tadengyo, multi_tax, houjinno, tnmtno, pgmid"

        ''' <summary>
        ''' Clearing in the constructor makes sure mudtSYSTM(0) exists before the first read or
        ''' write.
        ''' </summary>
        Public Sub New()
            Call subシステム_Clear_All()
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : システム読込
        '   返り値    : True=あり  False=なし/エラー
        '   機能説明  : mudtSYSTM(0).mintKAISYA の行を mudtSYSTM(0) に読む。NULL の文字は ""
        '-------------------------------------------------------------------------------
        Public Function fncシステム_get() As Boolean
            ' Read into a local copy so mudtSYSTM(0) is replaced only after every column has been
            ' read; on any failure it keeps its old values.
            Dim udt As Data

            Try
                ' The select shares mstr列 with the insert, so a column added there must also be
                ' read below and bound in subパラメータ設定.
                Using cmd As New Npgsql.NpgsqlCommand("select kaisya, " & mstr列 & " from systm where kaisya = @kaisya", mcnnMate)
                    cmd.Parameters.AddWithValue("kaisya", mudtSYSTM(0).mintKAISYA)
                    Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                        ' No row returns False with mudtSYSTM(0) unchanged; if several rows match,
                        ' only the first is read.
                        If rdr.Read() = False Then
                            Return False
                        End If
                        ' fnc数値 returns Decimal and this assignment narrows it to Integer,
                        ' rounding half to even; a value outside Integer range throws and is
                        ' caught below.
                        udt.mintKAISYA = fnc数値(rdr("kaisya"))
                        udt.mstrNM = fnc文字(rdr("nm"))
                        udt.mstrZIPCD = fnc文字(rdr("zipcd"))
                        udt.mstrADDR1 = fnc文字(rdr("addr1"))
                        udt.mstrADDR2 = fnc文字(rdr("addr2"))
                        udt.mstrTEL = fnc文字(rdr("tel"))
                        udt.mstrFAX = fnc文字(rdr("fax"))
                        udt.mstrGENGONM = fnc文字(rdr("gengonm"))
                        udt.mintHOSEI = fnc数値(rdr("hosei"))
                        udt.mintSIME = fnc数値(rdr("sime"))
                        udt.mintHAJIME = fnc数値(rdr("hajime"))
                        udt.mintHABAN = fnc数値(rdr("haban"))
                        udt.mintSNBAN = fnc数値(rdr("snban"))
                        udt.mintTGBAN = fnc数値(rdr("tgban"))
                        udt.mintIDBAN = fnc数値(rdr("idban"))
                        udt.mintUKBAN = fnc数値(rdr("ukban"))
                        udt.mintSEIKY = fnc数値(rdr("seiky"))
                        udt.mintTNBAN = fnc数値(rdr("tnban"))
                        udt.mintMCBAN = fnc数値(rdr("mcban"))
                        udt.mdecPRICE1 = fnc数値(rdr("price1"))
                        udt.mdecPRICE2 = fnc数値(rdr("price2"))
                        udt.mdecPRICE3 = fnc数値(rdr("price3"))
                        udt.mdecPRICE4 = fnc数値(rdr("price4"))
                        udt.mdecPRICE5 = fnc数値(rdr("price5"))
                        udt.mdecPRICE6 = fnc数値(rdr("price6"))
                        udt.mdecPRICE7 = fnc数値(rdr("price7"))
                        udt.mdecPRICE8 = fnc数値(rdr("price8"))
                        udt.mintS_TIME = fnc数値(rdr("s_time"))
                        udt.mstrJANALDIR = fnc文字(rdr("janaldir"))
                        udt.mintSIRLOCK = fnc数値(rdr("sirlock"))
                        udt.mintURILOCK = fnc数値(rdr("urilock"))
                        udt.mintHASU = fnc数値(rdr("hasu"))
                        udt.mintHADENGYO = fnc数値(rdr("hadengyo"))
                        udt.mintTOKGENDO = fnc数値(rdr("tokgendo"))
                        udt.mintSIDENGYO = fnc数値(rdr("sidengyo"))
                        udt.mintIDDENGYO = fnc数値(rdr("iddengyo"))
                        udt.mintURDENGYO = fnc数値(rdr("urdengyo"))
                        udt.mintTADENGYO = fnc数値(rdr("tadengyo"))
                        udt.mintMULTI_TAX = fnc数値(rdr("multi_tax"))
                        udt.mlngHOUJINNO = fnc数値(rdr("houjinno"))
                        udt.mintTNMTNO = fnc数値(rdr("tnmtno"))
                        udt.mstrPGMID = fnc文字(rdr("pgmid"))
                    End Using
                End Using
            Catch ex As Exception
                ' Any error, such as a missing column or a failed connection, becomes False, and
                ' the exception itself is discarded.
                Return False
            End Try

            mudtSYSTM(0) = udt
            Return True
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : システム新規
        '   返り値    : True=登録した  False=エラー(登録済みなど)
        '   機能説明  : mudtSYSTM(0) を1行追加する。担当者は mlngTANTO、更新日時は now()
        '-------------------------------------------------------------------------------
        Public Function fncシステム_新規() As Boolean
            Dim strSQL As String

            ' The values list pairs with the columns by position: kaisya, then the mstr列 columns
            ' in their order, then tanto. upddate comes from the database clock through now().
            strSQL = "insert into systm (kaisya, " & mstr列 & ", tanto, upddate) values (@kaisya, " &
                     "@nm, @zipcd, @addr1, @addr2, @tel, @fax, @gengonm, @hosei, @sime, @hajime, " &
                     "@haban, @snban, @tgban, @idban, @ukban, @seiky, @tnban, @mcban, " &
                     "@price1, @price2, @price3, @price4, @price5, @price6, @price7, @price8, " &
                     "@s_time, @janaldir, @sirlock, @urilock, @hasu, @hadengyo, @tokgendo, " &
                     "@sidengyo, @iddengyo, @urdengyo, @tadengyo, @multi_tax, @houjinno, @tnmtno, @pgmid, " &
                     "@tanto, now())"
            ' True only when exactly one row is inserted; the -1 from a failed statement gives
            ' False.
            Return fnc更新実行(strSQL, True) = 1
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : システム変更
        '   返り値    : True=1行変更した  False=対象なし/エラー
        '   機能説明  : mudtSYSTM(0).mintKAISYA の行を mudtSYSTM(0) の全項目で書き換える
        '-------------------------------------------------------------------------------
        Public Function fncシステム_変更() As Boolean
            Dim strSQL As String

            ' Every column is overwritten, so fields the caller did not fill are saved as 0 or ""
            ' instead of keeping their values in the table.
            strSQL = "update systm set " &
                     "nm = @nm, zipcd = @zipcd, addr1 = @addr1, addr2 = @addr2, tel = @tel, fax = @fax, " &
                     "gengonm = @gengonm, hosei = @hosei, sime = @sime, hajime = @hajime, " &
                     "haban = @haban, snban = @snban, tgban = @tgban, idban = @idban, ukban = @ukban, " &
                     "seiky = @seiky, tnban = @tnban, mcban = @mcban, " &
                     "price1 = @price1, price2 = @price2, price3 = @price3, price4 = @price4, " &
                     "price5 = @price5, price6 = @price6, price7 = @price7, price8 = @price8, " &
                     "s_time = @s_time, janaldir = @janaldir, sirlock = @sirlock, urilock = @urilock, " &
                     "hasu = @hasu, hadengyo = @hadengyo, tokgendo = @tokgendo, sidengyo = @sidengyo, " &
                     "iddengyo = @iddengyo, urdengyo = @urdengyo, tadengyo = @tadengyo, " &
                     "multi_tax = @multi_tax, houjinno = @houjinno, tnmtno = @tnmtno, pgmid = @pgmid, " &
                     "tanto = @tanto, upddate = now() " &
                     "where kaisya = @kaisya"
            ' Both 0 rows (no such kaisya) and -1 (error) give False.
            Return fnc更新実行(strSQL, True) > 0
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : システム削除
        '   返り値    : True=1行削除した  False=対象なし/エラー
        '   機能説明  : mudtSYSTM(0).mintKAISYA の行を削除する
        '-------------------------------------------------------------------------------
        Public Function fncシステム_削除() As Boolean
            ' With blnAll False only @kaisya is bound, the one parameter the delete names.
            Return fnc更新実行("delete from systm where kaisya = @kaisya", False) > 0
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : レコードクリア
        '   返り値    : なし
        '   機能説明  : mudtSYSTM を1件にし、文字は ""、数値は 0 にする
        '-------------------------------------------------------------------------------
        Public Sub subシステム_Clear_All()
            ' New Data starts with every number at 0 and every string as Nothing. The strings are
            ' set to "" so no field is Nothing after clearing, and mintKAISYA is reset to 0, so
            ' the key must be set again after a clear.
            Dim udt As New Data

            udt.mstrNM = ""
            udt.mstrZIPCD = ""
            udt.mstrADDR1 = ""
            udt.mstrADDR2 = ""
            udt.mstrTEL = ""
            udt.mstrFAX = ""
            udt.mstrGENGONM = ""
            udt.mstrJANALDIR = ""
            udt.mstrPGMID = ""
            ' A new array replaces the old one, so any extra elements are dropped.
            mudtSYSTM = New Data(0) {udt}
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : 更新系 SQL の実行
        '   返り値    : 処理した行数(エラーの時 -1)
        '   機能説明  : kaisya と、blnAll の時は全項目と tanto をパラメータにして実行する
        '-------------------------------------------------------------------------------
        Private Function fnc更新実行(ByVal strSQL As String, ByVal blnAll As Boolean) As Integer
            Try
                Using cmd As New Npgsql.NpgsqlCommand(strSQL, mcnnMate)
                    ' kaisya is bound for every statement because each one is keyed by it.
                    cmd.Parameters.AddWithValue("kaisya", mudtSYSTM(0).mintKAISYA)
                    If blnAll Then
                        Call subパラメータ設定(cmd, mudtSYSTM(0))
                        cmd.Parameters.AddWithValue("tanto", mlngTANTO)
                    End If
                    ' Returns the number of rows affected, which callers compare with 0 or 1.
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                ' -1 can never be a row count, so callers that test > 0 or = 1 treat it as
                ' failure.
                Return -1
            End Try
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : 項目のパラメータ設定
        '   返り値    : なし
        '   機能説明  : kaisya 以外の全項目を @列名 で cmd に加える。Nothing の文字は ""
        '-------------------------------------------------------------------------------
        Private Sub subパラメータ設定(ByVal cmd As Npgsql.NpgsqlCommand, ByVal udt As Data)
            ' Parameters are matched by name, so the order of these calls need not follow the SQL,
            ' but every name must match an @ name in 新規 and 変更.
            With cmd.Parameters
                ' If(x, "") turns a Nothing string into "", so these columns are never written as
                ' NULL from here.
                .AddWithValue("nm", If(udt.mstrNM, ""))
                .AddWithValue("zipcd", If(udt.mstrZIPCD, ""))
                .AddWithValue("addr1", If(udt.mstrADDR1, ""))
                .AddWithValue("addr2", If(udt.mstrADDR2, ""))
                .AddWithValue("tel", If(udt.mstrTEL, ""))
                .AddWithValue("fax", If(udt.mstrFAX, ""))
                .AddWithValue("gengonm", If(udt.mstrGENGONM, ""))
                ' AddWithValue takes the database type from the .NET type, so Integer, Decimal and
                ' Long fields are sent as integer, numeric and bigint.
                .AddWithValue("hosei", udt.mintHOSEI)
                .AddWithValue("sime", udt.mintSIME)
                .AddWithValue("hajime", udt.mintHAJIME)
                .AddWithValue("haban", udt.mintHABAN)
                .AddWithValue("snban", udt.mintSNBAN)
                .AddWithValue("tgban", udt.mintTGBAN)
                .AddWithValue("idban", udt.mintIDBAN)
                .AddWithValue("ukban", udt.mintUKBAN)
                .AddWithValue("seiky", udt.mintSEIKY)
                .AddWithValue("tnban", udt.mintTNBAN)
                .AddWithValue("mcban", udt.mintMCBAN)
                .AddWithValue("price1", udt.mdecPRICE1)
                .AddWithValue("price2", udt.mdecPRICE2)
                .AddWithValue("price3", udt.mdecPRICE3)
                .AddWithValue("price4", udt.mdecPRICE4)
                .AddWithValue("price5", udt.mdecPRICE5)
                .AddWithValue("price6", udt.mdecPRICE6)
                .AddWithValue("price7", udt.mdecPRICE7)
                .AddWithValue("price8", udt.mdecPRICE8)
                .AddWithValue("s_time", udt.mintS_TIME)
                .AddWithValue("janaldir", If(udt.mstrJANALDIR, ""))
                .AddWithValue("sirlock", udt.mintSIRLOCK)
                .AddWithValue("urilock", udt.mintURILOCK)
                .AddWithValue("hasu", udt.mintHASU)
                .AddWithValue("hadengyo", udt.mintHADENGYO)
                .AddWithValue("tokgendo", udt.mintTOKGENDO)
                .AddWithValue("sidengyo", udt.mintSIDENGYO)
                .AddWithValue("iddengyo", udt.mintIDDENGYO)
                .AddWithValue("urdengyo", udt.mintURDENGYO)
                .AddWithValue("tadengyo", udt.mintTADENGYO)
                .AddWithValue("multi_tax", udt.mintMULTI_TAX)
                .AddWithValue("houjinno", udt.mlngHOUJINNO)
                .AddWithValue("tnmtno", udt.mintTNMTNO)
                .AddWithValue("pgmid", If(udt.mstrPGMID, ""))
            End With
        End Sub

        '-------------------------------------------------------------------------------
        '   機能      : 列の値を文字で返す
        '   返り値    : 文字(NULL の時 "")
        '-------------------------------------------------------------------------------
        Private Function fnc文字(ByVal objValue As Object) As String
            ' NULL becomes "", which matches subパラメータ設定 writing "" for Nothing, so reading a row
            ' and saving it back creates no NULLs.
            If objValue Is DBNull.Value Then
                Return ""
            End If
            ' CStr gives the text form of a non-text column instead of failing.
            Return CStr(objValue)
        End Function

        '-------------------------------------------------------------------------------
        '   機能      : 列の値を数値で返す
        '   返り値    : 数値(NULL の時 0)
        '-------------------------------------------------------------------------------
        Private Function fnc数値(ByVal objValue As Object) As Decimal
            ' NULL becomes 0, and the caller narrows the Decimal to the field's own type.
            If objValue Is DBNull.Value Then
                Return 0
            End If
            ' CDec accepts any numeric column type; a non-numeric value throws, and fncシステム_get
            ' turns that into False.
            Return CDec(objValue)
        End Function

    End Class

End Namespace
