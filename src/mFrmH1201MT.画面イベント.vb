' Runs the system master maintenance screen: it loads settings, connects to the database, wires
' the input boxes and function keys, and sends key presses to lookups, mode changes and execution.
' Load runs first: it opens the shared connection and copies XML settings into globals that Shown
' and the later handlers read. Shown registers the boxes in cntTextBox, builds the header and
' function-key panel, and waits until a positive operator code is in header slot 8. Handlers share
' state through mint処理区分, mblnChk_Cancel, mblnMsgErrFlag, mconCONTROL and the Fkey flag array.
' Each key change is made on Fkey and then pushed to the panel by subFkey_Function.
Imports com.Nns.Nns
Imports frmMASTER_GET
Imports cls共通処理

Imports H1201MT.ModH1201MT_Main

Partial Public Class mFrmH1201MT
    Inherits Form

    Private Sub mFrmH1201MT_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        gstrVER = "Ver " & Me.ProductVersion            ' version情報を取得
        gstrAPL_PATH = Application.StartupPath          ' Exe のパスを取得
        gobjCommDB.mstrPATH = gstrAPL_PATH              ' 共通クラスに値をセット
        ''Ini項目設定処理
        If gobjCommDB.pfc共通開始() = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        If gobjCommDB.pfcDBOpen() = False Then
            MsgBox("データベースに接続できませんでした。強制終了いたします。")
            End
        End If
        ' Every master object and the lookup form get the connection and common object only after
        ' pfcDBOpen succeeds, so all of them run on the one connection opened here.
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjZipmf.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mobjcommDB = gobjCommDB
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjZipmf.mobjcommDB = gobjCommDB
        gFrmMs_Get.mobjCmn = gobjCommDB
        'スタート時間の退避
        gobjCommDB.pfcGetSysdate()
        ' The start date and time come from the fields that pfcGetSysdate has just filled, so the
        ' call must come before these reads.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        'Ini項目設定処理
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' These globals are read later by other handlers: gintIni会社 fills the company number in
        ' sub画面初期化, gintIniメンテMode can force the processing mode, and gintIni検索 can skip a lookup
        ' in subHome_Key_Down.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索

    End Sub

    Private Sub FrmH1201MT_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim inti As Integer

        '入力ボックスの登録
        cntTextBox(1) = txt会社番号
        cntTextBox(2) = txt会社名
        cntTextBox(3) = txt郵便番号
        cntTextBox(4) = txt住所1
        cntTextBox(5) = txt住所2
        cntTextBox(6) = txt電話番号
        cntTextBox(7) = txtＦＡＸ
        cntTextBox(8) = txt元号名
        cntTextBox(9) = txt暦差
        cntTextBox(10) = txt締日
        cntTextBox(11) = txt期首
        cntTextBox(12) = txt発注連番
        cntTextBox(13) = txt仕入連番
        cntTextBox(14) = txtタグ連番
        cntTextBox(15) = txt移動連番
        cntTextBox(16) = txt売上連番
        cntTextBox(17) = txt請求連番
        cntTextBox(18) = txt棚卸連番
        cntTextBox(19) = txtロス破棄
        cntTextBox(20) = txt価格設定1
        cntTextBox(21) = txt価格設定2
        cntTextBox(22) = txt価格設定3
        cntTextBox(23) = txt価格設定4
        cntTextBox(24) = txt価格設定5
        cntTextBox(25) = txt価格設定6
        cntTextBox(26) = txt価格設定7
        cntTextBox(27) = txt価格設定8
        cntTextBox(28) = txt自動更新開始時間
        cntTextBox(29) = txtジャーナル場所
        cntTextBox(30) = txt入力禁止日_仕入
        cntTextBox(31) = txt入力禁止日_売上
        cntTextBox(32) = txt総額表示端数処理
        cntTextBox(33) = txt発注伝票行数
        cntTextBox(34) = txt特売売価限度
        cntTextBox(35) = txt仕入伝票行数
        cntTextBox(36) = txt移動伝票行数
        cntTextBox(37) = txt売上伝票行数
        cntTextBox(38) = txt棚卸伝票行数
        cntTextBox(39) = txt複数税率
        cntTextBox(40) = txt法人番号

        'イベント登録
        For inti = 1 To mintMax_項目
            ' Handlers are attached in code for every slot from 1 to mintMax_項目, so each
            ' registered box shares the same Leave, GotFocus and MouseClick logic.
            AddHandler cntTextBox(inti).Leave, AddressOf subTextBox_Leave
            AddHandler cntTextBox(inti).GotFocus, AddressOf subTextBox_GotFocus
            AddHandler cntTextBox(inti).MouseClick, AddressOf subTextBox_MouseClick
        Next

        'ヘッダーの中身を初期設定
        Call CntHP.mcntHP_Init()
        Call CntFP.mcntFP_Init()

        ' Header slots alternate caption and value: 3/4 store, 5/6 terminal, 7/8 operator, and
        ' slot 8 is later replaced by the looked-up operator code.
        CntHP.mcntHP_NAME(0) = " ｼｽﾃﾑﾏｽﾀ ﾒﾝﾃﾅﾝｽ "
        CntHP.mcntHP_NAME(1) = gstrPGMID
        CntHP.mcntHP_NAME(2) = gstrVER
        CntHP.mcntHP_NAME(3) = "店舗番号:"
        CntHP.mcntHP_NAME(4) = gintIni店舗
        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = gintIni端末      'SystemEnvironment.Ini.vb
        CntHP.mcntHP_NAME(7) = "担当者:"
        CntHP.mcntHP_NAME(8) = CStr(glngIni担当者)
        Call CntHP.mcntHP_Disp()

        'フォーカス登録
        CntFP.mcntFPintF_FUNC(0) = True

        '色設定
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"                 'キーガイド
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral       'キーガイド色
        CntFP.mcntFPcolFColor(F終了) = Color.Black            'ラベルの色

        CntFP.mcntFPintF_FUNC(F中止) = False
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        CntFP.mcntFPintF_FUNC(Fフリー) = True
        CntFP.mcntFPstrL_NAME(Fフリー) = "F5"
        CntFP.mcntFPstrB_NAME(Fフリー) = "フリー"
        CntFP.mcntFPcolBColor(Fフリー) = gcolBフリー
        CntFP.mcntFPcolFColor(Fフリー) = gcolFフリー

        CntFP.mcntFPintF_FUNC(F新規) = True
        CntFP.mcntFPstrL_NAME(F新規) = "F6"
        CntFP.mcntFPstrB_NAME(F新規) = "新規"
        CntFP.mcntFPcolBColor(F新規) = gcolB新規
        CntFP.mcntFPcolFColor(F新規) = gcolF新規

        CntFP.mcntFPintF_FUNC(F変更) = True
        CntFP.mcntFPstrL_NAME(F変更) = "F7"
        CntFP.mcntFPstrB_NAME(F変更) = "変更"
        CntFP.mcntFPcolBColor(F変更) = gcolB変更
        CntFP.mcntFPcolFColor(F変更) = gcolF変更

        CntFP.mcntFPintF_FUNC(F削除) = True
        CntFP.mcntFPstrL_NAME(F削除) = "F8"
        CntFP.mcntFPstrB_NAME(F削除) = "削除"
        CntFP.mcntFPcolBColor(F削除) = gcolB削除
        CntFP.mcntFPcolFColor(F削除) = gcolF削除

        CntFP.mcntFPintF_FUNC(F出力) = False
        CntFP.mcntFPstrL_NAME(F出力) = "F9"
        CntFP.mcntFPstrB_NAME(F出力) = "出力"
        CntFP.mcntFPcolBColor(F出力) = gcolB印字
        CntFP.mcntFPcolFColor(F出力) = gcolF印字

        CntFP.mcntFPintF_FUNC(F検索) = False
        CntFP.mcntFPstrL_NAME(F検索) = "F11"
        CntFP.mcntFPstrB_NAME(F検索) = "検索"
        CntFP.mcntFPcolBColor(F検索) = Color.LightGray
        CntFP.mcntFPcolFColor(F検索) = Color.Black

        CntFP.mcntFPintF_FUNC(F実行) = False
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        ' The operator and settings keys are labelled "F1 " and "F5 " with a trailing space, which
        ' keeps them apart from the F1 exit and F5 free labels.
        CntFP.mcntFPintF_FUNC(F担当) = True
        CntFP.mcntFPstrL_NAME(F担当) = "F1 "
        CntFP.mcntFPstrB_NAME(F担当) = "担当者"
        CntFP.mcntFPcolBColor(F担当) = Color.LightGray
        CntFP.mcntFPcolFColor(F担当) = Color.Black

        CntFP.mcntFPintF_FUNC(F設定) = True
        CntFP.mcntFPstrL_NAME(F設定) = "F5 "
        CntFP.mcntFPstrB_NAME(F設定) = "設定"
        CntFP.mcntFPcolBColor(F設定) = Color.LightGray
        CntFP.mcntFPcolFColor(F設定) = Color.Black

        ' Fkey becomes the working set of enable flags; later code changes Fkey and calls
        ' subFkey_Function to push it back into the panel.
        Fkey = CntFP.mcntFPintF_FUNC

        '画面色々設定
        Call CntFP.cntsubFP_Disp(1)

        ' mconCONTROL is set here because sub処理区分画面設定 ends by focusing it, and it must not be
        ' empty on that first call.
        mconCONTROL = txt会社番号                      'BackUpする visual 付属がIF側から始まっているので
        mint処理区分 = フリー
        Call sub処理区分画面設定()

        'Xml定義取り込み
        Call subXml_画面定義_Read()

        Call sub画面初期化()
        '登録された事業所［会社名・社名・〒・住所１〜２］を下記に表示する。

        mblnChk_Cancel = False
        ' The operator lookup runs once before the header is refreshed from the configured
        ' operator code.
        subTANTO_Get(False)

        CntHP.mcntHP_NAME(8) = CStr(glngIni担当者)

        ' The condition re-reads header slot 8 on each pass, so the loop ends only after
        ' subTANTO_Get leaves a positive code there; for example, with glngIni担当者 = 0 the slot
        ' holds "0" and subTANTO_Get is called again.
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0
            'データ無しの場合スルー
            subTANTO_Get(False)
        Loop

        Call CntHP.mcntHP_Disp()

        txt会社名.Focus()
        txt会社名.SelectAll()

        ' The flag is set only after all of the setup above has run.
        mblnIsInitialized = True
    End Sub

    Private Sub subFkey_Function()

        ' The panel takes the current Fkey flags and redraws its first page, so it shows whatever
        ' earlier code changed in Fkey.
        CntFP.mcntFPintF_FUNC = Fkey

        Call CntFP.cntsubFP_Disp(1)

    End Sub

    Private Sub CntFP_cntFkey_Mouse(e As Boolean, intI As Integer) Handles CntFP.cntFkey_Mouse
    End Sub

    ''' <summary>
    ''' The box's Tag is its index into mudt項目Data, so every registered box needs a numeric Tag.
    ''' </summary>
    Private Sub subTextBox_GotFocus(sender As Object, e As EventArgs)
        '-------------------------------------------------------------------------------
        '   機能      : テキストボックスのGotfocusイベント
        '   返り値    : なし
        '   機能説明  :
        '   備考      : 
        '-------------------------------------------------------------------------------
        'フォーカスが来た時にテキストボックスのタグ番号に設定された項目のに該当する
        'チェック条件の項目コメントをステータスバーに表示
        '-------------------------------------------------------------------------------
        Dim intTag追加 As Integer

        intTag追加 = CType(DirectCast(sender, TextBox).Tag, Integer)
        lblMemo1.Text = mudt項目Data(intTag追加).mstrMemo1
        '----------------------------------------------------------------------
        '   会社NO、会社名へ移動を追加
        '----------------------------------------------------------------------
        If txt会社番号.Focused Then             '会社番号がフォーカスの時
            ' The company number box can't keep focus; as soon as it gets focus, focus moves to
            ' the next control in tab order, which makes the box display-only.
            Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    Private Sub subTextBox_Leave(sender As Object, e As EventArgs)
        '-------------------------------------------------------------------------------
        '   機能      : テキストボックスのLeaveイベント
        '   返り値    : なし
        '   機能説明  :
        '   備考      : 
        '-------------------------------------------------------------------------------
        'フォーカスが移動する時にどのテキストボックスから来たかを判断し、
        'チェックを行う
        '-------------------------------------------------------------------------------
        Dim intTag追加 As Integer
        Dim intTag枝番 As Integer
        Dim intTab位置 As Integer
        Dim NnsTxt As NnsTextBox.NnsTextBox

        ' The cast assumes every box wired to this handler is an NnsTextBox.
        NnsTxt = CType(sender, NnsTextBox.NnsTextBox)
        mconCONTROL = Me.ActiveControl
        ' Checks are skipped when the cancel flag is set (Up from the company name, a lookup, or
        ' F13) or when the shared NnsTextBox error flag is on.
        If mblnChk_Cancel = True Or NnsTextBox.NnsTextBox.NnsErrValueSh = True Then
            NnsTextBox.NnsTextBox.NnsExitCheckSh = False
        Else
            ' A blank numeric field being left becomes 0, so numeric conversions such as CInt in
            ' sub入力制限 never get an empty string. Text fields may stay blank, and so does the
            ' company number, whose LostFocus check reads a blank as not entered.
            If NnsTxt.Text = "" And NnsTxt.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.数値入力 And NnsTxt IsNot txt会社番号 Then
                NnsTxt.Text = 0
                intTag枝番 = 0
            End If
            intTag追加 = CType(NnsTxt.Tag, Integer)
            ' mintTag on the item's entry picks the rule in sub入力制限; 0 means the field has no
            ' extra check.
            intTag枝番 = mudt項目Data(intTag追加).mintTag

            If intTag枝番 > 0 Then
                Call sub入力制限(NnsTxt, intTag枝番)
            End If
        End If

        ' The cancel flag is cleared after every Leave, so it suppresses the check for only one
        ' focus move.
        mblnChk_Cancel = False
        intTab位置 = NnsTxt.TabIndex
        mconCONTROL = Me.ActiveControl

        '最終項目
        If gintLastNns = intTab位置 Then
            cntTextBox(intTab位置).NnsNextFocus = False
            Call subFocus実行()
            cntTextBox(intTab位置).NnsNextFocus = True
            Exit Sub
        End If

    End Sub

    Private Sub sub入力制限(ByVal NnsTxt As NnsTextBox.NnsTextBox, ByVal intNo As Integer)
        Select Case intNo
            Case 10
                ' And binds tighter than Or, so the test reads (1..28) or 99: 15 passes, 99 (month
                ' end) passes, 0 and 31 fail. Leave has already changed a blank to 0, so CInt gets
                ' a number.
                If CInt(txt締日.Text) > 0 And CInt(txt締日.Text) < 29 Or CInt(txt締日.Text) = 99 Then
                    mblnMsgErrFlag = False
                Else
                    MsgBox(" 締日を設定してください 月末(99)です。")
                    ' The flag stays True until the field passes the check, and while it is True,
                    ' F12 execution is blocked.
                    mblnMsgErrFlag = True
                    txt締日.Focus()
                End If
        End Select
    End Sub

    Private Sub subFocus実行()
        '-------------------------------------------------------------------------------
        '   機能      : フォーカスを実行キーに持っていく場合に使用
        '   返り値    : なし
        '   機能説明  :
        '   備考      :
        '-------------------------------------------------------------------------------
        Call CntFP.cntsubFP_Focus(F実行)
    End Sub

    Private Sub sub画面項目セット処理()
        ' Wraps subTextProp.
        subTextProp()
    End Sub


    Private Sub sub画面初期化()
        '-------------------------------------------------------------------------------
        '   機能 : 各テキストボックスを初期化
        '-------------------------------------------------------------------------------
        lbl会社コメント.Text = ""
        txt会社名.Text = ""
        txt郵便番号.Text = ""
        txt住所1.Text = ""
        txt住所2.Text = ""
        txt電話番号.Text = ""
        txtＦＡＸ.Text = ""
        txt元号名.Text = ""
        txt暦差.Text = ""
        txt締日.Text = ""
        txt期首.Text = ""
        txt発注連番.Text = ""
        txt仕入連番.Text = ""
        txtタグ連番.Text = ""
        txt移動連番.Text = ""
        txt売上連番.Text = ""
        txt請求連番.Text = ""
        txt棚卸連番.Text = ""
        txtロス破棄.Text = ""
        txt価格設定1.Text = ""
        txt価格設定2.Text = ""
        txt価格設定3.Text = ""
        txt価格設定4.Text = ""
        txt価格設定5.Text = ""
        txt価格設定6.Text = ""
        txt価格設定7.Text = ""
        txt価格設定8.Text = ""
        txt自動更新開始時間.Text = ""
        txtジャーナル場所.Text = ""
        txt入力禁止日_仕入.Text = ""
        txt入力禁止日_売上.Text = ""
        txt総額表示端数処理.Text = ""
        txt発注伝票行数.Text = ""
        txt特売売価限度.Text = ""
        txt仕入伝票行数.Text = ""
        txt移動伝票行数.Text = ""
        txt売上伝票行数.Text = ""
        txt棚卸伝票行数.Text = ""
        txt複数税率.Text = ""
        txt法人番号.Text = ""

        ' Unlike the first setup in Shown, F3 cancel is enabled here, and output, search and
        ' execute stay off until later code turns them on.
        Fkey(F終了) = True
        Fkey(F中止) = True
        Fkey(Fフリー) = True
        Fkey(F新規) = True
        Fkey(F変更) = True
        Fkey(F削除) = True
        Fkey(F出力) = False
        Fkey(F検索) = False
        Fkey(F実行) = False
        Fkey(F担当) = True
        Fkey(F設定) = True
        Call subFkey_Function()

        mblnChk_Cancel = False

        ' When the configured mode value is below the 削除 constant, the processing mode is taken
        ' from settings; otherwise the current mode stays.
        If gintIniメンテMode < 削除 Then
            mint処理区分 = gintIniメンテMode              'TenpoMeisaiMente制御無しのため
            Call sub処理区分画面設定()
        End If

        lbl会社コメント.Text = ""
        ' The format drops leading zeros, so company 7 shows as "7" and 0 shows as "0".
        txt会社番号.Text = Format(gintIni会社, "####0")

        ' Focusing the company box makes its GotFocus move focus on, and the company lookup is
        ' called directly so the company details are loaded before focus lands on the company
        ' name.
        txt会社番号.Focus()                                 '会社番号起動時セット
        Call Me.SelectNextControl(txt会社番号, True, True, True, True)       '会社番号
        Call subtxt会社_LostFocus_sub()
        Call txt会社名.Focus()
        txt会社名.SelectAll()
    End Sub
    Private Sub FrmH1201MT_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        '-------------------------------------------------------------------------------
        '   機能      : Key_DOWN時のイベント
        '   返り値    : なし
        '   機能説明  :
        '   備考      :
        '-------------------------------------------------------------------------------
        Dim inti As Integer

        ' Holding Shift shows the panel's second page; KeyUp returns it to page 1.
        If e.KeyCode = Keys.ShiftKey Then
            Call CntFP.cntsubFP_Disp(2)
            Exit Sub
        End If

        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then   'F1～F24
            ' Keys.F1 is 112, so subtracting 111 maps F1 to 1 through F24 to 24 for the panel's
            ' key check.
            Call CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
            Exit Sub
        End If

        If e.KeyCode = Keys.Home Then               'Home
            ' The active control's Tag picks its item entry; a positive mintHome means a lookup
            ' screen is defined for that field.
            inti = CType(Me.ActiveControl.Tag, Integer)
            'チェック条件辞書を参照しHOMEキーが有効な場合のみ実行
            If mudt項目Data(inti).mintHome > 0 Then
                Call subHome_Key_Down(inti)
            End If

        ElseIf e.KeyCode = Keys.Up Then             '↑
            If Me.ActiveControl.Name = "txt会社名" Then
                ' Moving up from the company name sets the cancel flag so the Leave check of the
                ' field being left is skipped.
                mblnChk_Cancel = True
            End If
            Call Me.SelectNextControl(Me.ActiveControl, False, True, True, True)

        ElseIf e.KeyCode = Keys.Down Then           '↓
            Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

        ElseIf e.KeyCode = Keys.Prior Then          'PageUp
            ' PageUp goes to the company name, or to the first control after it when the name box
            ' is disabled.
            If txt会社名.Enabled = True Then
                txt会社名.Focus()
            Else
                Call Me.SelectNextControl(txt会社名, True, True, True, True)
            End If

        ElseIf e.KeyCode = Keys.Next Then           'PageDown
            ' With wrap on, moving backward from the company name jumps to the last control in tab
            ' order.
            Call Me.SelectNextControl(txt会社名, False, True, True, True)
        End If
    End Sub

    Private Sub FrmH1201MT_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        '-------------------------------------------------------------------------------
        '   機能      : Key_UP時のイベント
        '   返り値    : なし
        '   機能説明  :
        '   備考      :
        '-------------------------------------------------------------------------------
        If e.KeyCode = Keys.ShiftKey Then
            Call CntFP.cntsubFP_Disp(1)
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(e As Integer) Handles CntFP.cntFkey_Down

        Dim frm As FrmH1201MT_設定
        '-------------------------------------------------------------------------------
        '   機能      : Fキー押下時のイベント
        '   返り値    : なし
        '   機能説明  :
        '   備考      :
        '-------------------------------------------------------------------------------

        If e = F終了 Then                                       'F1終了
            ' Any error flag is cleared before closing or resetting the screen.
            Call subResetErr()
            Me.Close()
        ElseIf e = F中止 Then                                   'F3中止
            Call subResetErr()
            Call sub画面初期化()
        ElseIf e = Fフリー Then                                   'F5フリー
            ' The mode keys only set mint処理区分 and repaint colours and the label; they don't load
            ' or save data here.
            mint処理区分 = フリー
            Call sub処理区分画面設定()

        ElseIf e = F新規 Then                                   'F6新規
            mint処理区分 = 新規
            Call sub処理区分画面設定()
        ElseIf e = F変更 Then                                   'F7変更
            mint処理区分 = 変更
            Call sub処理区分画面設定()
        ElseIf e = F削除 Then                                   'F8削除
            mint処理区分 = 削除
            Call sub処理区分画面設定()
        ElseIf e = F検索 Then                   'F11検索
        ElseIf e = F実行 Then                               'F12実行
            ' Execution is refused while a text box reports an invalid value.
            If NnsTextBox.NnsTextBox.NnsErrValueSh = True Then      '-2007-10-17 F11,F12エラー時実行しない
                Exit Sub
            End If
            If mblnMsgErrFlag = True Then                        '-2006-08-29ｵﾘｼﾞﾅﾙ
                ' A failed closing-day check leaves mblnMsgErrFlag True, so focus moves on from
                ' the panel instead of executing.
                Call Me.SelectNextControl(CntFP, True, True, True, True)
                Exit Sub
            End If
            Call sub実行処理()
        ElseIf e = F担当 Then                                   'F13担当
            ' The cancel flag stops the current field's Leave check; item 0's mintHome selects the
            ' operator lookup, and its result updates header slot 8.
            mblnChk_Cancel = True
            Call subHome_Key_Down(0)

        ElseIf e = F設定 Then                                   'F17設定

            ' The settings form is modal and is disposed as soon as it closes, and then the panel
            ' is redrawn because the dialog may have covered it.
            frm = New FrmH1201MT_設定
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
            CntFP.cntsubFP_Disp(1)
        End If
        e = 0
    End Sub

    Private Sub subResetErr()
        '-------------------------------------------------------------------------------
        '   機能      : エラーフラグを元に戻す
        '   返り値    : なし
        '   機能説明  :
        '   備考      :
        '-------------------------------------------------------------------------------

        If mblnERR_On = True Then
            mblnERR_On = False
            Exit Sub
        End If
    End Sub

    Private Sub sub処理区分画面設定()
        '-------------------------------------------------------------------------------
        '   機能      : 処理区分が変わった時に色、表示言葉を変える
        '   返り値    : なし
        '   機能説明  :
        '   備考      :
        '-------------------------------------------------------------------------------
        Select Case mint処理区分

            Case フリー
                '----処理区分がフリーの場合
                BackColor = gcolBフリー
                lbl処理区分.ForeColor = gcolFフリー
                lbl処理区分.Text = gstrフリー処理
            Case 新規
                '----処理区分が新規の場合
                BackColor = gcolB新規
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF新規
                lbl処理区分.Text = gstr新規処理
            Case 変更
                '----処理区分が変更の場合
                BackColor = gcolB変更
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF変更
                lbl処理区分.Text = gstr変更処理

            Case 削除
                '----処理区分が削除の場合
                BackColor = gcolB削除
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF削除
                lbl処理区分.Text = gstr削除処理
        End Select
        'アクティブコントロールへフォーカスセット
        mconCONTROL.Focus()
    End Sub


    Private Sub subHome_Key_Down(ByVal intTag As Integer)
        Dim intF As Integer
        '-------------------------------------------------------------------------------
        '   機能      : HOMEキーの上押下時
        '   返り値    : なし
        '   機能説明  :
        '   備考      :
        '-------------------------------------------------------------------------------

        intF = mudt項目Data(intTag).mintHome

        '検索画面参照コントロールの入力チェック処理(HOME以外対象)
        If intF = 1 And gintIni検索 = 1 Then            '担当マスタ最初に検索せず新規入力許す
            Exit Sub
        End If

        With gFrmMs_Get
            ' Both condition sets are reset on every call so ranges from an earlier lookup don't
            ' carry over into this one.
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            .mintInMaster = intF                                        '検索マスタ
            .mintInKaisya = gintIni会社                                '会社

            ' The cancel flag is set before the dialog opens so that the Leave fired as focus
            ' leaves the form skips its check.
            mblnChk_Cancel = True                  '*** 20140826 初期表示
            Select Case .mintInMaster

                Case 24
                    ' Master 24 turns on condition 1 with a code range of 0 to 9999999, which fits
                    ' the seven-digit code later shown in the postal field.
                    .mblnInCond1_Flag = True                            '条件使用フラグ
                    .mstrInCond1_Name = ""                              'コード
                    .mlngInCond1_From = 0                               '自
                    .mlngInCond1_To = 9999999                           '至

            End Select

            '---検索条件入力要（コード指定）
            '   入力条件 コード１（自・至）
            '   入力条件 コード２（自・至）
            If .mblnInCond1_Flag = True Then
                ' The form grows to 500 when condition 1 is used and to 525 when both are used;
                ' condition 2 alone doesn't resize it.
                .Height = 500
                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If
            End If

            .ShowDialog()

            '---検索処理にてデータ取得（コード指定）
            '   出力情報 コード１（コード・名称）
            If .mblnOutFlag = True Then
                Select Case .mintInMaster                               '検索マスタより分岐
                    Case 14

                        ' The operator code goes into header slot 8 first, because the startup
                        ' loop in Shown reads that slot, and then subTANTO_Get(True) loads the
                        ' operator.
                        CntHP.mcntHP_NAME(8) = Format(.mlngOutCD, "0")
                        mblnChk_Cancel = False

                        subTANTO_Get(True)                                   '// コードで検索+001
                        '画面項目をキーに設定
                        Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        Call subFkey_Function()                  'Fキー対応
                        txt会社名.Focus()                                 '会社番号起動時セット

                    Case 24
                        ' The returned code is formatted as a postal number, so 1000001 becomes
                        ' "100-0001".
                        txt郵便番号.Text = Format(.mlngOutCD, "000-0000")
                        Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End Select


            Else
                ' When the operator lookup (tag 0) is cancelled, the F-key flags are still pushed
                ' back to the panel.
                If intTag = 0 Then
                    Call subFkey_Function()                  'Fキー対応
                End If
            End If

        End With

    End Sub


    Private Sub txt会社番号_LostFocus(sender As Object, e As EventArgs) Handles txt会社番号.LostFocus
        ' This runs on every LostFocus, including the automatic move away made by the company
        ' box's GotFocus handler.
        Call subtxt会社_LostFocus_sub()
    End Sub

End Class
