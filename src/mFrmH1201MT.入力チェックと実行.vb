' Drives the company-master maintenance form from checking the company number through to running
' the update. When the number box is left, the number is looked up through gobjSystm. An existing
' record is loaded for change or delete, and a missing one is filled with defaults from mudt項目Data
' for a new entry. Each path then sets the function keys and locks the number box. Other routines
' validate the staff code held in CntHP, with an optional password dialog, and look up a postal
' code to fill blank address lines. sub実行処理 confirms the mode, re-reads the record to catch
' concurrent changes, and calls the insert, update or delete function.
Option Strict Off
Option Explicit On

Partial Public Class mFrmH1201MT
    Inherits System.Windows.Forms.Form

    '-- メインコード -----------------------------------------------------------------------
#Region "会社マスタメンテ メインコード"


#End Region

    '-- 変数領域 ---------------------------------------------------------------------------
#Region "定数"
    '処理区分
#End Region

#Region "変数"


    'ファンクションキー使用状態配列

    '現在入力しているコントロール(フォーカス取得の為)


#End Region

    '-- ファンクションキー領域 --------------------------------------------------------------
#Region "ファンクションコード"


#End Region

    '-- ウィンドウ制御領域 -----------------------------------------------------------------
#Region "会社番号 LostFocus処理 メイン処理"

    '-- チェックメイン ----------------------------------------------------------------------
    Private Sub subtxt会社_LostFocus_sub()
        Dim strMessage As String    'メッセージ内容
        Dim intKaisya_Chk As Integer
        strMessage = "　新規登録になります。" & vbCrLf & _
                        "  処理を続行していいいですか？" & vbCrLf & _
                        vbCrLf & _
                        "  はい=続行　いいえ=終了 "


        ' Records the control that has focus when this check runs in the shared mconCONTROL field.
        mconCONTROL = Me.ActiveControl

        '-- 前にもどるボタンを指定した場合 --
        If mblnChk_Cancel = True Or txt会社番号.NnsErrValue = True Then

        Else
            '会社番号が入力されていない
            If txt会社番号.Text = Nothing Then
                ' An empty box gets focus back and raises the error flag without any lookup.
                Me.txt会社番号.Focus()
                mblnERR_On = True
            Else

                ' Only the first five characters are taken, and Option Strict Off converts them to
                ' Integer implicitly, e.g. "0012399" gives "00123", which becomes 123.
                intKaisya_Chk = Mid(txt会社番号.Text, 1, 5) '-- 数値変換

                ' A fresh one-element buffer is created so that element 0 can carry the company
                ' number into fncシステム_get.
                gobjSystm.mudtSYSTM = New clsSYSTM.mclsSYSTM.Data(0) {}

                gobjSystm.mudtSYSTM(0).mintKAISYA = intKaisya_Chk
                ' True means a record exists for this number; otherwise the user is asked whether
                ' to register a new one.
                If gobjSystm.fncシステム_get Then
                    sub会社番号判定_Get(intKaisya_Chk)
                Else

                    ' Button2 (No) is the default, and choosing No runs End, which terminates the
                    ' whole application rather than returning to the form.
                    Select Case MessageBox.Show(strMessage, "確認", _
                                     MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                     MessageBoxDefaultButton.Button2)
                        Case System.Windows.Forms.DialogResult.No
                            End
                        Case System.Windows.Forms.DialogResult.Yes
                    End Select
                    ' Reached only after Yes was chosen.
                    sub会社番号判定_Noget(intKaisya_Chk)
                End If

            End If
        End If
        ' Cleared on every path, so a cancel affects only the one check it was set for.
        mblnChk_Cancel = False
    End Sub
    '-- 会社番号OKの返事 ------------------------------------------------------------------
    Private Sub sub会社番号判定_Get(ByVal intKaisya As Integer)
        ' An existing record is accepted only in free, change or delete mode; in new mode the else
        ' branch rejects it as already registered.
        If mint処理区分 = フリー Or _
            mint処理区分 = 変更 Or _
            mint処理区分 = 削除 Then
            Call subシステム内容表示()
            Me.lbl会社コメント.Text = ""
            ' Free mode turns into change mode once a stored record is found, so the loaded record
            ' is later updated, not inserted.
            If mint処理区分 = フリー Then
                mint処理区分 = 変更
            End If

            Call sub処理区分画面設定()

            ' Fkey is indexed by function key number. subFkey_Function applies the array.
            Fkey(F終了) = True
            Fkey(F中止) = True
            Fkey(Fフリー) = False
            Fkey(F新規) = False
            Fkey(F変更) = True
            Fkey(F削除) = True
            Fkey(F出力) = False
            Fkey(F検索) = False    '検索
            Fkey(F実行) = True    '実行

            Fkey(F担当) = True    '担当
            Fkey(F設定) = True    '設定
            Call subFkey_Function()

            mblnERR_On = False     '正常にチェック完了
            ' Focus moves to the company name and the number box is disabled, so the key cannot
            ' change while editing; mintKaisya keeps it for sub実行処理.
            Me.txt会社名.Focus()
            txt会社番号.Enabled = False
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            mintKaisya = intKaisya

        Else
            ' Format "000" pads the number, e.g. 7 shows as "007".
            lbl会社コメント.Text = Format(intKaisya, "000") & " は登録済みです。"
            MsgBox("すでに会社番号登録済みです。", MsgBoxStyle.OkOnly, "注意")
            mblnERR_On = True   'エラー発生
            ' The box is cleared and refocused so a different number must be entered.
            txt会社番号.Text = ""
            txt会社番号.Focus()


        End If

    End Sub
    '-- 会社番号NGの返事 -------------------------------------------------------------------
    Private Sub sub会社番号判定_Noget(ByVal intKaisya As Integer)
        ' A missing record is accepted only in free or new mode; in change or delete mode it is an
        ' error.
        If mint処理区分 = フリー Or _
            mint処理区分 = 新規 Then

            Me.lbl会社コメント.Text = ""
            mint処理区分 = 新規

            ' Defaults are the mstrNewSet strings of mudt項目Data entries 2 to 40, in field order;
            ' the numeric ones are trimmed and passed through CDec or CInt, so each of those
            ' defaults must be numeric text.
            Me.txt会社名.Text = mudt項目Data(2).mstrNewSet
            Me.txt郵便番号.Text = mudt項目Data(3).mstrNewSet
            Me.txt住所1.Text = mudt項目Data(4).mstrNewSet
            Me.txt住所2.Text = mudt項目Data(5).mstrNewSet
            Me.txt電話番号.Text = mudt項目Data(6).mstrNewSet
            Me.txtＦＡＸ.Text = mudt項目Data(7).mstrNewSet
            Me.txt元号名.Text = mudt項目Data(8).mstrNewSet
            ' "#0" shows at least one digit without padding, e.g. " 12 " becomes "12".
            Me.txt暦差.Text = Format(CDec(Trim(mudt項目Data(9).mstrNewSet)), "#0")
            Me.txt締日.Text = Format(CInt(Trim(mudt項目Data(10).mstrNewSet)), "#0")
            Me.txt期首.Text = Format(CInt(Trim(mudt項目Data(11).mstrNewSet)), "#0")
            Me.txt発注連番.Text = Format(CInt(Trim(mudt項目Data(12).mstrNewSet)), "#######0")
            Me.txt仕入連番.Text = Format(CInt(Trim(mudt項目Data(13).mstrNewSet)), "#######0")
            Me.txtタグ連番.Text = _
                             Format(CInt(Trim(mudt項目Data(14).mstrNewSet)), "#######0")
            Me.txt移動連番.Text = _
                              Format(CInt(Trim(mudt項目Data(15).mstrNewSet)), "#######0")
            Me.txt売上連番.Text = _
                              Format(CInt(Trim(mudt項目Data(16).mstrNewSet)), "#######0")
            Me.txt請求連番.Text = _
                              Format(CInt(Trim(mudt項目Data(17).mstrNewSet)), "#######0")
            Me.txt棚卸連番.Text = _
                              Format(CInt(Trim(mudt項目Data(18).mstrNewSet)), "#######0")
            Me.txtロス破棄.Text = _
                              Format(CDec(Trim(mudt項目Data(19).mstrNewSet)), "#######0")

            Me.txt価格設定1.Text = Format(CInt(Trim(mudt項目Data(20).mstrNewSet)), "######0")
            Me.txt価格設定2.Text = Format(CInt(Trim(mudt項目Data(21).mstrNewSet)), "######0")
            Me.txt価格設定3.Text = Format(CInt(Trim(mudt項目Data(22).mstrNewSet)), "######0")
            Me.txt価格設定4.Text = Format(CInt(Trim(mudt項目Data(23).mstrNewSet)), "######0")
            Me.txt価格設定5.Text = Format(CInt(Trim(mudt項目Data(24).mstrNewSet)), "######0")
            Me.txt価格設定6.Text = Format(CInt(Trim(mudt項目Data(25).mstrNewSet)), "######0")
            Me.txt価格設定7.Text = Format(CInt(Trim(mudt項目Data(26).mstrNewSet)), "######0")
            Me.txt価格設定8.Text = Format(CInt(Trim(mudt項目Data(27).mstrNewSet)), "######0")
            ' "00:00" puts a colon into a four-digit number, e.g. 900 becomes "09:00".
            Me.txt自動更新開始時間.Text = _
                                Format(CInt(Trim(mudt項目Data(28).mstrNewSet)), "00:00")
            Me.txtジャーナル場所.Text = mudt項目Data(29).mstrNewSet
            ' "0000/00/00" splits an eight-digit number with slashes, e.g. 12345678 becomes
            ' "1234/56/78".
            Me.txt入力禁止日_仕入.Text = _
                                Format(CInt(Trim(mudt項目Data(30).mstrNewSet)), "0000/00/00")
            Me.txt入力禁止日_売上.Text = _
                                Format(CInt(Trim(mudt項目Data(31).mstrNewSet)), "0000/00/00")
            Me.txt総額表示端数処理.Text = _
                                Format(CInt(Trim(mudt項目Data(32).mstrNewSet)), "0")
            ' The Integer is assigned straight to Text, and Option Strict Off converts it to its
            ' plain string form, e.g. " 15" gives "15".
            Me.txt発注伝票行数.Text = _
                                CInt(Trim(mudt項目Data(33).mstrNewSet))
            Me.txt特売売価限度.Text = _
                                CInt(Trim(mudt項目Data(34).mstrNewSet))
            Me.txt仕入伝票行数.Text = _
                                CInt(Trim(mudt項目Data(35).mstrNewSet))
            Me.txt移動伝票行数.Text = _
                                CInt(Trim(mudt項目Data(36).mstrNewSet))
            Me.txt売上伝票行数.Text = _
                                CInt(Trim(mudt項目Data(37).mstrNewSet))
            Me.txt棚卸伝票行数.Text = _
                                CInt(Trim(mudt項目Data(38).mstrNewSet))
            Me.txt複数税率.Text = _
                            CInt(Trim(mudt項目Data(39).mstrNewSet))
            Me.txt法人番号.Text = CInt(Trim(mudt項目Data(40).mstrNewSet))


            Call sub処理区分画面設定()

            ' New-record path: only the end and execute keys stay on; cancel, change, delete and
            ' the others are off.
            Fkey(F終了) = True
            Fkey(F中止) = False
            Fkey(Fフリー) = False
            Fkey(F新規) = False
            Fkey(F変更) = False
            Fkey(F削除) = False
            Fkey(F出力) = False
            Fkey(F検索) = False    '検索
            Fkey(F実行) = True    '実行

            Fkey(F担当) = False    '担当
            Fkey(F設定) = False    '設定
            mblnERR_On = False     '正常にチェック完了
            txt会社番号.Enabled = False
            Call subFkey_Function()
            txt会社番号.Focus()
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            ' mintKaisya keeps the number for sub実行処理, as on the existing-record path.
            mintKaisya = intKaisya
        Else
            ' The comment label shows the padded number, and the name box is cleared as well as
            ' the number box.
            lbl会社コメント.Text = Format(intKaisya, "000") & " は未登録です。"
            MsgBox("会社番号は未登録です。", MsgBoxStyle.OkOnly, "注意")
            mblnERR_On = True   'エラー発生
            txt会社番号.Text = ""
            txt会社名.Text = ""
            txt会社番号.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Copies element 0 of gobjSystm.mudtSYSTM, the entry looked up just before, into the text
    ''' boxes, using the same formats as the default path so both paths display values alike.
    ''' </summary>
    Private Sub subシステム内容表示()
        With gobjSystm.mudtSYSTM(0)
            Me.txt会社名.Text = .mstrNM
            Me.txt郵便番号.Text = .mstrZIPCD
            Me.txt住所1.Text = .mstrADDR1
            Me.txt住所2.Text = .mstrADDR2
            Me.txt電話番号.Text = .mstrTEL
            Me.txtＦＡＸ.Text = .mstrFAX
            Me.txt元号名.Text = .mstrGENGONM
            Me.txt暦差.Text = Format(.mintHOSEI, "#0")
            Me.txt締日.Text = Format(.mintSIME, "#0")
            Me.txt期首.Text = Format(.mintHAJIME, "#0")
            Me.txt発注連番.Text = Format(.mintHABAN, "#######0")
            Me.txt仕入連番.Text = Format(.mintSNBAN, "#######0")
            Me.txtタグ連番.Text = _
                             Format(.mintTGBAN, "#######0")
            Me.txt移動連番.Text = _
                              Format(.mintIDBAN, "#######0")
            Me.txt売上連番.Text = _
                              Format(.mintUKBAN, "#######0")
            Me.txt請求連番.Text = _
                              Format(.mintSEIKY, "#######0")
            Me.txt棚卸連番.Text = _
                              Format(.mintTNBAN, "#######0")
            Me.txtロス破棄.Text = _
                              Format(.mintMCBAN, "#######0")

            ' "######0" shows no decimals; Format rounds, e.g. 1234.6 becomes "1235".
            Me.txt価格設定1.Text = Format(.mdecPRICE1, "######0")
            Me.txt価格設定2.Text = Format(.mdecPRICE2, "######0")
            Me.txt価格設定3.Text = Format(.mdecPRICE3, "######0")
            Me.txt価格設定4.Text = Format(.mdecPRICE4, "######0")
            Me.txt価格設定5.Text = Format(.mdecPRICE5, "######0")
            Me.txt価格設定6.Text = Format(.mdecPRICE6, "######0")
            Me.txt価格設定7.Text = Format(.mdecPRICE7, "######0")
            Me.txt価格設定8.Text = Format(.mdecPRICE8, "######0")
            Me.txt自動更新開始時間.Text = _
                                Format(.mintS_TIME, "00:00")

            Me.txtジャーナル場所.Text = .mstrJANALDIR
            Me.txt入力禁止日_仕入.Text = _
                                Format(.mintSIRLOCK, "0000/00/00")
            Me.txt入力禁止日_売上.Text = _
                                Format(.mintURILOCK, "0000/00/00")
            Me.txt総額表示端数処理.Text = _
                                Format(.mintHASU, "0")
            ' Line counts and flags use "0", so zero shows as "0" rather than blank.
            Me.txt発注伝票行数.Text = _
                                Format(.mintHADENGYO, "0")
            Me.txt特売売価限度.Text = _
                                Format(.mintTOKGENDO, "0")
            Me.txt仕入伝票行数.Text = _
                                Format(.mintSIDENGYO, "0")
            Me.txt移動伝票行数.Text = _
                                Format(.mintIDDENGYO, "0")
            Me.txt売上伝票行数.Text = _
                                Format(.mintURDENGYO, "0")
            Me.txt棚卸伝票行数.Text = _
                                Format(.mintTADENGYO, "0")
            Me.txt複数税率.Text = _
                                Format(.mintMULTI_TAX, "0")
            Me.txt法人番号.Text = Format(.mlngHOUJINNO, "0")
        End With

    End Sub

#End Region

    '-- サブルーチン制御領域 ----------------------------------------------------------------
#Region "担当者チェックメイン処理"
    '-- チェックメイン ----------------------------------------------------------------------
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        Dim blnValue As Boolean
        Dim lngTanto As Long

        ' The error flag is raised first and cleared only in subTANTO_OK, so cancel, an unknown
        ' code and a wrong password all leave it set.
        mblnERR_On = True   'エラー発生

        '-- 前にもどるボタンを指定した場合 --
        If mblnChk_Cancel = True Then

        Else
            ' The staff code comes from slot 8 of CntHP.mcntHP_NAME; slot 9 receives the staff
            ' name or the not-registered text.
            lngTanto = CntHP.mcntHP_NAME(8) '-- 数値整変換

            ' The lookup uses the company from gintIni会社, not the number typed on this form.
            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTanto
            blnValue = gobjTanto.fncTANTO_Check()
            '-- サブルーチン --
            If blnValue = True Then
                ' With blnCheck False the password step is skipped entirely.
                If blnCheck = False Then
                    Call subTANTO_OK(lngTanto)
                Else

                    '// パスワードがない場合
                    If (gobjTanto.mintPassWord = 0) Then
                        Call subTANTO_OK(lngTanto)
                    Else
                        ' A stored password of 0 means none was set; otherwise the modal dialog's
                        ' value must equal the stored one.
                        gobjPassWord.ShowDialog()
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            Call subTANTO_OK(lngTanto)
                        Else
                            MsgBox("パスワードが違います。担当者入力できません")
                            mblnERR_On = True   'エラー発生
                            Call subHome_Key_Down(0)
                        End If
                    End If
                End If
            Else        '-- 存在しない場合 --
                CntHP.mcntHP_NAME(9) = "担当者未登録"
                mblnERR_On = True   'エラー発生
            End If
        End If
        ' The display is refreshed on every path so that the text in slot 9 is shown.
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)

        ' Writes the converted code back, so "007" is shown as "7".
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "0")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name

        ' The accepted staff code and level become global for the rest of the program.
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel

        mblnERR_On = False     '正常にチェック完了
        ' While the number box is still enabled it gets focus; otherwise focus moves forward to
        ' the next tab-stop control after it, wrapping at the end.
        If txt会社番号.Enabled = True Then
            txt会社番号.Focus()
        Else
            Me.SelectNextControl(txt会社番号, True, True, True, True)
        End If
        Call sub画面項目セット処理()
    End Sub

#End Region

#Region "郵便番号取得処理"

    Private Sub subZIPMF_Get()
        Dim intZipNo As Integer
        Dim blnValue As Boolean


        intZipNo = 0
        ' The flag starts cleared and is set only when the lookup fails.
        mblnERR_On = False     '正常にチェック完了

        ' A blank box or a lone "-" is written back as 0, and code 0 is looked up.
        If txt郵便番号.Text = "" Or Trim(txt郵便番号.Text) = "-" Then
            txt郵便番号.Text = 0
        Else
            ' The hyphen is removed before the implicit conversion, e.g. "123-4567" becomes
            ' 1234567.
            intZipNo = Replace(Trim(txt郵便番号.Text), "-", "") '-- 数値変換
        End If

        ' A fresh one-element buffer carries the code into fnc郵便番号_get.
        gobjZipmf.mudtZIPMF = New clsZIPMF.mclsZIPMF.Data(0) {}

        gobjZipmf.mudtZIPMF(0).mintCD = intZipNo
        blnValue = gobjZipmf.fnc郵便番号_get

        '-- サブルーチン --
        If blnValue = True Then
            ' Address lines are filled only when address 1 is blank, so a typed address is kept;
            ' when filled, address 2 is replaced too.
            If Trim(txt住所1.Text) = "" Then
                txt住所1.Text = gobjZipmf.mudtZIPMF(0).mstrNM1
                txt住所2.Text = gobjZipmf.mudtZIPMF(0).mstrNM2
            End If

        Else        '-- 存在しない場合 --
            MsgBox("入力された郵便番号は存在しません。")
            mblnERR_On = True   'エラー発生
        End If
    End Sub

#End Region

    '-- ウィンドウ制御領域 -----------------------------------------------------------------
#Region "実行処理選択 Case処理"
    '-- 実行 -------------------------------------------------------------------------------
    Private Sub sub実行処理()
        Dim strMessage As String 'メッセージ内容
        Dim blnValue As Boolean     '処理完了状態
        Dim blnEXISTS As Boolean    '存在確認
        strMessage = ""

        ' When gblnIni実行chk is False no confirmation is asked and the update runs straight away.
        If gblnIni実行chk = False Then

        Else
            If mint処理区分 = 新規 Then
                strMessage = "　新規登録処理　を実行してもいいですか？　"
            ElseIf mint処理区分 = 変更 Then
                strMessage = "　変更登録処理　を実行してもいいですか？　"
            ElseIf mint処理区分 = 削除 Then
                strMessage = "　削除処理　を実行してもいいですか？　"
            End If

            Select Case MessageBox.Show(strMessage, "確認", _
                             MessageBoxButtons.YesNo)
                Case System.Windows.Forms.DialogResult.No
                    Exit Sub
                Case System.Windows.Forms.DialogResult.Yes
            End Select
        End If

        ' Reuses the buffer created during the number check and re-reads the record under the
        ' number fixed then. This way, a change by another user since loading is caught before
        ' writing.
        gobjSystm.mudtSYSTM(0).mintKAISYA = mintKaisya

        blnEXISTS = gobjSystm.fncシステム_get

        If mint処理区分 = 新規 Then

            ' New mode stops if the number now exists.
            If blnEXISTS = True Then
                MsgBox("すでに登録されています。" & vbCrLf & vbCrLf & _
                       "メンテナンス中に他で登録されたと思われます。", MsgBoxStyle.OkOnly, "警告")
                blnValue = False
            Else
                blnValue = fnc新規登録処理()
            End If

        Else

            ' Every mode other than new requires the record to still exist; any mode that is not
            ' change falls through to the delete function.
            If blnEXISTS = False Then
                MsgBox("まだ登録されていません。" & vbCrLf & vbCrLf & _
                       "メンテナンス中に他で削除されたと思われます。", MsgBoxStyle.OkOnly, "警告")
                blnValue = False
            Else

                If mint処理区分 = 変更 Then
                    blnValue = fnc変更処理()
                Else
                    blnValue = fnc削除処理()
                End If
            End If
        End If

        ' On success, the status text names the number and the action for the current mode and is
        ' then shown through CntFP.
        If blnValue = True Then
            If mint処理区分 = 新規 Then
                CntFP.mcntFPstrMsg = "会社番号 : " & mintKaisya & " を新規登録しました。"

            ElseIf mint処理区分 = 変更 Then
                CntFP.mcntFPstrMsg = "会社番号 : " & mintKaisya & " を変更登録しました。"

            ElseIf mint処理区分 = 削除 Then
                CntFP.mcntFPstrMsg = "会社番号 : " & mintKaisya & " を削除しました。"

            End If

            CntFP.cntsubFP_Disp(5)
        Else
            ' A single message covers a failure of any mode.
            MsgBox("会社番号 : " & mintKaisya & " の登録(削除)に失敗しました。")
        End If

        End

        Call sub画面初期化()

    End Sub

#End Region

End Class
