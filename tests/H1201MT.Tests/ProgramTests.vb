'===============================================================================
'   画面の業務テスト : プログラムを Sub Main から起動し、キーと項目を操作する
'   （F12 の実行後と新規確認の「いいえ」は End でプロセスを終えるため、
'     保存は fnc新規登録処理 / fnc変更処理 / fnc削除処理 を呼んで確かめる。
'     F12 そのものは ProcessTests が別プロセスで確かめる）
'===============================================================================
Public Class ProgramTests

    Private ReadOnly mcnn As Npgsql.NpgsqlConnection

    ''' <summary>
    ''' xUnit builds a new instance for each test, so sample.sql is reloaded before every test.
    ''' </summary>
    Public Sub New()
        mcnn = fncTestDB_Open("systm", "tanto", "zipmf")
        subExec(mcnn, File.ReadAllText(fncRepoPath(Path.Combine("src", "SQL", "sample.sql"))))
    End Sub

    ''' <summary>
    ''' Controls are fetched by name through fnc値 because the form's members are not public.
    ''' </summary>
    Private Function fncTxt(ByVal frm As Object, ByVal strName As String) As NnsTextBox.NnsTextBox
        Return DirectCast(fnc値(frm, strName), NnsTextBox.NnsTextBox)
    End Function

    Private Function fncFP(ByVal frm As Object) As cntFkeyPanel.cntFkeyPanel
        Return DirectCast(fnc値(frm, "CntFP"), cntFkeyPanel.cntFkeyPanel)
    End Function

    Private Function fncHP(ByVal frm As Object) As cntHaedPanel.cntHeadPanel
        Return DirectCast(fnc値(frm, "CntHP"), cntHaedPanel.cntHeadPanel)
    End Function

    Private Function fnc処理区分(ByVal frm As Object) As String
        Return DirectCast(fnc値(frm, "lbl処理区分"), Label).Text
    End Function

    <Fact>
    Public Sub 起動_ヘッダーとキーと画面定義を表示しF1で担当者を記憶する()
        ' The screen-definition file is deleted so the test can check that start-up creates it
        ' again.
        File.Delete(fnc起動パス("H1201MT_システムマスタメンテ.xml"))

        subプログラム実行(1,
            Sub(frm)
                Dim hp = fncHP(frm)
                ' Header slots 0 to 2 hold the title, program id and version, and slots 8 and 9
                ' hold the staff number and name.
                Assert.Equal(" ｼｽﾃﾑﾏｽﾀ ﾒﾝﾃﾅﾝｽ ", hp.mcntHP_NAME(0))
                Assert.Equal("H1201MT", hp.mcntHP_NAME(1))
                Assert.StartsWith("Ver ", hp.mcntHP_NAME(2))
                Assert.Equal("1", hp.mcntHP_NAME(8))
                Assert.Equal("山田 太郎", hp.mcntHP_NAME(9))
                Assert.Equal("終了", fncFP(frm).mcntFPstrB_NAME(1))
                Assert.Equal("実行", fncFP(frm).mcntFPstrB_NAME(12))
                Assert.Equal("1", fncTxt(frm, "txt会社番号").Text)
                '画面定義どおりの配置（会社名は 150 行目、価格設定はレベル 0 で非表示）
                Assert.Equal(150, fncTxt(frm, "txt会社名").Top)
                Assert.False(fncTxt(frm, "txt価格設定1").Visible)
                Assert.True(File.Exists(fnc起動パス("H1201MT_システムマスタメンテ.xml")))
                '担当者を変えて F1
                H1201MT.ModH1201MT_Main.glngIni担当者 = 2
                fncFP(frm).cntFkey_Down_Chk(1)
                Assert.True(frm.IsDisposed)
            End Sub)

        Assert.Contains("<Xml担当者>000002</Xml担当者>", File.ReadAllText(fnc起動パス("初期設定.xml"), Text.Encoding.GetEncoding("Shift_JIS")))
    End Sub

    <Fact>
    Public Sub 変更_登録内容を表示し変更を保存する()
        ' The company name is passed as parameter @p0.
        subExec(mcnn, "update systm set nm = @p0, sime = 20, snban = 1, tgban = 2 where kaisya = 1", "テスト商事")

        subプログラム実行(1,
            Sub(frm)
                Assert.Equal("変更", fnc処理区分(frm))
                Assert.Equal("テスト商事", fncTxt(frm, "txt会社名").Text)
                Assert.Equal("20", fncTxt(frm, "txt締日").Text)
                Assert.Equal("2", fncTxt(frm, "txtタグ連番").Text)
                fncTxt(frm, "txt会社名").Text = "変更後商事"
                fncTxt(frm, "txt締日").Text = "25"
                fncTxt(frm, "txt仕入連番").Text = "3"
                fncTxt(frm, "txtタグ連番").Text = "5"
                ' The save method is called by reflection, and its Object result is converted with
                ' CBool.
                Assert.True(CBool(fnc実行(frm, "fnc変更処理")))
            End Sub)

        ' The expected row includes tanto as the Long 1.
        Assert.Equal(New Object() {"変更後商事", 25, 3, 5, 1L},
                     fnc行(mcnn, "select nm, sime, snban, tgban, tanto from systm where kaisya = 1"))
    End Sub

    <Fact>
    Public Sub 新規_未登録の会社は確認の後に既定値で新規登録する()
        ' Yes answers the new-registration confirmation and any later dialog.
        gactDefault = fncボタン(DialogResult.Yes)

        subプログラム実行(2,
            Sub(frm)
                Assert.Contains(glstMessage, Function(m) m.Contains("新規登録になります"))
                Assert.Equal("新規", fnc処理区分(frm))
                Assert.Equal("0", fncTxt(frm, "txt締日").Text)
                fncTxt(frm, "txt会社名").Text = "新会社"
                fncTxt(frm, "txt締日").Text = "99"
                fncTxt(frm, "txt仕入連番").Text = "3"
                fncTxt(frm, "txtタグ連番").Text = "5"
                Assert.True(CBool(fnc実行(frm, "fnc新規登録処理")))
            End Sub)

        ' Besides the typed fields, the insert is expected to set tnmtno 1, pgmid "H1201MT" and
        ' tanto 1.
        Assert.Equal(New Object() {"新会社", 99, 3, 5, 1, "H1201MT", 1L},
                     fnc行(mcnn, "select nm, sime, snban, tgban, tnmtno, pgmid, tanto from systm where kaisya = 2"))
    End Sub

    <Fact>
    Public Sub 郵便番号_住所を取得し未登録はメッセージを出す()
        ' OK dismisses the not-found message expected in the second half.
        gactDefault = fncボタン(DialogResult.OK)

        subプログラム実行(1,
            Sub(frm)
                fncTxt(frm, "txt住所1").Text = ""
                fncTxt(frm, "txt住所2").Text = ""
                fncTxt(frm, "txt郵便番号").Text = "1234567"
                ' The LostFocus handler is invoked directly, with the form as sender, rather than
                ' moving focus.
                fnc実行(frm, "txt郵便番号_LostFocus", frm, EventArgs.Empty)
                ' "1234567" is formatted as "123-4567", and the address comes from the zipmf
                ' sample data.
                Assert.Equal("123-4567", fncTxt(frm, "txt郵便番号").Text)
                Assert.Equal("東京都千代田区", fncTxt(frm, "txt住所1").Text)
                Assert.Equal("丸の内", fncTxt(frm, "txt住所2").Text)
                Assert.Empty(glstMessage)

                ' For an unknown code, exactly one message is recorded and the address from before
                ' is kept.
                fncTxt(frm, "txt郵便番号").Text = "7654321"
                fnc実行(frm, "txt郵便番号_LostFocus", frm, EventArgs.Empty)
                Assert.Equal({"入力された郵便番号は存在しません。"}, glstMessage)
                Assert.Equal("東京都千代田区", fncTxt(frm, "txt住所1").Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub キー_無効なキーは押せず処理区分で色と表示が変わる()
        subプログラム実行(1,
            Sub(frm)
                Dim fp = fncFP(frm)
                fp.cntFkey_Down_Chk(6)                     '変更モードでは F6 は無効
                Assert.Equal("変更", fnc処理区分(frm))
                ' F8 switches to delete mode and F7 switches back, and each mode has its own
                ' background colour.
                fp.cntFkey_Down_Chk(8)
                Assert.Equal("削除", fnc処理区分(frm))
                Assert.Equal(com.Nns.Nns.gcolB削除, frm.BackColor)
                fp.cntFkey_Down_Chk(7)
                Assert.Equal("変更", fnc処理区分(frm))
                Assert.Equal(com.Nns.Nns.gcolB変更, frm.BackColor)
            End Sub)
    End Sub

    <Fact>
    Public Sub 入力エラー_期首と締日の誤りでは実行しない()
        ' OK closes every error message raised by the exit checks.
        gactDefault = fncボタン(DialogResult.OK)

        subプログラム実行(1,
            Sub(frm)
                Dim txt期首 = fncTxt(frm, "txt期首")
                Dim txt締日 = fncTxt(frm, "txt締日")
                ' Moving focus triggers each field's exit check. "13" is outside 期首's range of 1
                ' to 12.
                txt期首.Focus()
                txt期首.Text = "13"
                txt締日.Focus()
                Assert.Contains("入力は 1-12　です。", glstMessage)
                Assert.True(NnsTextBox.NnsTextBox.NnsErrValueSh)
                fncFP(frm).cntFkey_Down_Chk(12)            'エラー中の F12 は何もしない（End しない）
                Application.DoEvents()                     'フォーカスが期首へ戻る
                Assert.True(txt期首.Focused)

                txt期首.Text = "4"
                txt締日.Focus()
                Assert.False(NnsTextBox.NnsTextBox.NnsErrValueSh)
                Assert.Equal("04", txt期首.Text)
                ' 30 is expected to be refused with the month-end message once focus leaves the
                ' closing-day field.
                txt締日.Text = "30"
                txt期首.Focus()
                Assert.Contains(" 締日を設定してください 月末(99)です。", glstMessage)
                fncFP(frm).cntFkey_Down_Chk(12)            '締日のメッセージ中の F12 も何もしない

                ' A valid 20 is set and left through 暦差, so the blank-field steps start without an
                ' error.
                txt締日.Text = "20"
                fncTxt(frm, "txt暦差").Focus()
                txt締日.Text = ""
                txt締日.Focus()
                Assert.Equal("", txt締日.Text)              '移った先の空の項目には 0 を入れない
                glstMessage.Clear()
                txt期首.Focus()
                Assert.Equal("0", txt締日.Text)             '空のまま抜けた締日は 0 になり締日のチェックを受ける
                Assert.Contains(" 締日を設定してください 月末(99)です。", glstMessage)
            End Sub)
    End Sub

    <Fact>
    Public Sub 最後のテキスト_最後の項目を抜けると実行キーへ移る()
        subプログラム実行(1,
            Sub(frm)
                Dim txt法人番号 = fncTxt(frm, "txt法人番号")
                ' gintLastNns is expected to hold the TabIndex of the last input field.
                Assert.Equal(txt法人番号.TabIndex, com.Nns.Nns.gintLastNns)
                txt法人番号.Focus()
                fncTxt(frm, "txt会社名").Focus()
                ' Although Focus is called on 会社名, leaving the last field is expected to send
                ' focus to the function-key panel.
                Assert.True(fncFP(frm).ContainsFocus)
            End Sub)
    End Sub

    'パスワード画面へ番号を入れて OK する答え
    Private Function fncパスワード(ByVal strPassWord As String) As Action(Of Form)
        ' The password goes into the form's first TextBox, and subOK処理 is called directly instead
        ' of clicking.
        Return Sub(frm As Form)
                   fnc子コントロール(Of TextBox)(frm).First().Text = strPassWord
                   DirectCast(frm, frmMASTER_GET.frmPassWord).subOK処理()
               End Sub
    End Function

    '検索画面で一覧の行を選ぶ答え（行は一覧の何行目か、-1 は戻る）
    Private Function fnc検索選択(ByVal intRow As Integer) As Action(Of Form)
        ' A negative row calls sub戻る処理; any other value selects that row index.
        Return Sub(frm As Form)
                   Dim frmGet = DirectCast(frm, frmMASTER_GET.frmMs_Get)
                   If intRow < 0 Then frmGet.sub戻る処理() Else frmGet.sub選択処理(intRow)
               End Sub
    End Function

    <Fact>
    Public Sub 削除_スーパーパスワードが合う時だけ削除する()
        ' The first delete gets the wrong password and its message is dismissed with OK. The
        ' second delete gets 9999.
        gqueAnswer.Enqueue(fncパスワード("1111"))
        gqueAnswer.Enqueue(fncボタン(DialogResult.OK))
        gqueAnswer.Enqueue(fncパスワード("9999"))

        subプログラム実行(1,
            Sub(frm)
                fncFP(frm).cntFkey_Down_Chk(8)
                Assert.Equal("削除", fnc処理区分(frm))
                fnc実行(frm, "fnc削除処理")
                Assert.Equal({"パスワードが違います。処理を終了します。"}, glstMessage)
                Assert.Equal(1L, fncScalar(mcnn, "select count(*) from systm where kaisya = 1"))
                ' The second attempt uses the third queued answer, and the count check after the
                ' run shows the row is gone.
                fnc実行(frm, "fnc削除処理")
            End Sub)

        Assert.Equal(0L, fncScalar(mcnn, "select count(*) from systm where kaisya = 1"))
    End Sub

    <Fact>
    Public Sub 担当者_一覧から選びパスワードが合えば担当者を替える()
        ' The answers trace two F1 presses: pick row 1, wrong password "1", OK, back out of the
        ' list. Then pick row 1 again with the right password "1234".
        gqueAnswer.Enqueue(fnc検索選択(1))                 '佐藤 花子（パスワード 1234）
        gqueAnswer.Enqueue(fncパスワード("1"))
        gqueAnswer.Enqueue(fncボタン(DialogResult.OK))      'パスワードが違います → 一覧へ戻る
        gqueAnswer.Enqueue(fnc検索選択(-1))
        gqueAnswer.Enqueue(fnc検索選択(1))
        gqueAnswer.Enqueue(fncパスワード("1234"))

        subプログラム実行(1,
            Sub(frm)
                Dim fp = fncFP(frm)
                fp.cntsubFP_Disp(2)                        'Shift を押した頁で F1 = 担当者
                fp.cntFkey_Down_Chk(1)
                Assert.Equal({"パスワードが違います。担当者入力できません"}, glstMessage)
                Assert.Equal(1L, H1201MT.ModH1201MT_Main.glngIni担当者)
                ' Page 2 is selected again before the second F1.
                fp.cntsubFP_Disp(2)
                fp.cntFkey_Down_Chk(1)
                Assert.Equal("2", fncHP(frm).mcntHP_NAME(8))
                Assert.Equal("佐藤 花子", fncHP(frm).mcntHP_NAME(9))
                ' Switching staff is expected to load that person's level, 5.
                Assert.Equal(5, H1201MT.ModH1201MT_Main.gintIni担当Level)
            End Sub)
    End Sub

    <Fact>
    Public Sub 郵便番号_HOMEで一覧から選ぶと番号と住所が入る()
        '一覧が開く時に空の郵便番号を抜けるので、まず未登録のメッセージが出る
        gqueAnswer.Enqueue(fncボタン(DialogResult.OK))
        gqueAnswer.Enqueue(fnc検索選択(0))                 '1000001 東京都千代田区 千代田

        subプログラム実行(1,
            Sub(frm)
                Dim txt郵便番号 = fncTxt(frm, "txt郵便番号")
                fncTxt(frm, "txt住所1").Text = ""
                txt郵便番号.Focus()
                txt郵便番号.Text = ""
                ' The KeyDown handler is invoked directly with Home while the postal field is
                ' focused.
                fnc実行(frm, "FrmH1201MT_KeyDown", frm, New KeyEventArgs(Keys.Home))
                Assert.Equal("100-0001", txt郵便番号.Text)
                ' After a row is chosen, focus is expected to have left the postal field.
                Assert.False(txt郵便番号.Focused)
                Assert.Equal("千代田", fncTxt(frm, "txt住所2").Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub 設定_Shift_F5で設定画面を開きキャンセルでは定義を変えない()
        ' Captured inside actTest before F5, so the comparison after the run covers only what the
        ' settings screen did.
        Dim bytBefore() As Byte = Nothing
        gqueAnswer.Enqueue(
            Sub(frm As Form)
                Assert.IsType(Of H1201MT.FrmH1201MT_設定)(frm)
                ' The settings grid is expected to have 40 rows. キャンセル is then clicked.
                Assert.Equal(40, fnc子コントロール(Of DataGridView)(frm).First().Rows.Count)
                fnc子コントロール(Of Button)(frm).First(Function(b) b.Text = "キャンセル").PerformClick()
            End Sub)

        subプログラム実行(1,
            Sub(frm)
                bytBefore = File.ReadAllBytes(fnc起動パス("H1201MT_システムマスタメンテ.xml"))
                fncFP(frm).cntsubFP_Disp(2)
                fncFP(frm).cntFkey_Down_Chk(5)
                ' An empty queue shows the settings screen was opened and answered during the
                ' Shift+F5 press.
                Assert.Empty(gqueAnswer)
            End Sub)

        ' Compared byte for byte, so any rewrite of the file, even with the same content in a
        ' different form, would fail the test.
        Assert.Equal(bytBefore, File.ReadAllBytes(fnc起動パス("H1201MT_システムマスタメンテ.xml")))
    End Sub

End Class
