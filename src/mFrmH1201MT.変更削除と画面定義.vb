' Saves and deletes the company system record edited on this form, and loads the layout definition
' for the form's input boxes. fnc変更処理 copies the boxes into gobjSystm.mudtSYSTM(0), storing 0 for
' empty numeric boxes and stripping hyphens, colons and slashes, then asks gobjSystm to update.
' fnc削除処理 puts deletion behind a password dialog. The postal code is rebuilt as three digits, a
' hyphen and the rest, both on save and when focus leaves its box. subXml_画面定義_Read finds the
' layout XML; when it is absent, subXML_NoFile builds defaults and writes them out, and both paths
' then run the same two setup steps.
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class mFrmH1201MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills slot 0 of gobjSystm.mudtSYSTM from the boxes and submits it. The result is always
    ''' True, and the value returned by fncシステム_変更 is not examined.
    ''' </summary>
    Private Function fnc変更処理() As Boolean

        gobjSystm.mlngTANTO = glngIni担当者

        With gobjSystm.mudtSYSTM(0)
            ' The company code comes from the form field mintKaisya, not from a text box.
            .mintKAISYA = mintKaisya   '会社コード

            .mstrNM = Trim(txt会社名.Text)

            Dim strZIPCD As String

            ' Hyphens are removed first, so typed input with or without a hyphen is rebuilt the
            ' same way: '1234567' and '123-4567' both become '123-4567'. Fewer than four digits
            ' leave a trailing hyphen, so '12' becomes '12-', and an empty box becomes '-'.
            strZIPCD = txt郵便番号.Text.Replace("-", "")
            txt郵便番号.Text = strZIPCD

            txt郵便番号.Text = Mid(strZIPCD, 1, 3) & "-" & Mid(strZIPCD, 4, 7)


            .mstrZIPCD = Trim(txt郵便番号.Text)
            .mstrADDR1 = Trim(txt住所1.Text)
            .mstrADDR2 = Trim(txt住所2.Text)
            .mstrTEL = Trim(txt電話番号.Text)
            .mstrFAX = Trim(txtＦＡＸ.Text)
            .mstrGENGONM = Trim(txt元号名.Text)
            ' Each numeric box follows this pattern. Empty text stores 0. Otherwise the trimmed
            ' text is converted implicitly to the field's type, so non-numeric text raises a
            ' conversion exception here and is not stored.
            If txt暦差.Text = "" Then
                .mintHOSEI = 0
            Else
                .mintHOSEI = Trim(txt暦差.Text)
            End If
            If txt締日.Text = "" Then
                .mintSIME = 0
            Else
                .mintSIME = Trim(txt締日.Text)
            End If

            If txt期首.Text = "" Then
                .mintHAJIME = 0
            Else
                .mintHAJIME = Trim(txt期首.Text)
            End If
            If txt発注連番.Text = "" Then
                .mintHABAN = 0
            Else
                .mintHABAN = Trim(txt発注連番.Text)
            End If
            If txt仕入連番.Text = "" Then
                .mintSNBAN = 0
            Else
                .mintSNBAN = Trim(txt仕入連番.Text)
            End If
            ' Unlike the other boxes, a box holding only spaces also counts as empty here and
            ' stores 0.
            If txtタグ連番.Text.Trim = "" Then
                .mintTGBAN = 0
            Else
                .mintTGBAN = Trim(txtタグ連番.Text)
            End If

            If txt移動連番.Text = "" Then
                .mintIDBAN = 0
            Else
                .mintIDBAN = Trim(txt移動連番.Text)
            End If
            If txt売上連番.Text = "" Then
                .mintUKBAN = 0
            Else
                .mintUKBAN = Trim(txt売上連番.Text)
            End If
            If txt請求連番.Text = "" Then
                .mintSEIKY = 0
            Else
                .mintSEIKY = Trim(txt請求連番.Text)
            End If
            If txt棚卸連番.Text = "" Then
                .mintTNBAN = 0
            Else
                .mintTNBAN = Trim(txt棚卸連番.Text)
            End If
            If txtロス破棄.Text = "" Then
                .mintMCBAN = 0
            Else
                .mintMCBAN = Trim(txtロス破棄.Text)
            End If

            If txt自動更新開始時間.Text = "" Then
                .mintS_TIME = 0
            Else
                ' Colons are removed before conversion, so '09:30' is stored as 930 and '23:05' as
                ' 2305.
                .mintS_TIME = Replace(Trim(txt自動更新開始時間.Text), ":", "")
            End If

            .mstrJANALDIR = Trim(txtジャーナル場所.Text)


            If txt入力禁止日_仕入.Text = "" Then
                .mintSIRLOCK = 0
            Else
                ' Slashes are dropped and the remaining digits are stored as one number, keeping
                ' the order in which they were typed.
                .mintSIRLOCK = Replace(Trim(txt入力禁止日_仕入.Text), "/", "")
            End If
            If txt入力禁止日_売上.Text = "" Then
                .mintURILOCK = 0
            Else
                .mintURILOCK = Replace(Trim(txt入力禁止日_売上.Text), "/", "")
            End If

            If txt総額表示端数処理.Text = "" Then
                .mintHASU = 0
            Else
                .mintHASU = Trim(txt総額表示端数処理.Text)
            End If
            If txt発注伝票行数.Text = "" Then
                .mintHADENGYO = 0
            Else
                .mintHADENGYO = Trim(txt発注伝票行数.Text)
            End If
            If txt特売売価限度.Text = "" Then
                .mintTOKGENDO = 0
            Else
                .mintTOKGENDO = Trim(txt特売売価限度.Text)
            End If
            If txt仕入伝票行数.Text = "" Then
                .mintSIDENGYO = 0
            Else
                .mintSIDENGYO = Trim(txt仕入伝票行数.Text)
            End If
            If txt移動伝票行数.Text = "" Then
                .mintIDDENGYO = 0
            Else
                .mintIDDENGYO = Trim(txt移動伝票行数.Text)
            End If
            If txt売上伝票行数.Text = "" Then
                .mintURDENGYO = 0
            Else
                .mintURDENGYO = Trim(txt売上伝票行数.Text)
            End If
            If txt棚卸伝票行数.Text = "" Then
                .mintTADENGYO = 0
            Else
                .mintTADENGYO = Trim(txt棚卸伝票行数.Text)
            End If
            If txt複数税率.Text = "" Then
                .mintMULTI_TAX = 0
            Else
                .mintMULTI_TAX = Trim(txt複数税率.Text)
            End If
            If txt法人番号.Text = "" Then
                .mlngHOUJINNO = 0
            Else
                .mlngHOUJINNO = Trim(txt法人番号.Text)
            End If

            ' Terminal number and program ID come from globals, not from the form, and are written
            ' on every update.
            .mintTNMTNO = gintIni端末
            .mstrPGMID = gstrPGMID

        End With

        ' Called only after every field above is set, so all of slot 0 is submitted in one call.
        gobjSystm.fncシステム_変更()

        Return True

    End Function

    ''' <summary>
    ''' Deletion needs the super password. A mismatch shows a message and returns True, as a
    ''' finished deletion does, so callers cannot tell the two cases apart from the result.
    ''' </summary>
    Private Function fnc削除処理() As Boolean

        ' ShowDialog blocks until the password dialog closes. Its mintPassWord is then compared
        ' with gintIniSuperPassWord.
        gobjPassWord.ShowDialog()
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Return True
        End If


        gobjSystm.mlngTANTO = glngIni担当者

        ' subシステム_Clear_All runs before the company code is set, so that code is not overwritten
        ' by it.
        gobjSystm.subシステム_Clear_All()
        With gobjSystm.mudtSYSTM(0)
            .mintKAISYA = mintKaisya   '会社コード
        End With

        gobjSystm.fncシステム_削除()

        Return True

    End Function

    ''' <summary>
    ''' Reformats the postal code whenever focus leaves the box. subZIPMF_Get runs only once
    ''' mblnIsInitialized is True, so focus changes during form setup do not trigger it. It runs
    ''' before the reformat, so it sees the text as typed.
    ''' </summary>
    Private Sub txt郵便番号_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt郵便番号.LostFocus

        If mblnIsInitialized = True Then
            subZIPMF_Get()
        End If

        Dim strZIPCD As String

        strZIPCD = txt郵便番号.Text.Replace("-", "")

        ' In VB, comparing a String to Nothing with = treats Nothing as an empty string. An empty
        ' box is therefore left as it is instead of becoming '-'.
        If strZIPCD = Nothing Then
        Else
            txt郵便番号.Text = strZIPCD
            txt郵便番号.Text = Mid(strZIPCD, 1, 3) & "-" & Mid(strZIPCD, 4, 7)
        End If

    End Sub

    ''' <summary>
    ''' Loads the layout definition into mXml画面定義 and applies it to the screen. The path is chosen
    ''' first; then either the file is deserialised or defaults are generated. Both paths end with
    ''' subXml_to_項目Data followed by sub画面項目セット処理, in that order.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        Dim myStreamReader As StreamReader

        With gobjCommDB

            ' When gintSYS_TYPE is 1, the copy in the system directory comes first and the
            ' application path is the fallback. For any other type, only the application path is
            ' used.
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File

                If System.IO.File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If

        End With

        If System.IO.File.Exists(mstrXml画面定義_File) = True Then

            ' The file is read as Shift_JIS, the same encoding subXML_NoFile writes with.
            myStreamReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                Me.mXml画面定義 = CType(Me.serializer.Deserialize(myStreamReader), XmlData)
                myStreamReader.Close()

                subXml_to_項目Data()

                '画面項目セット処理
                sub画面項目セット処理()

            Catch ex As Exception
                ' An exception from deserialising or from either setup step closes the reader and
                ' then the form, so an unreadable definition file stops the screen from opening.
                myStreamReader.Close()
                Me.Close()
                Exit Sub
            End Try
        Else

            ' With no file present, the defaults are built and saved to mstrXml画面定義_File, so the
            ' next load takes the deserialisation branch.
            Call subXML_NoFile()
            subXml_to_項目Data()

            '画面項目セット処理
            sub画面項目セット処理()

            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Gives each property of mXml画面定義 a default definition line and writes the whole object out.
    ''' mXml画面定義 must already be an instance, since only its properties are assigned here.
    ''' mstrXml画面定義_File must already be set, as subXml_画面定義_Read does before calling this.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' Each value is one comma-separated line: a right-aligned label ending in ':', then a run
        ' of fixed-width numeric columns, then a guidance message padded to a fixed width, then a
        ' blank trailing column.
        mXml画面定義.Xml会社番号 = "                会社番号 :,0009,000,0120,0010,0140,0220,0000,0001,0001,0000,000000,会社コードを設定してください　１－９９９                                 ,     ,"
        mXml画面定義.Xml会社名 = "                    会社名 :,0009,002,0150,0010,0140,0000,0000,0002,0001,0000,      ,会社名を設定してください。                                               ,     ,"

        mXml画面定義.Xml郵便番号 = "                郵便番号 :,0009,003,0180,0010,0140,0000,0000,0003,0001,0024,      ,郵便番号を設定してください。                                             ,     ,"
        mXml画面定義.Xml住所1 = "                      住所1 :,0009,004,0210,0010,0140,0000,0000,0004,0001,0000,      ,住所1を設定してください。                                                ,     ,"

        mXml画面定義.Xml住所2 = "                      住所2 :,0009,005,0240,0010,0140,0000,0000,0005,0001,0000,      ,住所2を設定してください。                                                ,     ,"
        mXml画面定義.Xml電話番号 = "                電話番号 :,0009,006,0270,0010,0140,0000,0000,0006,0001,0000,      ,電話番号を設定してください。                                             ,     ,"
        mXml画面定義.XmlFAX = "                       ＦＡＸ :,0009,007,0300,0010,0140,0000,0000,0007,0001,0000,      ,ＦＡＸを設定してください。                                               ,     ,"
        mXml画面定義.Xml元号名 = "                    元号名 :,0009,008,0330,0010,0140,0000,0000,0008,0001,0000,      ,元号名を設定してください。                                               ,     ,"


        mXml画面定義.Xml暦差 = "                        暦差 :,0009,009,0360,0010,0140,0000,0000,0009,0001,0000,000000,暦差を設定してください                                                   ,     ,"
        mXml画面定義.Xml締日 = "                        締日 :,0009,010,0390,0010,0140,0000,0000,0010,0001,0000,000000,締日を設定してください　　００、１－２８，９９                           ,     ,"

        mXml画面定義.Xml期首 = "                        期首 :,0009,011,0420,0010,0140,0000,0000,0011,0001,0000,000000,期首を設定してください　　１－１２                                       ,     ,"
        mXml画面定義.Xml発注連番 = "                発注連番 :,0009,012,0450,0010,0140,0000,0000,0012,0001,0000,000000,発注連番を設定してください　　１－９９９９９９９９                       ,     ,"
        mXml画面定義.Xml仕入連番 = "                仕入連番 :,0009,013,0480,0010,0140,0000,0000,0013,0001,0000,000000,仕入連番を設定してください　　１－９９９９９９９９                       ,     ,"
        mXml画面定義.Xmlタグ連番 = "                タグ連番 :,0009,014,0510,0010,0140,0000,0000,0014,0001,0000,000000,タグ連番を設定してください　　１－９９９９９９９９                       ,     ,"

        mXml画面定義.Xml移動連番 = "                移動連番 :,0009,015,0540,0010,0140,0000,0000,0015,0001,0000,000000,移動連番を設定してください　　１－９９９９９９９９                       ,     ,"
        mXml画面定義.Xml売上連番 = "                売上連番 :,0009,016,0450,0250,0380,0000,0000,0016,0001,0000,000000,売上連番を設定してください　　１－９９９９９９９９                       ,     ,"
        mXml画面定義.Xml請求連番 = "                請求連番 :,0009,017,0480,0250,0380,0000,0000,0017,0001,0000,000000,請求連番を設定してください　　１－９９９９９９９９                       ,     ,"
        mXml画面定義.Xml棚卸連番 = "                棚卸連番 :,0009,018,0510,0250,0380,0000,0000,0018,0001,0000,000000,棚卸連番を設定してください　　１－９９９９９９９９                       ,     ,"

        mXml画面定義.Xmlロス破棄 = "                ロス破棄 :,0009,019,0540,0250,0380,0000,0000,0019,0001,0000,000000,ロス破棄を設定してください　　１－９９９９９９９９                       ,     ,"
        mXml画面定義.Xml価格設定1 = "              価格設定1 :,0000,020,0210,0538,0706,0000,0000,0020,0001,0000,000000,価格設定1を設定してください　　１－９９９９９９９                        ,     ,"
        mXml画面定義.Xml価格設定2 = "              価格設定2 :,0000,021,0240,0538,0706,0000,0000,0021,0001,0000,000000,価格設定2を設定してください　　１－９９９９９９９                        ,     ,"
        mXml画面定義.Xml価格設定3 = "              価格設定3 :,0000,022,0270,0538,0706,0000,0000,0022,0001,0000,000000,価格設定3を設定してください　　１－９９９９９９９                        ,     ,"

        mXml画面定義.Xml価格設定4 = "              価格設定4 :,0000,023,0300,0538,0706,0000,0000,0023,0001,0000,000000,価格設定4を設定してください　　１－９９９９９９９                        ,     ,"
        mXml画面定義.Xml価格設定5 = "              価格設定5 :,0000,024,0330,0538,0706,0000,0000,0024,0001,0000,000000,価格設定5を設定してください　　１－９９９９９９９                        ,     ,"
        mXml画面定義.Xml価格設定6 = "              価格設定6 :,0000,025,0360,0538,0706,0000,0000,0025,0001,0000,000000,価格設定6を設定してください　　１－９９９９９９９                        ,     ,"
        mXml画面定義.Xml価格設定7 = "              価格設定7 :,0000,026,0390,0538,0706,0000,0000,0026,0001,0000,000000,価格設定7を設定してください　　１－９９９９９９９                        ,     ,"

        mXml画面定義.Xml価格設定8 = "              価格設定8 :,0000,027,0420,0538,0706,0000,0000,0027,0001,0000,000000,価格設定8を設定してください　　１－９９９９９９９                        ,     ,"
        mXml画面定義.Xml自動更新開始時間 = "自動更新開始時間 :,0009,028,0270,0500,0680,0000,0000,0028,0001,0000,000000,自動更新開始時間を設定してください。                                     ,     ,"
        mXml画面定義.Xmlジャーナル場所 = "    ジャーナル場所 :,0009,029,0300,0500,0680,0000,0000,0029,0001,0000,      ,ジャーナル場所を設定してください。                                       ,     ,"
        mXml画面定義.Xml入力禁止日_仕入 = " 入力禁止日(仕入) :,0009,030,0330,0500,0680,0000,0000,0030,0001,0000,000000,仕入ロック日（買掛繰越でセット）を設定してください。                     ,     ,"

        mXml画面定義.Xml入力禁止日_売上 = " 入力禁止日(売上) :,0009,031,0360,0500,0680,0000,0000,0031,0001,0000,000000,売上ロック日（買掛繰越でセット）を設定してください。                     ,     ,"
        mXml画面定義.Xml総額表示端数処理 = "総額表示端数処理 :,0009,032,0390,0500,0680,0710,0000,0032,0001,0000,000000,総額表示端数処理を設定してください　 0-切り捨て　1-四捨五入　2-切り上げ  ,     ,"
        mXml画面定義.Xml発注伝票行数 = "        発注伝票行数 :,0009,033,0420,0550,0680,0768,0000,0033,0001,0000,000000,発注伝票行数を設定してください  １－９９９９                             ,     ,"
        mXml画面定義.Xml特売売価限度 = "        特売売価限度 :,0009,034,0450,0550,0680,0768,0000,0034,0001,0000,000000,特売売価限度を設定してください  １－９９９　                             ,     ,"

        mXml画面定義.Xml仕入伝票行数 = "        仕入伝票行数 :,0009,035,0480,0550,0680,0768,0000,0035,0001,0000,000000,仕入伝票行数を設定してください  １－９９９９                             ,     ,"
        mXml画面定義.Xml移動伝票行数 = "        移動伝票行数 :,0009,036,0420,0750,0880,0768,0000,0036,0001,0000,000000,移動伝票行数を設定してください  １－９９９９                             ,     ,"
        mXml画面定義.Xml売上伝票行数 = "        売上伝票行数 :,0009,037,0450,0750,0880,0768,0000,0037,0001,0000,000000,売上伝票行数を設定してください  １－９９９９                             ,     ,"
        mXml画面定義.Xml棚卸伝票行数 = "        棚卸伝票行数 :,0009,038,0480,0750,0880,0768,0000,0038,0001,0000,000000,棚卸伝票行数を設定してください  １－９９９９                             ,     ,"
        mXml画面定義.Xml複数税率 = "            複数税率対応 :,0009,039,0510,0550,0680,0710,0000,0039,0001,0000,000000,複数税率対応を設定してください  ０，１                                   ,     ,"
        mXml画面定義.Xml法人番号 = "            　　法人番号 :,0009,040,0540,0550,0680,0000,0000,0040,0001,0000,000000,法人番号をせっていしてください（13桁）　　　　　　　          　         ,     ,"


        ' Passing False opens the file for overwrite rather than append, so an existing file is
        ' replaced by the full default set. The file is created if it does not exist, and it is
        ' written as Shift_JIS to match the reader.
        Dim mysr As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(mysr, mXml画面定義)
        mysr.Close()

    End Sub

End Class
