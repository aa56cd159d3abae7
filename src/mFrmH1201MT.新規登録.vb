' Builds one new company settings record from the form's text boxes and hands it to the shared
' gobjSystm object for insertion. The record is first cleared, then stamped with the initial staff
' value, then filled field by field in element 0 of mudtSYSTM, but only for fields whose mbln有効
' flag is set. Terminal and program identifiers are added last, and the Boolean from
' gobjSystm.fncシステム_新規 becomes the form's result. The clear must come first, because any field
' whose flag is off keeps whatever the clear left in it.
Partial Public Class mFrmH1201MT
    Inherits System.Windows.Forms.Form

#Region "コントロール定義"
#End Region

#Region "定数宣言"
#End Region

#Region "変数宣言"
#End Region

#Region "メンバー関数"

    '新規登録処理
    Private Function fnc新規登録処理() As Boolean
        ' Holds the postal code with every hyphen removed, so it can be split again at a fixed
        ' position.
        Dim W_NEW_POST As String

        'テーブルクリア
        gobjSystm.subシステム_Clear_All()
        ' Set after the clear so that subシステム_Clear_All cannot overwrite it; the value comes from
        ' the shared glngIni担当者 rather than from the form.
        gobjSystm.mlngTANTO = glngIni担当者

        ' Only element 0 of mudtSYSTM is filled, so the insert call that ends this function works
        ' on that single element.
        With gobjSystm.mudtSYSTM(0)
            .mintKAISYA = mintKaisya            '会社
            ' The pattern used for every field from here on: mbln有効 indices 2 to 40 each map to
            ' one field, and a False flag skips the copy entirely rather than writing a default.
            If mbln有効(2) Then .mstrNM = Trim(txt会社名.Text)                             '名称
            If mbln有効(3) Then
                ' The postal code is normalised to the 3-digit-hyphen-rest form. For example,
                ' "1234567" or "123-4567" both become "123-4567". Input "12" gives an empty second
                ' part and yields "12-".
                W_NEW_POST = txt郵便番号.Text.Replace("-", "")
                txt郵便番号.Text = W_NEW_POST
                txt郵便番号.Text = Mid(W_NEW_POST, 1, 3) & "-" & Mid(W_NEW_POST, 4, 7)
                ' The reformatted text is also written back into the text box, so the user sees
                ' the stored form.
                .mstrZIPCD = Trim(txt郵便番号.Text)                                                 '郵便番号
            End If
            If mbln有効(4) Then .mstrADDR1 = Trim(txt住所1.Text)                           '住所１
            If mbln有効(5) Then .mstrADDR2 = Trim(txt住所2.Text)                           '住所２
            If mbln有効(6) Then .mstrTEL = Trim(txt電話番号.Text)                          '電話番号
            If mbln有効(7) Then .mstrFAX = Trim(txtＦＡＸ.Text)                            'ＦＡＸ
            If mbln有効(8) Then .mstrGENGONM = Trim(txt元号名.Text)                        '元号 
            If mbln有効(9) Then                                                             '暦差
                ' Empty text is stored as 0. Otherwise the trimmed string is converted to an
                ' integer implicitly, and non-numeric text raises a conversion error that this
                ' method does not catch.
                If txt暦差.Text = vbNullString Then
                    .mintHOSEI = 0
                Else
                    .mintHOSEI = Trim(txt暦差.Text)
                End If
            End If
            If mbln有効(10) Then                                                            '締日
                If txt締日.Text = vbNullString Then
                    .mintSIME = 0
                Else
                    .mintSIME = Trim(txt締日.Text)
                End If
            End If
            If mbln有効(11) Then                                                            '期首
                If txt期首.Text = vbNullString Then
                    .mintHAJIME = 0
                Else
                    .mintHAJIME = Trim(txt期首.Text)
                End If
            End If
            If mbln有効(12) Then                                                      '発注連番
                If txt発注連番.Text = vbNullString Then
                    .mintHABAN = 0
                Else
                    .mintHABAN = Trim(txt発注連番.Text)
                End If
            End If
            If mbln有効(13) Then                                                      '仕入連番
                If txt仕入連番.Text = vbNullString Then
                    .mintSNBAN = 0
                Else
                    .mintSNBAN = Trim(txt仕入連番.Text)
                End If
            End If
            If mbln有効(14) Then                                                      'タグ連番
                ' Unlike the neighbouring fields, this test trims first, so a box holding only
                ' spaces counts as empty and stores 0. In the other fields, spaces pass the empty
                ' test and then reach the conversion as an empty string.
                If txtタグ連番.Text.Trim = vbNullString Then
                    .mintTGBAN = 0
                Else
                    .mintTGBAN = Trim(txtタグ連番.Text)
                End If
            End If
            If mbln有効(15) Then                                                      '移動連番
                If txt移動連番.Text = vbNullString Then
                    .mintIDBAN = 0
                Else
                    .mintIDBAN = Trim(txt移動連番.Text)
                End If
            End If
            If mbln有効(16) Then                                                      '売上連番
                If txt売上連番.Text = vbNullString Then
                    .mintUKBAN = 0
                Else
                    .mintUKBAN = Trim(txt売上連番.Text)
                End If
            End If
            If mbln有効(17) Then                                                      '請求連番
                If txt請求連番.Text = vbNullString Then
                    .mintSEIKY = 0
                Else
                    .mintSEIKY = Trim(txt請求連番.Text)
                End If
            End If
            If mbln有効(18) Then                                                      '棚卸連番
                If txt棚卸連番.Text = vbNullString Then
                    .mintTNBAN = 0
                Else
                    .mintTNBAN = Trim(txt棚卸連番.Text)
                End If
            End If
            If mbln有効(19) Then                                                      'ロス破棄連番
                If txtロス破棄.Text = vbNullString Then
                    .mintMCBAN = 0
                Else
                    .mintMCBAN = Trim(txtロス破棄.Text)
                End If
            End If
            ' Typed Decimal zero used as the empty value for the eight price settings.
            Const DP_ZERO As Decimal = 0D
            If mbln有効(20) Then                                                      '価格設定１
                If txt価格設定1.Text = vbNullString Then
                    .mdecPRICE1 = DP_ZERO
                Else
                    ' CInt rounds before the result is widened back to Decimal, so fractions are
                    ' lost. With VB banker's rounding, "12.5" stores 12 and "13.5" stores 14. The
                    ' same applies to every price field below.
                    .mdecPRICE1 = CInt(Trim(txt価格設定1.Text))
                End If
            End If
            If mbln有効(21) Then                                                      '価格設定２
                If txt価格設定2.Text = vbNullString Then
                    .mdecPRICE2 = DP_ZERO
                Else
                    .mdecPRICE2 = CInt(Trim(txt価格設定2.Text))
                End If
            End If
            If mbln有効(22) Then                                                      '価格設定３
                If txt価格設定3.Text = vbNullString Then
                    .mdecPRICE3 = DP_ZERO
                Else
                    .mdecPRICE3 = CInt(Trim(txt価格設定3.Text))
                End If
            End If
            If mbln有効(23) Then                                                      '価格設定４
                If txt価格設定4.Text = vbNullString Then
                    .mdecPRICE4 = DP_ZERO
                Else
                    .mdecPRICE4 = CInt(Trim(txt価格設定4.Text))
                End If
            End If
            If mbln有効(24) Then                                                      '価格設定５
                If txt価格設定5.Text = vbNullString Then
                    .mdecPRICE5 = DP_ZERO
                Else
                    .mdecPRICE5 = CInt(Trim(txt価格設定5.Text))
                End If
            End If
            If mbln有効(25) Then                                                      '価格設定６
                If txt価格設定6.Text = vbNullString Then
                    .mdecPRICE6 = DP_ZERO
                Else
                    .mdecPRICE6 = CInt(Trim(txt価格設定6.Text))
                End If
            End If
            If mbln有効(26) Then                                                      '価格設定７
                If txt価格設定7.Text = vbNullString Then
                    .mdecPRICE7 = DP_ZERO
                Else
                    .mdecPRICE7 = CInt(Trim(txt価格設定7.Text))
                End If
            End If
            If mbln有効(27) Then                                                      '価格設定８
                If txt価格設定8.Text = vbNullString Then
                    .mdecPRICE8 = DP_ZERO
                Else
                    .mdecPRICE8 = CInt(Trim(txt価格設定8.Text))
                End If
            End If
            If mbln有効(28) Then                                                      '自動更新開始時間
                If txt自動更新開始時間.Text = vbNullString Then
                    .mintS_TIME = 0
                Else
                    ' Colons are removed before the implicit integer conversion, so "09:30"
                    ' becomes "0930" and is stored as 930.
                    .mintS_TIME = Replace(Trim(txt自動更新開始時間.Text), ":", "")
                End If
            End If
            If mbln有効(29) Then                                                      'ジャーナル場所
                ' Stored as trimmed text with no empty check, so an empty box stores an empty
                ' string rather than a default.
                .mstrJANALDIR = Trim(txtジャーナル場所.Text)
            End If
            If mbln有効(30) Then                                                      '入力禁止日_仕入
                If txt入力禁止日_仕入.Text = vbNullString Then
                    .mintSIRLOCK = 0
                Else
                    ' Slashes are removed so the year, month and day digits form one integer in
                    ' the same order. Text in any other layout is converted as-is and may fail
                    ' conversion.
                    .mintSIRLOCK = Replace(Trim(txt入力禁止日_仕入.Text), "/", "")
                End If
            End If
            If mbln有効(31) Then                                                      '入力禁止日_売上
                If txt入力禁止日_売上.Text = vbNullString Then
                    .mintURILOCK = 0
                Else
                    ' Same slash removal and conversion as the purchase lock date, kept in a
                    ' separate field for sales.
                    .mintURILOCK = Replace(Trim(txt入力禁止日_売上.Text), "/", "")
                End If
            End If
            If mbln有効(32) Then                                                      '総額表示端数処理
                If txt総額表示端数処理.Text = vbNullString Then
                    .mintHASU = 0
                Else
                    ' Converted implicitly like the other integer fields. Only the empty case is
                    ' mapped to 0; no range is checked here.
                    .mintHASU = Trim(txt総額表示端数処理.Text)
                End If
            End If
            If mbln有効(33) Then                                                      '発注伝票行数
                If txt発注伝票行数.Text = vbNullString Then
                    .mintHADENGYO = 0
                Else
                    ' Each slip line-count field follows the same empty-to-0 rule, with no bounds
                    ' applied before the insert.
                    .mintHADENGYO = Trim(txt発注伝票行数.Text)
                End If
            End If
            If mbln有効(34) Then                                                      '特売売価限度
                If txt特売売価限度.Text = vbNullString Then
                    .mintTOKGENDO = 0
                Else
                    .mintTOKGENDO = Trim(txt特売売価限度.Text)
                End If
            End If
            If mbln有効(35) Then                                                      '仕入伝票行数
                If txt仕入伝票行数.Text = vbNullString Then
                    .mintSIDENGYO = 0
                Else
                    .mintSIDENGYO = Trim(txt仕入伝票行数.Text)
                End If
            End If
            If mbln有効(36) Then                                                      '移動伝票行数
                If txt移動伝票行数.Text = vbNullString Then
                    .mintIDDENGYO = 0
                Else
                    .mintIDDENGYO = Trim(txt移動伝票行数.Text)
                End If
            End If
            If mbln有効(37) Then                                                      '売上伝票行数
                If txt売上伝票行数.Text = vbNullString Then
                    .mintURDENGYO = 0
                Else
                    .mintURDENGYO = Trim(txt売上伝票行数.Text)
                End If
            End If
            If mbln有効(38) Then                                                      '棚卸伝票行数
                If txt棚卸伝票行数.Text = vbNullString Then
                    .mintTADENGYO = 0
                Else
                    .mintTADENGYO = Trim(txt棚卸伝票行数.Text)
                End If
            End If
            If mbln有効(39) Then                                                      '複数税率
                If txt複数税率.Text = vbNullString Then
                    .mintMULTI_TAX = 0
                Else
                    ' Stored as an integer from the text box, with empty mapped to 0, just like
                    ' the flag-style fields above.
                    .mintMULTI_TAX = Trim(txt複数税率.Text)
                End If
            End If
            If mbln有効(40) Then                                                      '法人番号
                If txt法人番号.Text = vbNullString Then
                    .mlngHOUJINNO = 0
                Else
                    ' Uses a Long field, so digit strings too long for a 32-bit integer can still
                    ' convert. Text beyond the Long range raises an overflow error here.
                    .mlngHOUJINNO = Trim(txt法人番号.Text)
                End If
            End If
            ' The terminal and program identifiers are written regardless of any mbln有効 flag, and
            ' after the flagged fields, so the form's inputs never replace them.
            .mintTNMTNO = gintIni端末
            ' After this, the record is passed to fncシステム_新規, whose Boolean becomes this
            ' function's return value. Any conversion error raised above leaves the function
            ' before that call.
            .mstrPGMID = gstrPGMID
        End With

        '新規登録処理
        fnc新規登録処理 = gobjSystm.fncシステム_新規()

    End Function

#End Region

End Class
