' Lays out the company settings entry screen at run time from a per-field settings table, deciding
' for each field whether its label and text box are shown, where they sit, their Tab order and
' whether the field counts as active. subTextProp walks mudt項目Data from index 1 to mintMax_項目. For
' each index it hides the matching label and box and clears the two active flags. It then shows
' and positions them only if the record's level passes the terminal-or-staff level check. The
' flags are written both to gobjSystm.mbln有効 and to the form's own mbln有効, and sub最後のテキスト, called
' after the loop, reads the form's flags together with cntTextBox to find the highest TabIndex
' among usable boxes, so it depends on every flag and TabIndex having been set first.
Partial Public Class mFrmH1201MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each index of mudt項目Data is tied to one fixed label and text box pair through the Select
    ''' Case below, so the record at index n always drives the same controls. An index above 40
    ''' matches no case and changes nothing. A field whose index is above mintMax_項目 is never
    ''' visited and keeps whatever Visible, position and flag state it had before this call.
    ''' </summary>
    Private Sub subTextProp()

        ' Loop index shared by the settings table, both flag arrays and the Select Case, so one
        ' value picks the record, the flag slot and the controls together.
        Dim intCount As Integer

        ' Indexing is 1-based, so mudt項目Data, both mbln有効 arrays and cntTextBox must each accept
        ' every index from 1 up to mintMax_項目.
        For intCount = 1 To mintMax_項目

            ' Inside this block .mstrName is the label caption and .mintLine the Top shared by the
            ' whole row. .mintPos1, .mintPos2 and .mintPos3 give the Left of the label, the box
            ' and an optional comment label. .mintIndex becomes the TabIndex, and .mintTabStop is
            ' read as nonzero for true.
            With mudt項目Data(intCount)

                'リスト生成
                Select Case intCount

                    ' Unlike every other case, this field has no level check, so its label and box
                    ' are made visible and its flags end up True on every call whatever mintLevel
                    ' holds.
                    Case 1                    '-> 会社番号

                        'デフォルト設定
                        gobjSystm.mbln有効(intCount) = False

                        ' The flags are cleared here and set to True at the end of the same case
                        ' with nothing in between that can skip, so after this case both arrays
                        ' hold True for index 1.
                        mbln有効(intCount) = False

                        Me.lbl会社番号.Visible = True
                        Me.lbl会社番号.Text = .mstrName                                         '"会社番号"
                        Me.lbl会社番号.Top = .mintLine
                        Me.lbl会社番号.Left = .mintPos1
                        Me.txt会社番号.Visible = True
                        Me.txt会社番号.Top = .mintLine
                        Me.txt会社番号.Left = .mintPos2
                        ' The comment label shares the number box's row and sits at the third
                        ' position; its Visible property is not touched in this method, so it
                        ' keeps the state set elsewhere.
                        Me.lbl会社コメント.Top = .mintLine
                        Me.lbl会社コメント.Left = .mintPos3
                        Me.txt会社番号.TabIndex = .mintIndex                                    '入力順序
                        ' Worked through: with mintTabStop = 1 this sets TabStop True, but the
                        ' following assignment overwrites it, so the number box ends with TabStop
                        ' False for any mintTabStop value. Its TabIndex is still taken from the
                        ' table and still counts in sub最後のテキスト.
                        Me.txt会社番号.TabStop = (.mintTabStop <> 0)                            'TABストップ
                        Me.txt会社番号.TabStop = False                                          '拡張キー制御

                        'デフォルト設定
                        gobjSystm.mbln有効(intCount) = True

                        mbln有効(intCount) = True

                    ' From here on each case follows one pattern: hide the pair and clear both
                    ' flags first, then skip or reveal. A field that fails either test therefore
                    ' ends this call hidden and inactive even if it was visible before.
                    Case 2                    '-> 会社名
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl会社名.Visible = False
                        Me.txt会社名.Visible = False
                        ' Clearing before the level test means a hidden field never keeps an
                        ' active flag from before this call, which keeps sub最後のテキスト from choosing
                        ' a box the user cannot see.
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        ' A level of zero or below moves straight to the next index and leaves the
                        ' field hidden. For example, mintLevel = 0 stops here even when both
                        ' configured levels are also 0, although 0 >= 0 would otherwise pass the
                        ' test below.
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        ' The field is shown when its level reaches at least one of the two
                        ' configured levels. Example: mintLevel 3 with gintIni端末Level 5 and
                        ' gintIni担当Level 2 passes because 3 >= 2; with levels 5 and 4 it fails,
                        ' and the pair stays hidden with both flags cleared.
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl会社名.Visible = True
                            Me.lbl会社名.Text = .mstrName                                   '"会社名"
                            Me.lbl会社名.Top = .mintLine
                            Me.lbl会社名.Left = .mintPos1
                            Me.txt会社名.Visible = True
                            Me.txt会社名.Top = .mintLine
                            Me.txt会社名.Left = .mintPos2
                            ' TabIndex comes straight from the record, so the Tab order across the
                            ' screen follows the numbers in the table, not the order of these
                            ' cases.
                            Me.txt会社名.TabIndex = .mintIndex                              '入力順序
                            ' A mintTabStop of 0 gives False and any other number gives True. A
                            ' box with TabStop False is skipped when tabbing, but its TabIndex can
                            ' still be chosen as the last field by sub最後のテキスト.
                            Me.txt会社名.TabStop = (.mintTabStop <> 0)                      'TABストップ
                            ' Both flag arrays are set together so the shared object and this form
                            ' agree on which fields are active; sub最後のテキスト reads only the form's
                            ' copy.
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' Same gate as the other optional fields; the one extra step in this case is
                    ' the character list given to the 郵便番号 box.
                    Case 3                    '-> 郵便番号
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl郵便番号.Visible = False
                        Me.txt郵便番号.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        ' Or here is the non-short-circuit operator, but both sides are plain
                        ' integer comparisons, so evaluating both has no other effect.
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl郵便番号.Visible = True
                            Me.txt郵便番号.Visible = True
                            Me.lbl郵便番号.Text = .mstrName                                 '"郵便番号"
                            Me.lbl郵便番号.Top = .mintLine
                            Me.txt郵便番号.Top = .mintLine
                            Me.lbl郵便番号.Left = .mintPos1
                            Me.txt郵便番号.Left = .mintPos2
                            Me.txt郵便番号.TabIndex = .mintIndex                            '入力順序
                            Me.txt郵便番号.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            ' NnsOnlyChar receives the digits and the hyphen. It is assigned only
                            ' when the field passes the level check, so a hidden 郵便番号 box keeps
                            ' whatever value that property had before.
                            Me.txt郵便番号.NnsOnlyChar = "0123456789-"
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 住所1 row: label at mintPos1 and box at mintPos2 on the row given by mintLine;
                    ' no comment label belongs to this row, so mintPos3 is not read.
                    Case 4                    '-> 住所１
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl住所1.Visible = False
                        Me.txt住所1.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        ' As in every gated case, returning early here leaves the Top, Left and
                        ' TabIndex of the hidden controls unchanged from before the call.
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl住所1.Visible = True
                            Me.txt住所1.Visible = True
                            Me.lbl住所1.Text = .mstrName                                    '"住所１"
                            Me.lbl住所1.Top = .mintLine
                            Me.txt住所1.Top = .mintLine
                            Me.lbl住所1.Left = .mintPos1
                            Me.txt住所1.Left = .mintPos2
                            Me.txt住所1.TabIndex = .mintIndex                               '入力順序
                            Me.txt住所1.TabStop = (.mintTabStop <> 0)                       'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 住所2 has its own record and level, so the table can show it without 住所1 or
                    ' the other way round.
                    Case 5                    '-> 住所２
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl住所2.Visible = False
                        Me.txt住所2.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        ' If the table gives 住所1 and 住所2 the same mintLine, both rows are placed
                        ' at the same Top; nothing here checks for overlapping positions.
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl住所2.Visible = True
                            Me.txt住所2.Visible = True
                            Me.lbl住所2.Text = .mstrName                                    '"会社住所２"
                            Me.lbl住所2.Top = .mintLine
                            Me.txt住所2.Top = .mintLine
                            Me.lbl住所2.Left = .mintPos1
                            Me.txt住所2.Left = .mintPos2
                            Me.txt住所2.TabIndex = .mintIndex                               '入力番号
                            Me.txt住所2.TabStop = (.mintTabStop <> 0)                       'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 電話番号 uses the plain pattern; unlike 郵便番号, no NnsOnlyChar list is assigned to
                    ' this box here.
                    Case 6                    '-> 電話番号
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl電話番号.Visible = False
                        Me.txt電話番号.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl電話番号.Visible = True
                            Me.txt電話番号.Visible = True
                            Me.lbl電話番号.Text = .mstrName                                    '"会社電話番号"
                            Me.lbl電話番号.Top = .mintLine
                            Me.txt電話番号.Top = .mintLine
                            Me.lbl電話番号.Left = .mintPos1
                            Me.txt電話番号.Left = .mintPos2
                            Me.txt電話番号.TabIndex = .mintIndex                            '入力番号
                            Me.txt電話番号.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' ＦＡＸ follows the same hide, check and reveal steps as 電話番号, driven by its own
                    ' table record.
                    Case 7                    '-> ＦＡＸ番号
                        'デフォルト設定(見えないようにしておく)
                        Me.lblＦＡＸ.Visible = False
                        Me.txtＦＡＸ.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lblＦＡＸ.Visible = True
                            Me.txtＦＡＸ.Visible = True
                            Me.lblＦＡＸ.Text = .mstrName                                    '"会社ＦＡＸ番号"
                            Me.lblＦＡＸ.Top = .mintLine
                            Me.txtＦＡＸ.Top = .mintLine
                            Me.lblＦＡＸ.Left = .mintPos1
                            Me.txtＦＡＸ.Left = .mintPos2
                            Me.txtＦＡＸ.TabIndex = .mintIndex                               '入力番号
                            Me.txtＦＡＸ.TabStop = (.mintTabStop <> 0)                       'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 元号名: the caption comes from .mstrName, so the label shows whatever text the
                    ' table holds rather than a fixed string.
                    Case 8                    '-> 元号名
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl元号名.Visible = False
                        Me.txt元号名.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        ' Passing this test is the only way the 元号名 flags become True; otherwise
                        ' they keep the cleared value set above.
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl元号名.Visible = True
                            Me.txt元号名.Visible = True
                            Me.lbl元号名.Text = .mstrName                                   '"元号名"
                            Me.lbl元号名.Top = .mintLine
                            Me.txt元号名.Top = .mintLine
                            Me.lbl元号名.Left = .mintPos1
                            Me.txt元号名.Left = .mintPos2
                            Me.txt元号名.TabIndex = .mintIndex                              '入力番号
                            Me.txt元号名.TabStop = (.mintTabStop <> 0)                      'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 暦差 is gated and positioned independently of 元号名, so the two can appear apart
                    ' if their levels differ.
                    Case 9                    '-> 暦差
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl暦差.Visible = False
                        Me.txt暦差.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl暦差.Visible = True
                            Me.txt暦差.Visible = True
                            Me.lbl暦差.Text = .mstrName                                    '"暦差"
                            Me.lbl暦差.Top = .mintLine
                            Me.txt暦差.Top = .mintLine
                            Me.lbl暦差.Left = .mintPos1
                            Me.txt暦差.Left = .mintPos2
                            Me.txt暦差.TabIndex = .mintIndex                                '入力番号
                            Me.txt暦差.TabStop = (.mintTabStop <> 0)                        'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 締日 row; only layout, Tab order and the active flags are set here, no value
                    ' or input rule.
                    Case 10                   '-> 締日
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl締日.Visible = False
                        Me.txt締日.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl締日.Visible = True
                            Me.txt締日.Visible = True
                            Me.lbl締日.Text = .mstrName
                            Me.lbl締日.Top = .mintLine
                            Me.txt締日.Top = .mintLine
                            Me.lbl締日.Left = .mintPos1
                            Me.txt締日.Left = .mintPos2
                            Me.txt締日.TabIndex = .mintIndex                            '入力番号
                            Me.txt締日.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 期首 row, handled with the plain pattern and its own level from the table.
                    Case 11                   '-> 期首
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl期首.Visible = False
                        Me.txt期首.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl期首.Visible = True
                            Me.txt期首.Visible = True
                            Me.lbl期首.Text = .mstrName
                            Me.lbl期首.Top = .mintLine
                            Me.txt期首.Top = .mintLine
                            Me.lbl期首.Left = .mintPos1
                            Me.txt期首.Left = .mintPos2
                            Me.txt期首.TabIndex = .mintIndex                            '入力番号
                            Me.txt期首.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' Cases 12 to 19 (発注連番 through ロス破棄) all use the plain pattern; each has its
                    ' own level, so any subset of them can appear on screen.
                    Case 12                   '-> 発注連番
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl発注連番.Visible = False
                        Me.txt発注連番.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        ' A record whose level is positive but below both configured levels
                        ' reaches this test and fails, so the field stays hidden with both flags
                        ' cleared rather than being skipped by the check above.
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl発注連番.Visible = True
                            Me.txt発注連番.Visible = True
                            Me.lbl発注連番.Text = .mstrName
                            Me.lbl発注連番.Top = .mintLine
                            Me.txt発注連番.Top = .mintLine
                            Me.lbl発注連番.Left = .mintPos1
                            Me.txt発注連番.Left = .mintPos2
                            Me.txt発注連番.TabIndex = .mintIndex                            '入力番号
                            Me.txt発注連番.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 仕入連番 row with the plain pattern; it does not depend on whether 発注連番 was
                    ' shown.
                    Case 13                   '-> 仕入連番
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl仕入連番.Visible = False
                        Me.txt仕入連番.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl仕入連番.Visible = True
                            Me.txt仕入連番.Visible = True
                            Me.lbl仕入連番.Text = .mstrName
                            Me.lbl仕入連番.Top = .mintLine
                            Me.txt仕入連番.Top = .mintLine
                            Me.lbl仕入連番.Left = .mintPos1
                            Me.txt仕入連番.Left = .mintPos2
                            Me.txt仕入連番.TabIndex = .mintIndex                            '入力番号
                            Me.txt仕入連番.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' タグ連番 row; its TabIndex and TabStop come only from its own record.
                    Case 14                   '-> タグ連番
                        'デフォルト設定(見えないようにしておく)
                        Me.lblタグ連番.Visible = False
                        Me.txtタグ連番.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lblタグ連番.Visible = True
                            Me.txtタグ連番.Visible = True
                            Me.lblタグ連番.Text = .mstrName
                            Me.lblタグ連番.Top = .mintLine
                            Me.txtタグ連番.Top = .mintLine
                            Me.lblタグ連番.Left = .mintPos1
                            Me.txtタグ連番.Left = .mintPos2
                            Me.txtタグ連番.TabIndex = .mintIndex                            '入力番号
                            Me.txtタグ連番.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 移動連番 row with the plain pattern.
                    Case 15                   '-> 移動連番
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl移動連番.Visible = False
                        Me.txt移動連番.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl移動連番.Visible = True
                            Me.txt移動連番.Visible = True
                            Me.lbl移動連番.Text = .mstrName
                            Me.lbl移動連番.Top = .mintLine
                            Me.txt移動連番.Top = .mintLine
                            Me.lbl移動連番.Left = .mintPos1
                            Me.txt移動連番.Left = .mintPos2
                            Me.txt移動連番.TabIndex = .mintIndex                            '入力番号
                            Me.txt移動連番.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If


                    ' 売上連番 row with the plain pattern.
                    Case 16                   '-> 売上連番
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl売上連番.Visible = False
                        Me.txt売上連番.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl売上連番.Visible = True
                            Me.txt売上連番.Visible = True
                            Me.lbl売上連番.Text = .mstrName
                            Me.lbl売上連番.Top = .mintLine
                            Me.txt売上連番.Top = .mintLine
                            Me.lbl売上連番.Left = .mintPos1
                            Me.txt売上連番.Left = .mintPos2
                            Me.txt売上連番.TabIndex = .mintIndex                            '入力番号
                            Me.txt売上連番.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 請求連番 row with the plain pattern.
                    Case 17                   '-> 請求連番
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl請求連番.Visible = False
                        Me.txt請求連番.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl請求連番.Visible = True
                            Me.txt請求連番.Visible = True
                            Me.lbl請求連番.Text = .mstrName
                            Me.lbl請求連番.Top = .mintLine
                            Me.txt請求連番.Top = .mintLine
                            Me.lbl請求連番.Left = .mintPos1
                            Me.txt請求連番.Left = .mintPos2
                            Me.txt請求連番.TabIndex = .mintIndex                            '入力番号
                            Me.txt請求連番.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 棚卸連番 row with the plain pattern.
                    Case 18                   '-> 棚卸連番
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl棚卸連番.Visible = False
                        Me.txt棚卸連番.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl棚卸連番.Visible = True
                            Me.txt棚卸連番.Visible = True
                            Me.lbl棚卸連番.Text = .mstrName
                            Me.lbl棚卸連番.Top = .mintLine
                            Me.txt棚卸連番.Top = .mintLine
                            Me.lbl棚卸連番.Left = .mintPos1
                            Me.txt棚卸連番.Left = .mintPos2
                            Me.txt棚卸連番.TabIndex = .mintIndex                            '入力番号
                            Me.txt棚卸連番.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' ロス破棄 row, the last of the plain-pattern group before the 価格設定 rows.
                    Case 19                   '-> ロス破棄
                        'デフォルト設定(見えないようにしておく)
                        Me.lblロス破棄.Visible = False
                        Me.txtロス破棄.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lblロス破棄.Visible = True
                            Me.txtロス破棄.Visible = True
                            Me.lblロス破棄.Text = .mstrName
                            Me.lblロス破棄.Top = .mintLine
                            Me.txtロス破棄.Top = .mintLine
                            Me.lblロス破棄.Left = .mintPos1
                            Me.txtロス破棄.Left = .mintPos2
                            Me.txtロス破棄.TabIndex = .mintIndex                            '入力番号
                            Me.txtロス破棄.TabStop = (.mintTabStop <> 0)                    'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' Cases 20 to 27 add one step to the pattern: the 価格設定 box is disabled before
                    ' the level check, and nothing in this method enables it again, so even a
                    ' shown box leaves this call disabled.
                    Case 20                   '-> 価格設定１
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl価格設定1.Visible = False
                        Me.txt価格設定1.Visible = False
                        ' sub最後のテキスト skips any cntTextBox entry whose Enabled is False, so a
                        ' disabled box cannot be chosen as the last field even when its active
                        ' flag is True.
                        Me.txt価格設定1.Enabled = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        ' Visible and Enabled are separate here: passing the check makes the box
                        ' visible and sets its flags, but it stays disabled as set above.
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl価格設定1.Visible = True
                            Me.txt価格設定1.Visible = True
                            Me.lbl価格設定1.Text = .mstrName
                            Me.lbl価格設定1.Top = .mintLine
                            Me.txt価格設定1.Top = .mintLine
                            Me.lbl価格設定1.Left = .mintPos1
                            Me.txt価格設定1.Left = .mintPos2
                            Me.txt価格設定1.TabIndex = .mintIndex                           '入力番号
                            Me.txt価格設定1.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 価格設定2: same disable-then-gate steps as 価格設定1.
                    Case 21                   '-> 価格設定２
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl価格設定2.Visible = False
                        Me.txt価格設定2.Visible = False
                        Me.txt価格設定2.Enabled = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl価格設定2.Visible = True
                            Me.txt価格設定2.Visible = True
                            Me.lbl価格設定2.Text = .mstrName
                            Me.lbl価格設定2.Top = .mintLine
                            Me.txt価格設定2.Top = .mintLine
                            Me.lbl価格設定2.Left = .mintPos1
                            Me.txt価格設定2.Left = .mintPos2
                            Me.txt価格設定2.TabIndex = .mintIndex                           '入力番号
                            Me.txt価格設定2.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 価格設定3: same disable-then-gate steps as 価格設定1.
                    Case 22                   '-> 価格設定３
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl価格設定3.Visible = False
                        Me.txt価格設定3.Visible = False
                        Me.txt価格設定3.Enabled = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl価格設定3.Visible = True
                            Me.txt価格設定3.Visible = True
                            Me.lbl価格設定3.Text = .mstrName
                            Me.lbl価格設定3.Top = .mintLine
                            Me.txt価格設定3.Top = .mintLine
                            Me.lbl価格設定3.Left = .mintPos1
                            Me.txt価格設定3.Left = .mintPos2
                            Me.txt価格設定3.TabIndex = .mintIndex                           '入力番号
                            Me.txt価格設定3.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 価格設定4: same disable-then-gate steps as 価格設定1.
                    Case 23                  '-> 価格設定４
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl価格設定4.Visible = False
                        Me.txt価格設定4.Visible = False
                        Me.txt価格設定4.Enabled = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl価格設定4.Visible = True
                            Me.txt価格設定4.Visible = True
                            Me.lbl価格設定4.Text = .mstrName
                            Me.lbl価格設定4.Top = .mintLine
                            Me.txt価格設定4.Top = .mintLine
                            Me.lbl価格設定4.Left = .mintPos1
                            Me.txt価格設定4.Left = .mintPos2
                            Me.txt価格設定4.TabIndex = .mintIndex                           '入力番号
                            Me.txt価格設定4.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 価格設定5: same disable-then-gate steps as 価格設定1.
                    Case 24                  '-> 価格設定５
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl価格設定5.Visible = False
                        Me.txt価格設定5.Visible = False
                        Me.txt価格設定5.Enabled = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl価格設定5.Visible = True
                            Me.txt価格設定5.Visible = True
                            Me.lbl価格設定5.Text = .mstrName
                            Me.lbl価格設定5.Top = .mintLine
                            Me.txt価格設定5.Top = .mintLine
                            Me.lbl価格設定5.Left = .mintPos1
                            Me.txt価格設定5.Left = .mintPos2
                            Me.txt価格設定5.TabIndex = .mintIndex                           '入力番号
                            Me.txt価格設定5.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 価格設定6: same disable-then-gate steps as 価格設定1.
                    Case 25                  '-> 価格設定６
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl価格設定6.Visible = False
                        Me.txt価格設定6.Visible = False
                        Me.txt価格設定6.Enabled = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl価格設定6.Visible = True
                            Me.txt価格設定6.Visible = True
                            Me.lbl価格設定6.Text = .mstrName
                            Me.lbl価格設定6.Top = .mintLine
                            Me.txt価格設定6.Top = .mintLine
                            Me.lbl価格設定6.Left = .mintPos1
                            Me.txt価格設定6.Left = .mintPos2
                            Me.txt価格設定6.TabIndex = .mintIndex                           '入力番号
                            Me.txt価格設定6.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 価格設定7: same disable-then-gate steps as 価格設定1.
                    Case 26                  '-> 価格設定７
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl価格設定7.Visible = False
                        Me.txt価格設定7.Visible = False
                        Me.txt価格設定7.Enabled = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl価格設定7.Visible = True
                            Me.txt価格設定7.Visible = True
                            Me.lbl価格設定7.Text = .mstrName
                            Me.lbl価格設定7.Top = .mintLine
                            Me.txt価格設定7.Top = .mintLine
                            Me.lbl価格設定7.Left = .mintPos1
                            Me.txt価格設定7.Left = .mintPos2
                            Me.txt価格設定7.TabIndex = .mintIndex                           '入力番号
                            Me.txt価格設定7.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 価格設定8, the last of the rows that are disabled here.
                    Case 27                  '-> 価格設定８
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl価格設定8.Visible = False
                        Me.txt価格設定8.Visible = False
                        Me.txt価格設定8.Enabled = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl価格設定8.Visible = True
                            Me.txt価格設定8.Visible = True
                            Me.lbl価格設定8.Text = .mstrName
                            Me.lbl価格設定8.Top = .mintLine
                            Me.txt価格設定8.Top = .mintLine
                            Me.lbl価格設定8.Left = .mintPos1
                            Me.txt価格設定8.Left = .mintPos2
                            Me.txt価格設定8.TabIndex = .mintIndex                           '入力番号
                            Me.txt価格設定8.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 自動更新開始時間 returns to the plain pattern: its Enabled state is not changed in
                    ' this method.
                    Case 28                  '-> 自動更新開始時間
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl自動更新開始時間.Visible = False
                        Me.txt自動更新開始時間.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl自動更新開始時間.Visible = True
                            Me.txt自動更新開始時間.Visible = True
                            Me.lbl自動更新開始時間.Text = .mstrName
                            Me.lbl自動更新開始時間.Top = .mintLine
                            Me.txt自動更新開始時間.Top = .mintLine
                            Me.lbl自動更新開始時間.Left = .mintPos1
                            Me.txt自動更新開始時間.Left = .mintPos2
                            Me.txt自動更新開始時間.TabIndex = .mintIndex                           '入力番号
                            Me.txt自動更新開始時間.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' ジャーナル場所 row with the plain pattern.
                    Case 29                  '-> ジャーナル場所
                        'デフォルト設定(見えないようにしておく)
                        Me.lblジャーナル場所.Visible = False
                        Me.txtジャーナル場所.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lblジャーナル場所.Visible = True
                            Me.txtジャーナル場所.Visible = True
                            Me.lblジャーナル場所.Text = .mstrName
                            Me.lblジャーナル場所.Top = .mintLine
                            Me.txtジャーナル場所.Top = .mintLine
                            Me.lblジャーナル場所.Left = .mintPos1
                            Me.txtジャーナル場所.Left = .mintPos2
                            Me.txtジャーナル場所.TabIndex = .mintIndex                           '入力番号
                            Me.txtジャーナル場所.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 入力禁止日_仕入 and 入力禁止日_売上 each have their own record, so either can be shown
                    ' alone.
                    Case 30                  '-> 入力禁止日_仕入
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl入力禁止日_仕入.Visible = False
                        Me.txt入力禁止日_仕入.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl入力禁止日_仕入.Visible = True
                            Me.txt入力禁止日_仕入.Visible = True
                            Me.lbl入力禁止日_仕入.Text = .mstrName
                            Me.lbl入力禁止日_仕入.Top = .mintLine
                            Me.txt入力禁止日_仕入.Top = .mintLine
                            Me.lbl入力禁止日_仕入.Left = .mintPos1
                            Me.txt入力禁止日_仕入.Left = .mintPos2
                            Me.txt入力禁止日_仕入.TabIndex = .mintIndex                           '入力番号
                            Me.txt入力禁止日_仕入.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 入力禁止日_売上 row with the plain pattern.
                    Case 31                  '-> 入力禁止日_売上
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl入力禁止日_売上.Visible = False
                        Me.txt入力禁止日_売上.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl入力禁止日_売上.Visible = True
                            Me.txt入力禁止日_売上.Visible = True
                            Me.lbl入力禁止日_売上.Text = .mstrName
                            Me.lbl入力禁止日_売上.Top = .mintLine
                            Me.txt入力禁止日_売上.Top = .mintLine
                            Me.lbl入力禁止日_売上.Left = .mintPos1
                            Me.txt入力禁止日_売上.Left = .mintPos2
                            Me.txt入力禁止日_売上.TabIndex = .mintIndex                           '入力番号
                            Me.txt入力禁止日_売上.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' Like case 1, this row has a third control, a comment label at mintPos3.
                    ' Unlike case 1, the label here is hidden and shown together with the pair.
                    Case 32                  '-> 総額表示端数処理
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl総額表示端数処理.Visible = False
                        Me.txt総額表示端数処理.Visible = False
                        Me.lbl総額表示端数処理コメント.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl総額表示端数処理.Visible = True
                            Me.txt総額表示端数処理.Visible = True
                            ' The comment label is made visible in the same step as the pair, so
                            ' it is never left showing beside a hidden box after this case runs.
                            Me.lbl総額表示端数処理コメント.Visible = True
                            Me.lbl総額表示端数処理.Text = .mstrName
                            Me.lbl総額表示端数処理.Top = .mintLine
                            Me.txt総額表示端数処理.Top = .mintLine
                            Me.lbl総額表示端数処理コメント.Top = .mintLine
                            Me.lbl総額表示端数処理.Left = .mintPos1
                            Me.txt総額表示端数処理.Left = .mintPos2
                            Me.lbl総額表示端数処理コメント.Left = .mintPos3
                            Me.txt総額表示端数処理.TabIndex = .mintIndex                                '入力番号
                            Me.txt総額表示端数処理.TabStop = (.mintTabStop <> 0)                        'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' Cases 33 to 38 and 40 also copy the record's mintTag into the box's Tag when
                    ' the field is shown; when it stays hidden, Tag is left as it was.
                    Case 33                  '-> 発注伝票行数
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl発注伝票行数.Visible = False
                        Me.txt発注伝票行数.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl発注伝票行数.Visible = True
                            Me.lbl発注伝票行数.Text = .mstrName
                            Me.lbl発注伝票行数.Top = .mintLine
                            Me.lbl発注伝票行数.Left = .mintPos1
                            Me.txt発注伝票行数.Visible = True
                            Me.txt発注伝票行数.Top = .mintLine
                            Me.txt発注伝票行数.Left = .mintPos2
                            Me.txt発注伝票行数.TabIndex = .mintIndex                           '入力番号
                            Me.txt発注伝票行数.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            ' intCount already holds 33 inside this case, so the assignment leaves
                            ' the loop counter unchanged and the next index is still 34.
                            intCount = 33
                            ' The Tag is read by explicit index rather than through the With
                            ' shorthand, but with intCount at 33 both name the same table entry.
                            Me.txt発注伝票行数.Tag = mudt項目Data(intCount).mintTag            'Enable制御
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 特売売価限度 row: plain pattern plus the Tag copy.
                    Case 34                  '-> 特売売価限度
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl特売売価限度.Visible = False
                        Me.txt特売売価限度.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl特売売価限度.Visible = True
                            Me.lbl特売売価限度.Text = .mstrName
                            Me.lbl特売売価限度.Top = .mintLine
                            Me.lbl特売売価限度.Left = .mintPos1
                            Me.txt特売売価限度.Visible = True
                            Me.txt特売売価限度.Top = .mintLine
                            Me.txt特売売価限度.Left = .mintPos2
                            Me.txt特売売価限度.TabIndex = .mintIndex                           '入力番号
                            Me.txt特売売価限度.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            ' intCount is already 34 here, so the loop continues with 35 as usual.
                            intCount = 34
                            Me.txt特売売価限度.Tag = mudt項目Data(intCount).mintTag            'Enable制御
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 仕入伝票行数 row: plain pattern plus the Tag copy.
                    Case 35                  '-> 仕入伝票行数
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl仕入伝票行数.Visible = False
                        Me.txt仕入伝票行数.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl仕入伝票行数.Visible = True
                            Me.lbl仕入伝票行数.Text = .mstrName
                            Me.lbl仕入伝票行数.Top = .mintLine
                            Me.lbl仕入伝票行数.Left = .mintPos1
                            Me.txt仕入伝票行数.Visible = True
                            Me.txt仕入伝票行数.Top = .mintLine
                            Me.txt仕入伝票行数.Left = .mintPos2
                            Me.txt仕入伝票行数.TabIndex = .mintIndex                           '入力番号
                            Me.txt仕入伝票行数.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            ' Same as in case 33: the value written equals the current index, so
                            ' the loop sequence is unaffected.
                            intCount = 35
                            Me.txt仕入伝票行数.Tag = mudt項目Data(intCount).mintTag            'Enable制御
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 移動伝票行数 row: plain pattern plus the Tag copy.
                    Case 36                  '-> 移動伝票行数
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl移動伝票行数.Visible = False
                        Me.txt移動伝票行数.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl移動伝票行数.Visible = True
                            Me.lbl移動伝票行数.Text = .mstrName
                            Me.lbl移動伝票行数.Top = .mintLine
                            Me.lbl移動伝票行数.Left = .mintPos1
                            Me.txt移動伝票行数.Visible = True
                            Me.txt移動伝票行数.Top = .mintLine
                            Me.txt移動伝票行数.Left = .mintPos2
                            Me.txt移動伝票行数.TabIndex = .mintIndex                           '入力番号
                            Me.txt移動伝票行数.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            intCount = 36
                            Me.txt移動伝票行数.Tag = mudt項目Data(intCount).mintTag            'Enable制御
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 売上伝票行数 row: plain pattern plus the Tag copy.
                    Case 37                  '-> 売上伝票行数
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl売上伝票行数.Visible = False
                        Me.txt売上伝票行数.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl売上伝票行数.Visible = True
                            Me.lbl売上伝票行数.Text = .mstrName
                            Me.lbl売上伝票行数.Top = .mintLine
                            Me.lbl売上伝票行数.Left = .mintPos1
                            Me.txt売上伝票行数.Visible = True
                            Me.txt売上伝票行数.Top = .mintLine
                            Me.txt売上伝票行数.Left = .mintPos2
                            Me.txt売上伝票行数.TabIndex = .mintIndex                           '入力番号
                            Me.txt売上伝票行数.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            intCount = 37
                            Me.txt売上伝票行数.Tag = mudt項目Data(intCount).mintTag            'Enable制御
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 棚卸伝票行数 row: plain pattern plus the Tag copy.
                    Case 38                  '-> 棚卸伝票行数
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl棚卸伝票行数.Visible = False
                        Me.txt棚卸伝票行数.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl棚卸伝票行数.Visible = True
                            Me.lbl棚卸伝票行数.Text = .mstrName
                            Me.lbl棚卸伝票行数.Top = .mintLine
                            Me.lbl棚卸伝票行数.Left = .mintPos1
                            Me.txt棚卸伝票行数.Visible = True
                            Me.txt棚卸伝票行数.Top = .mintLine
                            Me.txt棚卸伝票行数.Left = .mintPos2
                            Me.txt棚卸伝票行数.TabIndex = .mintIndex                           '入力番号
                            Me.txt棚卸伝票行数.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            intCount = 38
                            Me.txt棚卸伝票行数.Tag = mudt項目Data(intCount).mintTag            'Enable制御
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' 複数税率 row has a comment label at mintPos3, hidden and shown together with the
                    ' pair as in case 32.
                    Case 39                  '-> 複数税率
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl複数税率.Visible = False
                        Me.txt複数税率.Visible = False
                        Me.lbl複数税率コメント.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl複数税率.Visible = True
                            Me.txt複数税率.Visible = True
                            Me.lbl複数税率コメント.Visible = True
                            Me.lbl複数税率.Text = .mstrName
                            Me.lbl複数税率.Top = .mintLine
                            Me.txt複数税率.Top = .mintLine
                            Me.lbl複数税率コメント.Top = .mintLine
                            Me.lbl複数税率.Left = .mintPos1
                            Me.txt複数税率.Left = .mintPos2
                            ' If mintPos3 equals mintPos2 in the table, the comment label is
                            ' placed on top of the box; this method only copies the value and does
                            ' not check it.
                            Me.lbl複数税率コメント.Left = .mintPos3
                            Me.txt複数税率.TabIndex = .mintIndex                                '入力番号
                            Me.txt複数税率.TabStop = (.mintTabStop <> 0)                        'TABストップ
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                    ' Last handled index. It matches cases 33 to 38 with the Tag copy; for any
                    ' index above 40 the Select Case matches nothing, and that pass changes no
                    ' control.
                    Case 40                  '-> 法人番号
                        'デフォルト設定(見えないようにしておく)
                        Me.lbl法人番号.Visible = False
                        Me.txt法人番号.Visible = False
                        gobjSystm.mbln有効(intCount) = 0
                        mbln有効(intCount) = 0
                        If .mintLevel <= 0 Then
                            Continue For
                        End If
                        If .mintLevel >= gintIni端末Level Or .mintLevel >= gintIni担当Level Then
                            Me.lbl法人番号.Visible = True
                            Me.lbl法人番号.Text = .mstrName
                            Me.lbl法人番号.Top = .mintLine
                            Me.lbl法人番号.Left = .mintPos1
                            Me.txt法人番号.Visible = True
                            Me.txt法人番号.Top = .mintLine
                            Me.txt法人番号.Left = .mintPos2
                            Me.txt法人番号.TabIndex = .mintIndex                           '入力番号
                            Me.txt法人番号.TabStop = (.mintTabStop <> 0)                   'TABストップ
                            ' intCount is already 40 here, so the loop continues or ends exactly
                            ' as it would without this assignment.
                            intCount = 40
                            Me.txt法人番号.Tag = mudt項目Data(intCount).mintTag            'Enable制御
                            gobjSystm.mbln有効(intCount) = True
                            mbln有効(intCount) = True
                        End If

                End Select

            End With

        Next

        '最後のテキスト
        sub最後のテキスト()

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : 最後のテキスト設定
    '   返り値    : なし
    '   機能説明  : 表示中で入力できる項目のうち TabIndex が最大のものを gintLastNns に
    '               持つ（そこを抜けると実行キーへフォーカスを移す）
    '-------------------------------------------------------------------------------
    Private Sub sub最後のテキスト()
        ' Index over the same 1 to mintMax_項目 range that subTextProp filled in.
        Dim intI As Integer

        ' Resetting to 0 first makes the result depend only on this pass; if no entry qualifies,
        ' gintLastNns stays 0.
        com.Nns.Nns.gintLastNns = 0
        ' Reads the form's mbln有効 flags, so it gives a correct answer only after subTextProp's
        ' loop has set them for this layout.
        For intI = 1 To mintMax_項目
            ' And evaluates all three operands, so cntTextBox(intI) is read for every index even
            ' when the flag is off. Every index in range therefore needs a control in cntTextBox,
            ' and a disabled or inactive entry is never chosen.
            If mbln有効(intI) And cntTextBox(intI).Enabled And
               cntTextBox(intI).TabIndex > com.Nns.Nns.gintLastNns Then
                ' Keeps the running maximum. Example: qualifying boxes with TabIndex 4, 9 and 6
                ' give 4, then 9, then no change, leaving 9. Because the test is strictly greater,
                ' a tie keeps the first index found.
                com.Nns.Nns.gintLastNns = cntTextBox(intI).TabIndex
            End If
        Next
    End Sub

End Class
