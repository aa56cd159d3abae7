'===============================================================================
'   共通処理・マスタクラスのテスト
'   cls共通処理.clsCommDB、clsSYSTM.mclsSYSTM、clsTANTO.mclsTANTO、clsZIPMF.mclsZIPMF を
'   テスト用データベース(環境変数 H1201MT_TEST_DB)に対して動かす。
'   使うキー: systm 会社 9001〜9009 / tanto 会社 9001 / zipmf 9990001〜9990009
'===============================================================================

'データベースを使うテストは並行させない(同じ行を触るため)
<CollectionDefinition("DbClasses", DisableParallelization:=True)>
Public Class DbClassesCollection
End Class

''' <summary>
''' Each test class calls subテスト行削除 both in its constructor and in Dispose, so every key range used
''' here starts empty and is emptied again, even after a run that stopped midway.
''' </summary>
Friend Module ModDbClassesTest

    'テスト用の行を全部消す
    Public Sub subテスト行削除(cnn As Npgsql.NpgsqlConnection)
        ' The deletes are bounded by the key ranges listed in the header, so rows of other
        ' companies or postal codes in the same tables are not touched.
        subExec(cnn, "delete from systm where kaisya between @p0 and @p1", 9001, 9009)
        subExec(cnn, "delete from tanto where kaisya = @p0", 9001)
        subExec(cnn, "delete from zipmf where cd between @p0 and @p1", 9990001, 9990009)
    End Sub

End Module

'-------------------------------------------------------------------------------
'   システムマスタ(systm)
'-------------------------------------------------------------------------------
<Collection("DbClasses")>
Public Class SYSTMTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test opens its own connection, hands it
    ''' to mobj through mcnnMate, and closes it in Dispose.
    ''' </summary>
    Private ReadOnly mcnn As Npgsql.NpgsqlConnection
    Private ReadOnly mobj As New clsSYSTM.mclsSYSTM

    Public Sub New()
        mcnn = fncTestDB_Open()
        subテスト行削除(mcnn)
        ' Every query of mobj goes through this connection; the closed-connection test replaces it
        ' with an unopened one on purpose.
        mobj.mcnnMate = mcnn
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The rows are deleted before Close because the deletes still need the open connection.
        subテスト行削除(mcnn)
        mcnn.Close()
    End Sub

    '一部の列だけの行(addr2・fax・janaldir は NULL)
    Private Sub sub行追加(intKaisya As Integer)
        ' Parameters are positional, with @p0 as the company and the rest in column order; addr2,
        ' fax and janaldir are not listed and stay NULL, which the first get test expects back as
        ' empty strings.
        subExec(mcnn, "insert into systm (kaisya, nm, zipcd, addr1, sime, hajime, tgban, price1, price8, s_time, multi_tax, houjinno, tnmtno, pgmid, tanto, upddate) " &
                          "values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, now())",
                    intKaisya, "テスト商事", "123-4567", "東京都千代田区", 20, 4, 55, 100D, 70D, 2300, 1, 1234567890123L, 3, "H1201MT", 1L)
    End Sub

    '全項目に別々の値を入れた行
    Private Function fnc見本(intKaisya As Integer) As clsSYSTM.mclsSYSTM.Data
        ' Every field gets its own distinct value, so comparing the whole structure after a write
        ' and a read shows up any column that was written to or read from the wrong field.
        Dim udt As New clsSYSTM.mclsSYSTM.Data
        With udt
            .mintKAISYA = intKaisya : .mstrNM = "見本株式会社" : .mstrZIPCD = "530-0001"
            .mstrADDR1 = "大阪府大阪市北区" : .mstrADDR2 = "梅田1-1" : .mstrTEL = "06-1111-2222"
            .mstrFAX = "06-1111-3333" : .mstrGENGONM = "令和" : .mintHOSEI = 2018
            .mintSIME = 99 : .mintHAJIME = 4 : .mintHABAN = 11 : .mintSNBAN = 12 : .mintTGBAN = 13
            .mintIDBAN = 14 : .mintUKBAN = 15 : .mintSEIKY = 16 : .mintTNBAN = 17 : .mintMCBAN = 18
            .mdecPRICE1 = 101 : .mdecPRICE2 = 102 : .mdecPRICE3 = 103 : .mdecPRICE4 = 104
            .mdecPRICE5 = 105 : .mdecPRICE6 = 106 : .mdecPRICE7 = 107 : .mdecPRICE8 = 9999999
            .mintS_TIME = 2330 : .mstrJANALDIR = "C:\JANAL" : .mintSIRLOCK = 20240331
            .mintURILOCK = 20240430 : .mintHASU = 2 : .mintHADENGYO = 21 : .mintTOKGENDO = 50
            .mintSIDENGYO = 22 : .mintIDDENGYO = 23 : .mintURDENGYO = 24 : .mintTADENGYO = 25
            .mintMULTI_TAX = 1 : .mlngHOUJINNO = 9876543210987L : .mintTNMTNO = 5 : .mstrPGMID = "H1201MT"
        End With
        Return udt
    End Function

    ''' <summary>
    ''' The array is replaced with one fresh element that holds only the company key before
    ''' fncシステム_get runs, so no value set earlier in the test is left in the structure before the
    ''' read.
    ''' </summary>
    Private Function fnc読込(intKaisya As Integer) As Boolean
        mobj.mudtSYSTM = New clsSYSTM.mclsSYSTM.Data(0) {}
        mobj.mudtSYSTM(0).mintKAISYA = intKaisya
        Return mobj.fncシステム_get()
    End Function

    <Fact>
    Public Sub get_ある会社の行を読みNULLの文字は空()
        sub行追加(9001)

        Assert.True(fnc読込(9001))
        With mobj.mudtSYSTM(0)
            Assert.Equal(9001, .mintKAISYA)
            Assert.Equal("テスト商事", .mstrNM)
            Assert.Equal("123-4567", .mstrZIPCD)
            Assert.Equal(20, .mintSIME)
            Assert.Equal(55, .mintTGBAN)
            Assert.Equal(100D, .mdecPRICE1)
            Assert.Equal(2300, .mintS_TIME)
            Assert.Equal(1234567890123L, .mlngHOUJINNO)
            Assert.Equal(3, .mintTNMTNO)
            ' NULL string columns come back as "", and snban, which the insert does not set, comes
            ' back as 0.
            Assert.Equal("", .mstrADDR2)
            Assert.Equal("", .mstrJANALDIR)
            Assert.Equal(0, .mintSNBAN)
        End With
    End Sub

    <Fact>
    Public Sub get_無い会社はFalse()
        ' No test in this class inserts company 9009, so this read must return False.
        Assert.False(fnc読込(9009))
    End Sub

    <Fact>
    Public Sub 新規_全項目と担当者と更新日時を書く()
        ' Clear_All leaves exactly one element, as its own test asserts, so index 0 is valid for
        ' the assignment below.
        mobj.subシステム_Clear_All()
        mobj.mudtSYSTM(0) = fnc見本(9002)
        ' mlngTANTO is not a field of the structure, so the tanto column is checked with a direct
        ' query instead of the read-back.
        mobj.mlngTANTO = 42

        Assert.True(mobj.fncシステム_新規())

        Assert.Equal(42L, fncScalar(mcnn, "select tanto from systm where kaisya = @p0", 9002))
        ' The database clock is used for the check, and upddate only has to fall within the last
        ' minute, not match an exact value.
        Assert.Equal(True, fncScalar(mcnn, "select upddate > localtimestamp - interval '1 minute' from systm where kaisya = @p0", 9002))
        Assert.True(fnc読込(9002))
        ' Structures compare field by field, so this single equality checks that every field
        ' survives the insert and the read.
        Assert.Equal(fnc見本(9002), mobj.mudtSYSTM(0))
    End Sub

    <Fact>
    Public Sub 新規_登録済みの会社はFalseで例外にしない()
        sub行追加(9003)
        mobj.mudtSYSTM(0) = fnc見本(9003)

        ' Inserting a company that already exists must return False without throwing, and the
        ' query that follows shows the original name was kept.
        Assert.False(mobj.fncシステム_新規())
        Assert.Equal("テスト商事", fncScalar(mcnn, "select nm from systm where kaisya = @p0", 9003))
    End Sub

    <Fact>
    Public Sub 変更_全項目と担当者を書き換える()
        sub行追加(9004)
        Assert.True(fnc読込(9004))
        ' The row is read first and then fully replaced with the sample values before the update.
        mobj.mudtSYSTM(0) = fnc見本(9004)
        mobj.mlngTANTO = 77

        Assert.True(mobj.fncシステム_変更())

        Assert.Equal(77L, fncScalar(mcnn, "select tanto from systm where kaisya = @p0", 9004))
        Assert.True(fnc読込(9004))
        Assert.Equal(fnc見本(9004), mobj.mudtSYSTM(0))
    End Sub

    <Fact>
    Public Sub 変更_無い会社はFalse()
        mobj.mudtSYSTM(0) = fnc見本(9009)
        ' The update finds no row for 9009 and must return False.
        Assert.False(mobj.fncシステム_変更())
    End Sub

    <Fact>
    Public Sub 削除_行を消し二度目はFalse()
        sub行追加(9005)
        mobj.mlngTANTO = 42
        ' After Clear_All only mintKAISYA is set, which shows that the delete needs nothing but
        ' the company key.
        mobj.subシステム_Clear_All()
        mobj.mudtSYSTM(0).mintKAISYA = 9005

        Assert.True(mobj.fncシステム_削除())
        Assert.Equal(0L, fncScalar(mcnn, "select count(*) from systm where kaisya = @p0", 9005))
        ' The row is already gone, so the second delete must return False.
        Assert.False(mobj.fncシステム_削除())
    End Sub

    <Fact>
    Public Sub Clear_All_1件で文字は空数値は0()
        ' The array starts with three filled elements to show that Clear_All also cuts it down to
        ' one.
        mobj.mudtSYSTM = New clsSYSTM.mclsSYSTM.Data(2) {fnc見本(1), fnc見本(2), fnc見本(3)}

        mobj.subシステム_Clear_All()

        ' The expected element sets each string field to "" and leaves the numbers at 0; a plain
        ' New Data would leave the strings as Nothing, and Nothing does not equal "" in a
        ' structure comparison.
        Dim udt As New clsSYSTM.mclsSYSTM.Data With {.mstrNM = "", .mstrZIPCD = "", .mstrADDR1 = "", .mstrADDR2 = "",
            .mstrTEL = "", .mstrFAX = "", .mstrGENGONM = "", .mstrJANALDIR = "", .mstrPGMID = ""}
        Assert.Equal(New clsSYSTM.mclsSYSTM.Data() {udt}, mobj.mudtSYSTM)
    End Sub

    <Fact>
    Public Sub 接続が閉じていてもFalseを返す()
        ' A new NpgsqlConnection is not opened until Open is called, so all four calls below run
        ' against a closed connection and must return False instead of throwing.
        mobj.mcnnMate = New Npgsql.NpgsqlConnection(gstrTestDB)
        mobj.mudtSYSTM(0) = fnc見本(9006)

        Assert.False(mobj.fncシステム_get())
        Assert.False(mobj.fncシステム_新規())
        Assert.False(mobj.fncシステム_変更())
        Assert.False(mobj.fncシステム_削除())
    End Sub

End Class

'-------------------------------------------------------------------------------
'   担当者マスタ(tanto)・郵便番号マスタ(zipmf)
'-------------------------------------------------------------------------------
<Collection("DbClasses")>
Public Class TANTO_ZIPMFTests
    Implements IDisposable

    Private ReadOnly mcnn As Npgsql.NpgsqlConnection

    Public Sub New()
        mcnn = fncTestDB_Open()
        subテスト行削除(mcnn)
        ' Both staff belong to company 9001 and differ in level and password as well as name, so
        ' each check result can be matched to its own row.
        subExec(mcnn, "insert into tanto (kaisya, cd, nm, level, password) values (@p0, @p1, @p2, @p3, @p4), (@p0, @p5, @p6, @p7, @p8)",
                    9001, 900001L, "山田 太郎", 1, 0, 900002L, "佐藤 花子", 5, 1234)
        ' Only postal code 9990001 is inserted; the theory uses 9990009 as the missing case.
        subExec(mcnn, "insert into zipmf (cd, nm1, nm2) values (@p0, @p1, @p2)", 9990001, "東京都千代田区", "丸の内")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        subテスト行削除(mcnn)
        mcnn.Close()
    End Sub

    Private Function fnc担当者(intKaisya As Integer, lngCD As Long) As clsTANTO.mclsTANTO
        ' The object is keyed by company and code; fncTANTO_Check is then expected to fill the
        ' name, level and password fields.
        Dim obj As New clsTANTO.mclsTANTO With {.mcnnMate = mcnn, .mintKAISYA = intKaisya, .mlngCD = lngCD}
        Return obj
    End Function

    <Fact>
    Public Sub 担当者_あれば名前レベルパスワードを返す()
        Dim obj1 = fnc担当者(9001, 900001)
        Dim obj2 = fnc担当者(9001, 900002)

        Assert.True(obj1.fncTANTO_Check())
        Assert.Equal(("山田 太郎", 1, 0), (obj1.mstrTANTO_Name, obj1.mintLevel, obj1.mintPassWord))
        Assert.True(obj2.fncTANTO_Check())
        Assert.Equal(("佐藤 花子", 5, 1234), (obj2.mstrTANTO_Name, obj2.mintLevel, obj2.mintPassWord))
    End Sub

    <Fact>
    Public Sub 担当者_無いコードや別の会社はFalse()
        Assert.False(fnc担当者(9001, 900009).fncTANTO_Check())
        ' Code 900001 exists only under company 9001, so looking it up under 9002 shows that the
        ' company is part of the key.
        Assert.False(fnc担当者(9002, 900001).fncTANTO_Check())
    End Sub

    <Theory>
    <InlineData(9990001, True, "東京都千代田区", "丸の内")>
    <InlineData(9990009, False, Nothing, Nothing)>
    Public Sub 郵便番号_あれば住所を返す(intCD As Integer, blnFound As Boolean, strNM1 As String, strNM2 As String)
        Dim obj As New clsZIPMF.mclsZIPMF With {.mcnnMate = mcnn}
        ' This uses a one-element array holding only the key, the same pattern as fnc読込 uses for
        ' systm.
        obj.mudtZIPMF = New clsZIPMF.mclsZIPMF.Data(0) {}
        obj.mudtZIPMF(0).mintCD = intCD

        Assert.Equal(blnFound, obj.fnc郵便番号_get())
        ' On a miss the test expects both name fields to stay Nothing, the default of the fresh
        ' element, and not "".
        Assert.Equal(strNM1, obj.mudtZIPMF(0).mstrNM1)
        Assert.Equal(strNM2, obj.mudtZIPMF(0).mstrNM2)
    End Sub

End Class

'-------------------------------------------------------------------------------
'   共通処理(起動設定・接続・データベース時刻)
'-------------------------------------------------------------------------------
<Collection("DbClasses")>
Public Class CommDBTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own temporary directory named with a new GUID, and Dispose deletes it
    ''' recursively, so leftover files from an earlier run cannot be read.
    ''' </summary>
    Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "H1201MT_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Points to the bundled settings file, which is copied into the temporary INI folder only by
    ''' the test that needs a valid file.
    ''' </summary>
    Private ReadOnly mstrSrcIni As String = fncRepoPath(Path.Combine("src", "INI", "初期設定.xml"))
    Private ReadOnly mobj As New cls共通処理.clsCommDB

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(mstrDir, "INI"))
        ' The object looks for INI\初期設定.xml under mstrPATH, the same path that mstrIni builds.
        mobj.mstrPATH = mstrDir
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobj.mcnnMate.Close()
        Directory.Delete(mstrDir, True)
    End Sub

    Private ReadOnly Property mstrIni As String
        Get
            Return Path.Combine(mstrDir, "INI", "初期設定.xml")
        End Get
    End Property

    <Fact>
    Public Sub 設定_読んで書き戻し読み直せる()
        File.Copy(mstrSrcIni, mstrIni)

        Assert.True(mobj.pfc共通開始())
        Assert.Equal("1", mobj.Xml初期設定.Xml会社)
        Assert.Equal("本店", mobj.Xml初期設定.Xml名称)
        Assert.Equal("True", mobj.Xml初期設定.Xml実行チェック)
        Assert.Contains("Database=h1201mt", mobj.Xml初期設定.Xmlオラクル)
        ' The bundled file yields SYS_TYPE 0 and an empty system directory.
        Assert.Equal((0, ""), (mobj.gintSYS_TYPE, mobj.mstrSYSTEM_DIR))

        '変えずに書くと同梱のファイルと同じバイト列になる
        mobj.psb共通終了()
        Assert.Equal(File.ReadAllBytes(mstrSrcIni), File.ReadAllBytes(mstrIni))

        ' Four settings are changed and saved, and a second object reading the same directory must
        ' see them, with XmlSYS_TYPE "1" coming back as the integer 1 in gintSYS_TYPE.
        mobj.Xml初期設定.Xml担当者 = "000042"
        mobj.Xml初期設定.Xml名称 = "支店"
        mobj.Xml初期設定.XmlSYS_TYPE = "1"
        mobj.Xml初期設定.XmlSYSTEM_DIR = "/opt/sys/"
        mobj.psb共通終了()

        Dim obj2 As New cls共通処理.clsCommDB With {.mstrPATH = mstrDir}
        Assert.True(obj2.pfc共通開始())
        Assert.Equal(("000042", "支店"), (obj2.Xml初期設定.Xml担当者, obj2.Xml初期設定.Xml名称))
        Assert.Equal((1, "/opt/sys/"), (obj2.gintSYS_TYPE, obj2.mstrSYSTEM_DIR))
        ' The rewritten file must still declare the shift_jis encoding.
        Assert.StartsWith("<?xml version=""1.0"" encoding=""shift_jis""?>", File.ReadAllText(mstrIni))
    End Sub

    <Fact>
    Public Sub 設定_ファイルが無いか壊れていればFalseで書き戻さない()
        ' With no file present, the start must fail, and the end call that follows must not create
        ' a file.
        Assert.False(mobj.pfc共通開始())
        mobj.psb共通終了()
        Assert.False(File.Exists(mstrIni))

        ' The XML is cut off with unclosed elements, and the start must report False rather than
        ' throw.
        File.WriteAllText(mstrIni, "<clsXml初期設定><Xml会社>")
        Assert.False(mobj.pfc共通開始())
    End Sub

    <Theory>
    <InlineData("Host=127.0.0.1;Port=1;Username=h1201mt;Password=h1201mt;Database=h1201mt_test;Timeout=3")>
    <InlineData("Host=localhost;Port=5432;Username=h1201mt;Password=wrong;Database=h1201mt_test")>
    <InlineData("これは接続文字列ではない")>
    Public Sub DBOpen_接続できなければFalse(strCnn As String)
        ' The cases are an unreachable port with a 3 s timeout, a wrong password, and text that is
        ' not a connection string; each must give False.
        mobj.Xml初期設定.Xmlオラクル = strCnn
        Assert.False(mobj.pfcDBOpen())
    End Sub

    <Fact>
    Public Sub DBOpen_テスト用データベースに接続し今日の日付を読む()
        mobj.Xml初期設定.Xmlオラクル = gstrTestDB
        ' The date is taken both before and after the query, so a run that crosses midnight passes
        ' with either day, for example 20240331 or 20240401.
        Dim intBefore As Integer = CInt(Now.ToString("yyyyMMdd"))

        Assert.True(mobj.pfcDBOpen())
        Assert.True(mobj.pfcGetSysdate())

        Assert.Contains(mobj.mintSYSDATE, {intBefore, CInt(Now.ToString("yyyyMMdd"))})
        ' The time is an integer, so its largest value is 235959.
        Assert.InRange(mobj.mintSYSDATE_Time, 0, 235959)
    End Sub

    <Fact>
    Public Sub GetSysdate_接続が無ければFalse()
        ' This object never opened a connection, so reading the database time must fail.
        Assert.False(mobj.pfcGetSysdate())
    End Sub

End Class
